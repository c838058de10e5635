/*
 * Tests URL-to-path mapping, link rewriting and encoding detection against a fresh temporary save
 * folder. The constructor creates the folder and Dispose deletes it with its contents, and xUnit
 * builds a new instance for each test, so no test sees files left by another. Helpers map a URL to
 * its save path through RelFilQue and can write bytes there, so that ChgLocalUrl can be called
 * with null data and read the file itself.
 */
using System;
using System.IO;
using System.Text;
using Microsoft.VisualBasic;
using NonUrlCheck;
using Xunit;

public class UrlUtilTests : IDisposable
{
    readonly string save = Path.Combine(Path.GetTempPath(), "nuc" + Guid.NewGuid().ToString("N"));

    public UrlUtilTests() { Directory.CreateDirectory(save); }
    public void Dispose() { Directory.Delete(save, true); }

    /// <summary>
    /// Turns backslashes into forward slashes, so that expected paths written with '/' match on
    /// Windows as well.
    /// </summary>
    static string Local(string p) { return p.Replace('\\', '/'); }

    string SavePath(string url)
    {
        string rel = "", q1 = "", q2 = "", fpath = "";
        clsUrlUtil.RelFilQue(url, save, "index.html", ref rel, ref q1, ref q2, ref fpath);
        return Local(Path.GetFullPath(fpath));
    }

    string Saved(string url, byte[] data)
    {
        var path = SavePath(url);
        // The host and path folders do not exist yet, so they must be made before the write.
        Directory.CreateDirectory(Path.GetDirectoryName(path));
        File.WriteAllBytes(path, data);
        return path;
    }

    [Fact]
    public void RelFilQue_MapsUrlsUnderTheSaveFolder()
    {
        // A URL ending in '/' gets the default file name, and the host becomes the first folder
        // under the save folder.
        Assert.Equal(save + "/example.com/a/index.html", SavePath("http://example.com/a/"));
        // Per these asserts, '?' and '&' in a query turn into '_', while %20 and '+' stay as
        // written.
        Assert.Equal(save + "/example.com/list.cgi_id=5_p=2", SavePath("http://example.com/list.cgi?id=5&p=2"));
        Assert.Equal(save + "/example.com/s.cgi_q=a%20b+c", SavePath("http://example.com/s.cgi?q=a%20b+c"));
        // Encoded ".." segments that would climb out of the save folder must raise
        // ArgumentException.
        Assert.Throws<ArgumentException>(() => SavePath("http://example.com/%2e%2e/%2e%2e/out.html"));
    }

    [Fact]
    public void ChgLocalUrl_RewritesHtmlLinksToRelativeLocalLinks()
    {
        var html = "<a href=\"http://example.com/x.html\">x</a><a href=\"old.html\">o</a><img src=\"img/p.gif\">";
        var chg = new Collection();
        chg.Add(new[] { "1", "old.html", "new.html" });
        chg.Add(new[] { "0", "img/p.gif", "example.com/img/p.gif" });
        // The page is saved at save/example.com/a/b/page.html, so three "../" reach the save
        // folder. The top-URL link and the "0" entry's target get that prefix, while the "1"
        // entry's replacement stays as given.
        var rt = clsUrlUtil.ChgLocalUrl("http://example.com/a/b/page.html", "http://example.com/", save, "index.html",
            Encoding.ASCII.GetBytes(html), "text/html", chg);
        Assert.Equal("<a href=\"../../../example.com/x.html\">x</a><a href=\"new.html\">o</a><img src=\"../../../example.com/img/p.gif\">",
            Encoding.ASCII.GetString(rt));
    }

    [Fact]
    public void ChgLocalUrl_RewritesCssUrls()
    {
        // The same result is expected with or without a trailing separator on the save folder.
        // s.css sits two folders down, so it gets two "../".
        foreach (var dir in new[] { save, save + Path.DirectorySeparatorChar })
        {
            var rt = clsUrlUtil.ChgLocalUrl("http://example.com/css/s.css", "http://example.com/", dir, "index.html",
                Encoding.ASCII.GetBytes("body{background:url(http://example.com/bg.png)}"), "text/css", null);
            Assert.Equal("body{background:url(../../example.com/bg.png)}", Encoding.ASCII.GetString(rt));
        }
    }

    [Fact]
    public void ChgLocalUrl_KeepsShiftJisText()
    {
        var sjis = Encoding.GetEncoding("shift_jis");
        var rt = clsUrlUtil.ChgLocalUrl("http://example.com/index.html", "http://example.com/", save, "index.html",
            sjis.GetBytes("<p>日本語のページ</p><a href=\"http://example.com/a.html\">次へ</a>"), "text/html", null);
        // Multi-byte Shift_JIS text around the link must come back byte for byte after the
        // rewrite.
        Assert.Equal("<p>日本語のページ</p><a href=\"../example.com/a.html\">次へ</a>", sjis.GetString(rt));
    }

    [Fact]
    public void ChgLocalUrl_WritesBackOnlyAChangedFileItReadItself()
    {
        var page = Saved("http://example.com/p.html", Encoding.ASCII.GetBytes("<a href=\"http://example.com/q.html\">q</a>"));
        // With null data, the saved file is read, rewritten and written back in place.
        clsUrlUtil.ChgLocalUrl("http://example.com/p.html", "http://example.com/", save, "index.html", null, "text/html", null);
        Assert.Equal("<a href=\"../example.com/q.html\">q</a>", File.ReadAllText(page));

        var same = Encoding.UTF8.GetBytes("<p>変わらない</p><a href=\"other.html\">o</a>");
        var stamp = new DateTime(2020, 1, 1);
        var kept = Saved("http://example.com/same.html", same);
        File.SetLastWriteTime(kept, stamp);
        // A UTF-8 page without a BOM and without top-URL links must come back identical, and its
        // write time must stay put, which shows the file was not written back.
        var rt = clsUrlUtil.ChgLocalUrl("http://example.com/same.html", "http://example.com/", save, "index.html", null, "text/html", null);
        Assert.Equal(same, rt);
        Assert.Equal(stamp, File.GetLastWriteTime(kept));
    }

    [Fact]
    public void ReplaceUrl_FindsUrlWrittenWithAmpEntity()
    {
        // The href holds "&amp;" where the searched URL has '&', and the match must still be found
        // between the given prefix and suffix.
        var rt = clsUrlUtil.ReplaceUrl("<a href=\"http://e.com/l.cgi?a=1&amp;b=2\">", "http://e.com/l.cgi?a=1&b=2", "l.cgi_a=1_b=2",
            new[] { "=\"" }, new[] { "\"" });
        Assert.Equal("<a href=\"l.cgi_a=1_b=2\">", rt);
    }

    [Theory]
    [InlineData("BIN", new byte[] { 0x47, 0x49, 0x46, 0x00, 0x01, 0x02 })]
    [InlineData("UNICODE", new byte[] { 0xFF, 0xFE, 0x42, 0x30 })]
    [InlineData("UNICODE", new byte[] { 0x3C, 0x00, 0x70, 0x00, 0x3E, 0x00 })]
    [InlineData("UTF7", new byte[] { 0x2B, 0x2F, 0x76, 0x38, 0x41 })]
    [InlineData("JIS", new byte[] { 0x1B, 0x24, 0x42, 0x24, 0x22, 0x1B, 0x28, 0x42 })]
    [InlineData("UTF8", new byte[] { 0xEF, 0xBB, 0xBF, 0x41 })]
    [InlineData("UTF8", new byte[] { 0x41, 0xE6, 0x97, 0xA5, 0xE6, 0x9C, 0xAC })]
    [InlineData("EUC", new byte[] { 0x41, 0xC6, 0xFC, 0xCB, 0xDC, 0xA4, 0xA2 })]
    [InlineData("SJIS", new byte[] { 0x41, 0x93, 0xFA, 0x96, 0x7B, 0x82, 0xA0 })]
    [InlineData("SJIS", new byte[] { 0x3C, 0x70, 0x3E, 0x0D, 0x0A })]
    public void JudgeCode_TellsEachCode(string expected, byte[] dat)
    {
        Assert.Equal(expected, modJUDG.JudgeCode(ref dat, true));
    }
}
