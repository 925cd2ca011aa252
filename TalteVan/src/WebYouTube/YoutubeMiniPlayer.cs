/*
 * Two plain data carriers: PlayListPageResult groups a list of YoutubeResult with two string
 * tokens, and YoutubeResult holds a video's title, id, Thumbail and description.
 */
using TalteVan;
using System.Collections.Generic;
using Newtonsoft.Json;
using YoutubeExplode;
using YoutubeExplode.Search;

namespace TalteVan.WebYouTube
{
    public class PlayListPageResult {
        public string nexttoken { get; set; }
        public string prevtoken { get; set; }
        public List<YoutubeResult> pageVideos { get; set; }

    }
    public class YoutubeResult
    {
        public string Title { get; set; }
        public string Id { get; set; }

        public string Thumbail { get; set; }

        public string Description { get; set; }

        public YoutubeResult(string title, string id, string thumbail, string description)
        {
            this.Title = title;
            this.Id = id;
            this.Thumbail = thumbail;
            this.Description = description;
        }

        /// <summary>
        /// The empty constructor lets JSON deserializers create the object before setting its
        /// properties.
        /// </summary>
        public YoutubeResult() { }

        /// <summary>
        /// Serializes all four properties as JSON, for example
        /// {"Title":"t","Id":"i","Thumbail":null,"Description":"d"}.
        /// </summary>
        public override string ToString()
        {
            return JsonConvert.SerializeObject(this);
        }
    }

}
