/*
 * Holds one article's title, text, page number and section name.
 */
namespace TalteVan.Newspapers.Model
{
    public class Article
    {
        public string Title { get; set; }
        public string Content { get; set; }
        public int Page { get; set; }
        public string Section { get; set; }
    }
}
