/*
 * Checks that GEDIProcessor.loadNewsPaper follows a chain of Atom feeds in an unpacked edition
 * folder. The named start feed links to an edition feed, whose entries give each page's number as
 * title and its section as summary, and link to page feeds. Those entries link to article HTML
 * files. The single test builds such a folder, loads it, and checks section order, titles, page
 * numbers and article text.
 */
using System.IO;
using System.IO.Compression;
using System.Linq;
using TalteVan.Newspapers.GEDIClient;
using Xunit;

public class GEDIProcessorTests
{
    static string Feed(string entries) =>
        "<feed xmlns=\"http://www.w3.org/2005/Atom\">" + entries + "</feed>";

    /// <summary>
    /// A null summary leaves the summary element out, as in article entries; page entries carry
    /// their section name in the summary.
    /// </summary>
    static string Entry(string title, string summary, string href) =>
        "<entry><title>" + title + "</title>" + (summary == null ? "" : "<summary>" + summary + "</summary>") +
        "<link rel=\"alternate\" href=\"" + href + "\"/></entry>";

    [Fact]
    public void EditionZipOfAtomFeedsLoadsSectionsInPageOrder()
    {
        string root = Path.Combine(Path.GetTempPath(), "gedi-" + Path.GetRandomFileName());
        string build = Path.Combine(root, "build");
        Directory.CreateDirectory(build);
        // EP_1 points to the edition feed, which lists pages 2 and 1 out of order.
        File.WriteAllText(Path.Combine(build, "EP_1.xml"), Feed(Entry("Edizione", null, "edition.xml")));
        // The pages are listed as 2, 1, 3. The asserted key order Cronaca, Sport follows page
        // numbers, not feed order, and page 3's section Vuota is absent because p3.xml has no
        // entries.
        File.WriteAllText(Path.Combine(build, "edition.xml"),
            Feed(Entry("2", "Sport", "p2.xml") + Entry("1", "Cronaca", "p1.xml") + Entry("3", "Vuota", "p3.xml")));
        File.WriteAllText(Path.Combine(build, "p1.xml"), Feed(Entry("Primo &amp; titolo", null, "a1.html")));
        File.WriteAllText(Path.Combine(build, "p2.xml"), Feed(Entry("Gol", null, "a2.html") + Entry("Palo", null, "a3.html")));
        File.WriteAllText(Path.Combine(build, "p3.xml"), Feed(""));
        File.WriteAllText(Path.Combine(build, "a1.html"), "<p>Testo <b>uno</b></p><byline>Autore</byline>");
        File.WriteAllText(Path.Combine(build, "a2.html"), "<p>Partita vinta</p>");
        File.WriteAllText(Path.Combine(build, "a3.html"), "<p>Partita persa</p>");
        string zip = Path.Combine(root, "temp.zip");
        ZipFile.CreateFromDirectory(build, zip);
        string edition = Path.Combine(root, "latest");
        ZipFile.ExtractToDirectory(zip, edition);

        var paper = GEDIProcessor.loadNewsPaper(edition, "EP_1");

        Assert.Equal(new[] { "Cronaca", "Sport" }, paper.Sections.Keys.ToArray());
        var first = paper.Sections["Cronaca"].Articles.Single();
        Assert.Equal("Primo & titolo", first.Title);
        Assert.Equal(1, first.Page);
        Assert.DoesNotContain("Autore", first.Content);
        Assert.Contains("uno", first.Content);
        Assert.Equal(new[] { "Gol", "Palo" }, paper.Sections["Sport"].Articles.Select(a => a.Title).ToArray());
        Directory.Delete(root, true);
    }
}
