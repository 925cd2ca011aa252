/*
 * Holds one page's number, section and articles; pages compare by page number alone, which is the
 * order List.Sort uses.
 */
using System.Collections.Generic;

namespace TalteVan.Newspapers.Model
{
    public class Page : System.IComparable<Page>
    {
        public int PageNumber { get; set; }
        public string Section { get; set; }
        public List<Article> Articles { get; set; }
        public int size { get; set; }

        public int CompareTo(Page other)
        {
            return PageNumber.CompareTo(other.PageNumber);
        }
    }
}
