using System.Collections.Generic;

namespace TalteVan.Newspapers.Model
{
    /// <summary>
    /// One loaded edition: its sections by name, each with its articles in page order.
    /// </summary>
    public class Newspaper
    {
        public Dictionary<string, Section> Sections { get; set; }
    }
}
