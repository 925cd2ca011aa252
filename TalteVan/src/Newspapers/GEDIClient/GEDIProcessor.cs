/*
 * Turns an unpacked edition folder of Atom-style XML feeds into a Model.Newspaper. loadNewsPaper
 * opens the start feed, and processEP follows single-entry feeds until it reaches the list of page
 * entries. processPage reads each page's number and section and walks its linked article feeds,
 * processAtom makes one Article per feed entry, and populateContent strips markup from each
 * article file to fill Content and a missing Title. The pages are then sorted and their articles
 * grouped by section name.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text.RegularExpressions;
using System.Xml.Linq;

namespace TalteVan.Newspapers.GEDIClient
{
    public class GEDIProcessor
    {
        /// <summary>
        /// Keys are folder names and values are full paths, so "C:\dl\edA" gives the key "edA"
        /// mapping to "C:\dl\edA".
        /// </summary>
        public static Dictionary<string, string> getEditions(string downloadPath)
        {
            return Directory.GetDirectories(downloadPath).ToDictionary(d => Path.GetFileName(d), d => d);
        }

        public static Model.Newspaper loadNewsPaper( string editionPath, string startFile = "EP_1"  )
        {
            // Only the file name is upper-cased, not startFile, so startFile must be given in
            // upper case; if no file matches, First throws InvalidOperationException.
            var fileToOpen = File.OpenRead(Directory.GetFiles(editionPath).Where(s => Path.GetFileName(s).ToUpper().StartsWith(startFile)).First());
            var pages = GEDIProcessor.processEP(XDocument.Load(fileToOpen), editionPath);
            fileToOpen.Close();

            Model.Newspaper result = new Model.Newspaper();
            result.Sections = new Dictionary<string, Model.Section>();

            List<Model.Page> parsedPages = new List<Model.Page>();


            foreach (var page in pages)
            {
                var articles = processPage(page, editionPath);


                // Page number and section are read from the first article, so pages without
                // articles are left out.
                if (articles.Count > 0)
                {
                    Model.Page p = new Model.Page();
                    p.PageNumber = articles[0].Page;
                    p.Section = articles[0].Section;
                    p.Articles = articles;
                    parsedPages.Add(p);
                }
            }
            // Pages are put in page-number order.
            parsedPages.Sort();
            foreach (var page in parsedPages)
            {
                if (result.Sections.ContainsKey(page.Section))
                {
                    // A later page of an existing section appends only articles not already in its
                    // list; Article does not override Equals, so this test is reference equality.
                    result.Sections[page.Section].Articles = result.Sections[page.Section].Articles.Concat(page.Articles.Where((s) => !result.Sections[page.Section].Articles.Contains(s))).ToList();
                }
                else
                {
                    Model.Section s = new Model.Section();
                    s.Name = page.Section;
                    // The section starts out sharing this page's list; the merge above builds a
                    // new list, so the page's own list is not changed.
                    s.Articles = page.Articles;

                    result.Sections.Add(s.Name, s);
                }
            }


            return result;
        }

        /// <summary>
        /// A feed with exactly one entry is followed: that entry's alternate link names another
        /// file under basepath, which is loaded and handled the same way. Any other entry count
        /// ends the recursion, and those entries are the pages; a one-entry root pointing at a
        /// 24-entry feed yields 24 pages.
        /// </summary>
        private static List<XElement> processEP(XDocument doc, string basepath)
        {
            var allEntries = doc.Descendants().Where(e => e.Name.LocalName == "entry").ToList();

            if (allEntries.Count() == 1)
            {
                var linkedFeed = allEntries[0].Descendants().Where(e => e.Name.LocalName == "link").Where(e => e.Attributes().Any(a => a.Name == "rel" && a.Value == "alternate")).First().Attribute("href").Value;
                var fileToOpen = File.OpenRead(Path.Combine(basepath, linkedFeed));
                var doc2 = XDocument.Load(fileToOpen);
                fileToOpen.Close();
                return processEP(doc2, basepath);
            }
            else
            {
                return allEntries;
            }
        }

        private static List<Model.Article> processPage(XElement pageElement, string basepath)
        {
            // The first title must hold an integer, or Convert.ToInt32 throws FormatException; the
            // first summary, matched in any letter case, is the section name.
            int pageNumber = Convert.ToInt32(pageElement.Descendants().First(e => e.Name.LocalName == "title").Value);

            var section = pageElement.Descendants().First(e => e.Name.LocalName.ToLower() == "summary").Value;

            var treeLinks = pageElement.Descendants().Where(e => e.Name.LocalName == "link")
                    .Where(e => e.Attributes()
                    .Any(a => a.Name == "rel" && a.Value == "alternate")
                    ).Select(e => e.Attribute("href").Value)
                    .ToList();

            List<Model.Article> result = new List<Model.Article>();

            foreach (var treeLink in treeLinks)
            {
                // Each alternate link names an article feed; their articles are concatenated in
                // link order.
                result = result.Concat(processAtom(Path.Combine(basepath, treeLink), pageNumber, section)).ToList();
            }

            return result;

        }

        private static List<Model.Article> processAtom(string filePath, int pageNumber, string section)
        {
            List<Model.Article> result = new List<Model.Article>();
            string basepath = Path.GetDirectoryName(filePath);
            var fileToOpen = File.OpenRead(filePath);
            var doc = XDocument.Load(fileToOpen);
            fileToOpen.Close();


            // Only entries that are direct children of a feed element become articles; their links
            // are resolved against this feed's own folder.
            foreach (var entry in doc.Descendants().Where(e => e.Name.LocalName == "feed").Elements().Where(e => e.Name.LocalName == "entry"))
            {
                Model.Article article = new Model.Article();

                article.Section = section;
                article.Page = pageNumber;
                // Any failure reading the title is swallowed, leaving Title null for
                // populateContent to fill.
                try
                {
                    article.Title = WebUtility.HtmlDecode(entry.Descendants().First(e => e.Name.LocalName.ToLower() == "title").Value);
                }
                catch { }

                var articlePath = entry.Descendants().Where(e => e.Name.LocalName == "link")
                                                    .Where(e => e.Attributes()
                                                    .Any(a => a.Name == "rel" && a.Value == "alternate"))
                                                    .Select(e => e.Attribute("href").Value)
                                                    .FirstOrDefault();

                if (articlePath != null)
                {
                    populateContent(Path.Combine(basepath, articlePath), article);
                }

                // Entries without an alternate link are still added, with Content left null.
                result.Add(article);
            }


            return result;
        }

        private static void populateContent(string filePath, Model.Article article)
        {
            var content = File.ReadAllText(filePath);

            // Quote blocks are appended to the end of the text before they are removed, so their
            // text moves after the body.
            var quotes = Regex.Matches(content, "<block class=\"quote\">(.*?)</block>");

            foreach (Match quote in quotes)
            {
                content = content + quote.Groups[1].Value + "\n";
            }



            content = Regex.Replace(content, "<block class=\"quote\">(.*?)</block>", "");
            content = Regex.Replace(content, "<byline.*?</byline>", "");
            // Tags become newlines and runs of newlines collapse: "<p>A</p><p>B</p>" gives
            // "\nA\n\nB\n", then "\nA\nB\n", and with the leading newline dropped, "A\nB\n".
            content = Regex.Replace(content, "(<br>)|(<BR>)", "\n");
            content = Regex.Replace(content, "<.*?>", "\n");
            content = Regex.Replace(content, "\n[\n]+", "\n", RegexOptions.Singleline);
            content = Regex.Replace(content, "^\n", "");

            // A first line repeated at the start of the second is dropped: "Title\nTitle and text"
            // keeps "Title and text".
            var parts = content.Split(new[] { '\n' }, 2);

            if (parts.Length > 1 && parts[1].StartsWith(parts[0]))
            {
                content = parts[1];
            }

            // Decoded twice so double-escaped entities, such as "&amp;amp;", become plain
            // characters.
            content = WebUtility.HtmlDecode(WebUtility.HtmlDecode(content)); ;


            if (string.IsNullOrEmpty(article.Title))
            {
                // Text over 100 characters gets a title made of its first 60 characters, with
                // newlines removed, plus "..."; shorter text becomes the whole title.
                if (content.Length > 100)
                {
                    article.Title = content.Replace("\n", "").Substring(0, 60) + "...";
                }
                else
                {
                    article.Title = content.Replace("\n", "");
                }
            }

            article.Content = content;


        }

    }
}
