using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using YoutubeExplode;
using YoutubeExplode.Common;
using YoutubeExplode.Search;
using YoutubeExplode.Videos.Streams;

namespace TalteVan.WebYouTube
{
    /// <summary>
    /// YouTube search, playlist pages and the stream address to play, over YoutubeExplode.
    /// Search results list videos by their id and playlists as "playlist|" + id; channels are left
    /// out. The search and playlist calls are synchronous for the screen, which calls them on the
    /// UI thread: the work runs on the thread pool so it never waits on the UI thread itself.
    /// </summary>
    public static class YouTubeService
    {
        /// <summary>
        /// Videos per playlist page. The screen counts its pages in steps of the same size.
        /// </summary>
        public const int PLAYLIST_PAGE_SIZE = 5;

        public const string PLAYLIST_PREFIX = "playlist|";

        private static readonly YoutubeClient client = new YoutubeClient();

        /// <summary>
        /// Returns at most maxResults results in YouTube's order; an empty query gives an empty
        /// list.
        /// </summary>
        public static List<YoutubeResult> searchInYoutube(string query, int maxResults)
        {
            List<YoutubeResult> result = new List<YoutubeResult>();
            if (string.IsNullOrWhiteSpace(query) || maxResults <= 0)
            {
                return result;
            }

            return Task.Run(async () =>
            {
                await foreach (ISearchResult item in client.Search.GetResultsAsync(query).ConfigureAwait(false))
                {
                    if (item is VideoSearchResult video)
                    {
                        result.Add(new YoutubeResult(video.Title, video.Id.Value, thumbnailOf(video.Thumbnails), video.Author?.ChannelTitle));
                    }
                    else if (item is PlaylistSearchResult playlist)
                    {
                        result.Add(new YoutubeResult(playlist.Title + " (playlist)", PLAYLIST_PREFIX + playlist.Id.Value, thumbnailOf(playlist.Thumbnails), playlist.Author?.ChannelTitle));
                    }

                    if (result.Count >= maxResults)
                    {
                        break;
                    }
                }
                return result;
            }).GetAwaiter().GetResult();
        }

        /// <summary>
        /// One page of a playlist. The token is the index of the page's first video ("" or null
        /// for the first page); nexttoken is null on the last page and prevtoken null on the
        /// first.
        /// </summary>
        public static PlayListPageResult getPlaylistVideos(string playlistId, string token)
        {
            if (playlistId != null && playlistId.StartsWith(PLAYLIST_PREFIX))
            {
                playlistId = playlistId.Substring(PLAYLIST_PREFIX.Length);
            }

            int start = 0;
            if (!string.IsNullOrEmpty(token))
            {
                start = Math.Max(0, Convert.ToInt32(token));
            }

            // One video more than the page is read, to know whether a next page exists.
            List<YoutubeResult> videos = Task.Run(async () =>
            {
                List<YoutubeResult> read = new List<YoutubeResult>();
                int index = 0;
                await foreach (var video in client.Playlists.GetVideosAsync(playlistId).ConfigureAwait(false))
                {
                    if (index >= start)
                    {
                        read.Add(new YoutubeResult(video.Title, video.Id.Value, thumbnailOf(video.Thumbnails), video.Author?.ChannelTitle));
                        if (read.Count > PLAYLIST_PAGE_SIZE)
                        {
                            break;
                        }
                    }
                    index++;
                }
                return read;
            }).GetAwaiter().GetResult();

            PlayListPageResult page = new PlayListPageResult();
            page.nexttoken = videos.Count > PLAYLIST_PAGE_SIZE ? (start + PLAYLIST_PAGE_SIZE).ToString() : null;
            page.prevtoken = start > 0 ? Math.Max(0, start - PLAYLIST_PAGE_SIZE).ToString() : null;
            page.pageVideos = videos.Take(PLAYLIST_PAGE_SIZE).ToList();
            return page;
        }

        /// <summary>
        /// The address of the stream to play for a video id: the best stream with both picture
        /// and sound, else the audio stream with the highest bitrate. Throws when the video has
        /// neither.
        /// </summary>
        public static async Task<string> getVideoinfos(string videoId)
        {
            StreamManifest manifest = await client.Videos.Streams.GetManifestAsync(videoId).ConfigureAwait(false);

            IVideoStreamInfo muxed = manifest.GetMuxedStreams().TryGetWithHighestVideoQuality();
            if (muxed != null)
            {
                return muxed.Url;
            }

            IStreamInfo audio = manifest.GetAudioOnlyStreams().TryGetWithHighestBitrate();
            if (audio != null)
            {
                return audio.Url;
            }

            throw new Exception("Nessun flusso riproducibile per il video " + videoId);
        }

        private static string thumbnailOf(IReadOnlyList<Thumbnail> thumbnails)
        {
            return thumbnails?.TryGetWithHighestResolution()?.Url;
        }
    }
}
