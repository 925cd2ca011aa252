/*
 * Each loader test writes a small edition into a fresh temporary folder, loads it, asserts on
 * titles, pages, sections and text, then deletes the folder. The client test lists titles, books
 * and issues of two providers and downloads one issue.
 */
using System.IO;
using System.Linq;
using TalteVan;
using TalteVan.Newspapers;
using TalteVan.Newspapers.GEDIClient;
using Xunit;

// 004's newspaper pieces: the GEDI article text rules, L'Adige's NITF edition, and the periodicals
// client's provider names (against the stand-in web server that tests/run makes the proxy).
public class NewspaperLibrariesTests
{
    static string Folder()
    {
        string folder = Path.Combine(Path.GetTempPath(), "np-" + Path.GetRandomFileName());
        Directory.CreateDirectory(folder);
        return folder;
    }

    [Fact]
    public void GediArticleTextDropsARepeatedFirstLineMovesQuotesToTheEndAndDecodesTwice()
    {
        string edition = Folder();
        // Called without a start feed name, loadNewsPaper is expected to begin at EP_1.xml, whose
        // entries point straight at page feeds; these feeds carry no Atom namespace.
        File.WriteAllText(Path.Combine(edition, "EP_1.xml"), "<feed><entry><title>1</title><summary>Cronaca</summary><link rel=\"alternate\" href=\"p1.xml\"/></entry>" +
            "<entry><title>2</title><summary>Cronaca</summary><link rel=\"alternate\" href=\"p2.xml\"/></entry></feed>");
        File.WriteAllText(Path.Combine(edition, "p1.xml"), "<feed><entry><title>Sindaco</title><link rel=\"alternate\" href=\"a1.html\"/></entry></feed>");
        // an entry with no title: its text gives one
        File.WriteAllText(Path.Combine(edition, "p2.xml"), "<feed><entry><link rel=\"alternate\" href=\"a2.html\"/></entry></feed>");
        // The first paragraph repeats the title and is dropped, and &amp;quot; needs two rounds of
        // decoding to become a quote mark. The quote block goes after the remaining paragraphs,
        // and each line ends in a newline.
        File.WriteAllText(Path.Combine(edition, "a1.html"),
            "<p>Sindaco</p><p>Sindaco eletto: &amp;quot;grazie&amp;quot;</p><block class=\"quote\">Una citazione</block><p>Fine</p>");
        File.WriteAllText(Path.Combine(edition, "a2.html"), "<p>" + string.Concat(Enumerable.Repeat("Lungo testo senza titolo. ", 6)) + "</p>");

        var articles = GEDIProcessor.loadNewsPaper(edition).Sections["Cronaca"].Articles;

        Assert.Equal("Sindaco eletto: \"grazie\"\nFine\nUna citazione\n", articles[0].Content);
        Assert.Equal(2, articles[1].Page);
        // The derived title is the first 60 characters of the text, two 26-character sentences
        // plus "Lungo te", followed by three dots.
        Assert.Equal("Lungo testo senza titolo. Lungo testo senza titolo. Lungo te...", articles[1].Title);
        Directory.Delete(edition, true);
    }

    /// <summary>
    /// The DOCTYPE names a DTD that is not written to the folder, so loading must not depend on
    /// resolving it.
    /// </summary>
    static string Nitf(string pubdata, string head, string hedline, string paragraphs) =>
        "<?xml version=\"1.0\"?><!DOCTYPE nitf SYSTEM \"nitf-3-2.dtd\"><nitf><head>" + head + pubdata + "</head><body><body.head><hedline>" +
        hedline + "</hedline></body.head><body.content>" + paragraphs + "</body.content></body></nitf>";

    [Fact]
    public void LAdigeEditionGroupsNitfArticlesBySectionInPageOrder()
    {
        string edition = Folder();
        Directory.CreateDirectory(Path.Combine(edition, "Sport"));
        Directory.CreateDirectory(Path.Combine(edition, "Varie"));
        File.WriteAllText(Path.Combine(edition, "Sport", "b.xml"),
            Nitf("<pubdata position.sequence=\"9\"/>", "", "<hl1>Derby   vinto</hl1>", "<p>Due a zero.</p>"));
        File.WriteAllText(Path.Combine(edition, "Varie", "a.xml"),
            Nitf("<pubdata position.section=\"Trento\" position.sequence=\"2\"/>", "<title>Dal titolo della testa</title>", "<hl2>Il sottotitolo</hl2>", "<p>Uno.</p><p>Due.</p>"));
        // A file without an nitf root adds nothing, so no Varie section appears in the result.
        File.WriteAllText(Path.Combine(edition, "Varie", "non-nitf.xml"), "<rss><title>Altro</title></rss>");

        var paper = LAdigeProcessor.loadNewsPaper(edition);

        // the section named in pubdata, else the folder's name; sections in the order of their pages
        Assert.Equal(new[] { "Trento", "Sport" }, paper.Sections.Keys.ToArray());
        var trento = paper.Sections["Trento"].Articles.Single();
        // The head's title wins over the hedline, and the hl2 subtitle becomes the first content
        // line. Paragraphs are joined by newlines, with no trailing one.
        Assert.Equal("Dal titolo della testa", trento.Title);
        Assert.Equal("Il sottotitolo\nUno.\nDue.", trento.Content);
        // Runs of spaces in the headline collapse to one.
        Assert.Equal("Derby vinto", paper.Sections["Sport"].Articles.Single().Title);
        Directory.Delete(edition, true);
    }

    [Fact]
    public void PeriodicalProvidersOfTheMenuReachTheirServices()
    {
        // the menu's names: Fondazione Lucia Zalbera is the TORVEVO service (titles and books, RTF),
        // Lega del Filo d'Oro the RENRORO one (Word documents)
        var fondazione = new TORVEVOPapersClient(TORVEVOPapersClient.PAPER_PROVIDERS.FONDAZIONE_GUDERZO);
        var legaFilo = new TORVEVOPapersClient(TORVEVOPapersClient.PAPER_PROVIDERS.LEGA_FILO);
        Assert.Contains("notiziario", fondazione.getAvailableTitles().Keys);
        Assert.Contains("book12", fondazione.getAvailableBooks().Keys);
        var issue = legaFilo.getAvailablePapers("filodoro").First();
        string file = Path.Combine(Folder(), "temp.docx");

        legaFilo.downloadPaper(issue["id"], file);

        // A .docx file is a zip archive, so the download is checked by the PK signature in its
        // first two bytes.
        Assert.Equal("PK", System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(file), 0, 2));
    }
}
