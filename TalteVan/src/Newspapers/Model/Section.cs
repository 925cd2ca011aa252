/*
 * Groups a section's articles under its name; ToString returns the whole object, articles
 * included, serialized as JSON.
 */
using Newtonsoft.Json;
using System.Collections.Generic;


namespace TalteVan.Newspapers.Model
{
    public class Section {

        public string Name { get; set; }
        public List<Article> Articles { get; set; }

        public override string ToString()
        {
            return JsonConvert.SerializeObject(this);
        }
    }

}
