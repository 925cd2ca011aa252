using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml;
using System.Xml.Linq;

namespace TalteVan.Newspapers
{
    /// <summary>
    /// Reads an unpacked L'Adige edition: one NITF article file (root element "nitf", *.xml, in
    /// any subfolder) per article. From each file:
    /// section = pubdata/@position.section, else the name of the subfolder holding the file,
    /// else "Notizie"; page = pubdata/@position.sequence (0 when missing); title =
    /// body.head/hedline/hl1, else head/title ("" when neither exists); content = the subtitles
    /// (hedline/hl2) followed by the text of each p of body.content, one per line.
    /// Articles are put in page order, then file-name order; sections come in the order of their
    /// first page. XML files that are not NITF, or cannot be read, are skipped.
    /// </summary>
    public class LAdigeProcessor
    {
        private const string SEZIONE_PREDEFINITA = "Notizie";

        public static Model.Newspaper loadNewsPaper(string editionPath)
        {
            List<Model.Article> articles = new List<Model.Article>();

            readFolder(editionPath, SEZIONE_PREDEFINITA, articles);

            // OrderBy is stable, so articles of one page keep their file-name order.
            articles = articles.OrderBy(a => a.Page).ToList();

            Model.Newspaper result = new Model.Newspaper();
            result.Sections = new Dictionary<string, Model.Section>();
            foreach (var article in articles)
            {
                if (!result.Sections.ContainsKey(article.Section))
                {
                    Model.Section s = new Model.Section();
                    s.Name = article.Section;
                    s.Articles = new List<Model.Article>();
                    result.Sections.Add(s.Name, s);
                }
                result.Sections[article.Section].Articles.Add(article);
            }

            return result;
        }

        /// <summary>
        /// The files of a folder first, then those of its subfolders, each subfolder's name being
        /// the section of the files in it that name none.
        /// </summary>
        private static void readFolder(string folder, string folderSection, List<Model.Article> articles)
        {
            foreach (var file in Directory.GetFiles(folder, "*.xml").OrderBy(f => f, StringComparer.OrdinalIgnoreCase))
            {
                Model.Article article = processArticle(file, folderSection);
                if (article != null)
                {
                    articles.Add(article);
                }
            }
            foreach (var subfolder in Directory.GetDirectories(folder).OrderBy(f => f, StringComparer.OrdinalIgnoreCase))
            {
                readFolder(subfolder, Path.GetFileName(subfolder), articles);
            }
        }

        private static Model.Article processArticle(string filePath, string folderSection)
        {
            XDocument doc;
            try
            {
                // NITF files usually name their DTD, which is neither shipped nor needed.
                XmlReaderSettings settings = new XmlReaderSettings();
                settings.DtdProcessing = DtdProcessing.Ignore;
                settings.XmlResolver = null;
                using (XmlReader reader = XmlReader.Create(filePath, settings))
                {
                    doc = XDocument.Load(reader);
                }
            }
            catch (Exception)
            {
                return null;
            }

            if (doc.Root == null || doc.Root.Name.LocalName.ToLower() != "nitf")
            {
                return null;
            }

            Model.Article article = new Model.Article();

            XElement pubdata = first(doc.Root, "pubdata");
            string section = pubdata?.Attribute("position.section")?.Value?.Trim();
            if (string.IsNullOrEmpty(section))
            {
                section = folderSection;
            }
            article.Section = section;

            int page;
            article.Page = int.TryParse(pubdata?.Attribute("position.sequence")?.Value, out page) ? page : 0;

            XElement hedline = first(doc.Root, "hedline");
            string title = text(first(hedline, "hl1"));
            if (title == "")
            {
                title = text(first(first(doc.Root, "head"), "title"));
            }
            article.Title = title;

            List<string> lines = new List<string>();
            if (hedline != null)
            {
                lines.AddRange(hedline.Elements().Where(e => e.Name.LocalName == "hl2").Select(text).Where(t => t != ""));
            }
            XElement content = first(doc.Root, "body.content");
            if (content != null)
            {
                lines.AddRange(content.Descendants().Where(e => e.Name.LocalName == "p").Select(text).Where(t => t != ""));
            }
            article.Content = string.Join("\n", lines);

            return article;
        }

        private static XElement first(XElement parent, string localName)
        {
            return parent?.Descendants().FirstOrDefault(e => e.Name.LocalName == localName);
        }

        /// <summary>
        /// The element's text with runs of white space (line breaks of the file included) made
        /// into single spaces; "" for a missing element.
        /// </summary>
        private static string text(XElement element)
        {
            if (element == null)
            {
                return "";
            }
            return string.Join(" ", element.Value.Split(new[] { ' ', '\t', '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries));
        }
    }
}
