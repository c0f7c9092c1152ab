/*
 * Site reserves a free loopback port by opening and closing a TcpListener, then serves fixed pages
 * through HttpListener on a background thread, handing each request to the thread pool.
 * UtilitiesTests shares one Site through IClassFixture and makes a fresh temporary directory for
 * each test instance, deleting it on Dispose. The tests cover gzip, XML and binary serialization,
 * image cropping, downloads and charset decoding, URI resolution, regex filters, page parts, index
 * and sub-index pages, meta refresh, HTTP errors and timeouts.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Runtime.Serialization;
using System.Text;
using System.Threading;
using CALNELIA;
using CALNELIA.WebPumper;
using Xunit;

namespace CALNELIA.Utilities.Tests {
    /// <summary>Pages served by an HttpListener on 127.0.0.1, on a free port.</summary>
    public sealed class Site : IDisposable {
        /// <summary>
        /// Served with a GB2312 charset header, so a download only gets this text back if it
        /// decodes by the header rather than as UTF-8.
        /// </summary>
        public const string GbText = "<html><title>网页</title><body>简体中文</body></html>";
        public static readonly byte[] GbBytes = Encoding.GetEncoding("GB2312").GetBytes(GbText);
        public readonly string Root;
        readonly HttpListener _listener = new HttpListener();
        readonly ManualResetEvent _closing = new ManualResetEvent(false);
        readonly Dictionary<string, string> _pages = new Dictionary<string, string>();

        public Site() {
            // Port 0 lets the system pick a free port. The probe is stopped right away so that
            // HttpListener can bind the same port.
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            Root = "http://127.0.0.1:" + ((IPEndPoint)probe.LocalEndpoint).Port + "/";
            probe.Stop();
            // 900 characters make long.html far longer than short.html, so leftover bytes from an
            // earlier download would show in a later result.
            string filler = new string('x', 900);
            _pages["/long.html"] = "<html><body>" + filler + "</body></html>";
            _pages["/short.html"] = "short";
            // The refresh has no delay and points to short.html; the long body shows whether the
            // first page leaked into the result.
            _pages["/refresh.html"] = "<html><head><meta http-equiv=\"refresh\" content=\"0; url=short.html\"></head><body>" + filler + "</body></html>";
            // ping and pong refresh to each other, which makes a loop that the download has to
            // stop.
            _pages["/ping.html"] = "<meta http-equiv=\"refresh\" content=\"0; url=pong.html\">ping";
            _pages["/pong.html"] = "<meta http-equiv=\"refresh\" content=\"0; url=ping.html\">pong";
            // The list holds a relative link with a title and bold text, plus an absolute one.
            // Outside the list are a root-relative nav link and a pager with a relative link and
            // an https link to port 1.
            _pages["/list/index.html"] = "<html><head><title>Index</title></head><body>\n<div id=\"nav\"><a href=\"/home.html\">Home</a></div>\n"
                + "<ul id=\"list\">\n<li><a href=\"a.html\" title=\"First\">Story <b>A</b></a></li>\n<li><a href=\"" + Root + "list/b.html\">Story B</a></li>\n</ul>\n"
                + "<div id=\"pager\"><a href=\"index_3.html\">3</a><a href=\"https://127.0.0.1:1/list/index_4.html\">4</a></div>\n</body></html>";
            _pages["/list/index_2.html"] = "<html><body><a href=\"c.html\">Story C</a></body></html>";
            _pages["/list/index_3.html"] = "<html><body><a href=\"/list/d.html\">Story D</a></body></html>";
            _listener.Prefixes.Add(Root);
            _listener.Start();
            // Runs until the listener is closed; then GetContext throws and the thread returns. As
            // a background thread it does not keep the test process alive.
            new Thread(() => {
                while (true) {
                    HttpListenerContext c;
                    try { c = _listener.GetContext(); } catch { return; }
                    ThreadPool.QueueUserWorkItem(_ => Serve(c));
                }
            }) { IsBackground = true }.Start();
        }

        void Serve(HttpListenerContext c) {
            string path = c.Request.Url.AbsolutePath, page;
            // The body defaults to empty, so slow, 500 and 404 replies send no bytes.
            byte[] body = new byte[0];
            c.Response.ContentType = "text/html; charset=utf-8";
            if (path == "/gb.html") {
                c.Response.ContentType = "text/html; charset=gb2312";
                body = GbBytes;
            } else if (path == "/slow.html") {
                // Holds the reply for up to 5 seconds, or until Dispose sets the event.
                _closing.WaitOne(5000);
            } else if (path == "/500.html") {
                c.Response.StatusCode = 500;
            } else if (_pages.TryGetValue(path, out page)) {
                body = Encoding.UTF8.GetBytes(page);
            } else {
                c.Response.StatusCode = 404;
            }
            // Write errors are dropped, for example when a client has already given up after a
            // timeout.
            try {
                c.Response.ContentLength64 = body.Length;
                c.Response.OutputStream.Write(body, 0, body.Length);
                c.Response.Close();
            } catch { }
        }

        public void Dispose() {
            // Set first, so any held slow.html request is released before the listener closes.
            _closing.Set();
            _listener.Close();
        }
    }

    public class UtilitiesTests : IClassFixture<Site>, IDisposable {
        readonly Site _site;
        /// <summary>
        /// xunit builds a new class instance for every test, so each test gets its own directory.
        /// </summary>
        readonly string _dir = Path.Combine(Path.GetTempPath(), "calnelia-tests-" + Guid.NewGuid().ToString("N"));

        public UtilitiesTests(Site site) {
            _site = site;
            Directory.CreateDirectory(_dir);
        }

        public void Dispose() {
            Directory.Delete(_dir, true);
        }

        static PagePart TitlePart() {
            var part = new PagePart { Name = "title" };
            // Picks the title element lazily; the next filter strips the tags, which leaves
            // "Hello" from Html.
            part.Filters.Add(new Filter(@"<title>.*?</title>"));
            part.Filters.Add(new Filter(@"</?title>", Filter.MatchTypes.Replace));
            return part;
        }

        const string Html = "<html><head><title>Hello</title></head><body><p>1</p><p>2</p></body></html>";

        // What the utilities do

        [Fact]
        public void GZipCompressesAFileBesideIt() {
            string file = Path.Combine(_dir, "a.txt");
            // 500 repeats of "gzip me" give 4000 repetitive characters, which compress to far
            // fewer bytes.
            File.WriteAllText(file, string.Concat(Enumerable.Repeat("gzip me ", 500)));
            GZip.Compress(file);
            using (var gz = new GZipStream(File.OpenRead(file + ".gz"), CompressionMode.Decompress))
            using (var back = new MemoryStream()) {
                gz.CopyTo(back);
                Assert.Equal(File.ReadAllBytes(file), back.ToArray());
            }
            Assert.True(new FileInfo(file + ".gz").Length < new FileInfo(file).Length);
        }

        [Fact]
        public void SiteRecordGoesToXmlStringAndFileAndBack() {
            // The ampersand checks that the XML round trip escapes and restores it.
            var site = new WebSite { Name = "Local", Comment = "pages & links" };
            WebSite fromString = Serialize.XmlDeSerialize<WebSite>(Serialize.XmlString(site));
            string file = Path.Combine(_dir, "site.xml");
            Serialize.XmlSave(file, site);
            WebSite fromFile = Serialize.XmlFileDeSerialize<WebSite>(file);
            foreach (WebSite w in new[] { fromString, fromFile }) {
                Assert.Equal("Local", w.Name);
                Assert.Equal("pages & links", w.Comment);
            }
        }

        [Fact]
        public void PagePartGoesToBinaryStreamAndFileAndBack() {
            PagePart part = TitlePart();
            string file = Path.Combine(_dir, "part.bin");
            part.Save(file);
            PagePart fromFile = Serialize.BinaryDeSerialize<PagePart>(file);
            PagePart fromStream = Serialize.BinaryDeSerialize<PagePart>(Serialize.BinaryStream(part));
            Assert.Equal("Hello", fromFile.GetResult(Html));
            Assert.Equal("Hello", fromStream.GetResult(Html));
            string other = Path.Combine(_dir, "site.bin");
            Serialize.BinarySave(other, new WebSite { Name = "Local" });
            // A WebSite read back as a PagePart throws, both from a file and from a stream.
            Assert.Throws<SerializationException>(() => Serialize.BinaryDeSerialize<PagePart>(other));
            Assert.Throws<SerializationException>(() => Serialize.BinaryDeSerialize<PagePart>(Serialize.BinaryStream(new WebSite())));
        }

        [Fact]
        public void MissingBinaryFileGivesTheDefault() {
            // A missing file gives default(PagePart), which is null, instead of throwing.
            Assert.Null(Serialize.BinaryDeSerialize<PagePart>(Path.Combine(_dir, "none.bin")));
        }

        [Fact]
        public void FixImageCutCropsAndScalesWithTheOffset() {
            string src = Path.Combine(_dir, "wide.png"), left = Path.Combine(_dir, "left.png"), right = Path.Combine(_dir, "right.png");
            // 400 by 200 with the left half red and the right half blue.
            using (var b = new Bitmap(400, 200))
            using (var g = Graphics.FromImage(b)) {
                g.FillRectangle(Brushes.Red, 0, 0, 200, 200);
                g.FillRectangle(Brushes.Blue, 200, 0, 200, 200);
                b.Save(src);
            }
            // Both outputs are 50 by 50. Offset -100 lands in the red half and +100 in the blue
            // half, checked at the centre pixel (25, 25).
            Tools.FixImageCut(src, left, 50, 50, -100, true);
            Tools.FixImageCut(src, right, 50, 50, 100, true);
            using (var l = new Bitmap(left))
            using (var r = new Bitmap(right)) {
                Assert.Equal(new Size(50, 50), l.Size);
                Assert.Equal(Color.Red.ToArgb(), l.GetPixel(25, 25).ToArgb());
                Assert.Equal(Color.Blue.ToArgb(), r.GetPixel(25, 25).ToArgb());
            }
            // A missing source image gives null.
            Assert.Null(Tools.FixImageCut(Path.Combine(_dir, "none.png"), 50, 50, 0, true));
        }

        [Fact]
        public void DownloadGivesTextBytesBase64TypeAndLength() {
            using (var d = new Download(_site.Root + "gb.html")) {
                d.Get();
                // DistanceMessage stays null when the request succeeds.
                Assert.Null(d.DistanceMessage);
                Assert.Equal(Site.GbText, d.ResultText);
                // ResultStream keeps the raw GB2312 bytes, while ResultText holds the decoded
                // text.
                Assert.Equal(Site.GbBytes, d.ResultStream.ToArray());
                Assert.Equal(Convert.ToBase64String(Site.GbBytes), d.ResultBase64);
                Assert.Equal("text/html; charset=gb2312", d.ContentType);
                Assert.Equal(Site.GbBytes.Length, d.ContentLength);
            }
        }

        [Fact]
        public void ConvertUriResolvesRelativeAddresses() {
            const string page = "http://127.0.0.1/list/index.html";
            // a.html resolves against the page's folder, /b.html against the root, and absolute
            // addresses keep their own port and scheme.
            Assert.Equal("http://127.0.0.1/list/a.html", new Download.ConvertURI(page, "a.html").ToString());
            Assert.Equal("http://127.0.0.1/b.html", new Download.ConvertURI(page, "/b.html").ToString());
            Assert.Equal("http://127.0.0.1:81/c.html", new Download.ConvertURI(page, "http://127.0.0.1:81/c.html").ToString());
            Assert.Equal("https://127.0.0.1/c.html", new Download.ConvertURI(page, "https://127.0.0.1/c.html").ToString());
            // An empty relative address gives back the page address itself.
            Assert.Equal(page, new Download.ConvertURI(page, "").ToString());
        }

        [Fact]
        public void FiltersMatchOneOrAllAndReplaceWithCountAndStart() {
            const string s = "a1 b22 c333";
            var single = new Filter(@"\d+");
            single.Run(s);
            // A single-result filter keeps only the first match, "1".
            Assert.Equal("1", single.ToString());
            var multi = new Filter(@"\d+", Filter.ResultTypes.Multi);
            multi.Run(s);
            Assert.Equal(new[] { "1", "22", "333" }, multi.GetResult());
            var replace = new Filter(@"\d+", Filter.ResultTypes.Multi, Filter.MatchTypes.Replace, "#");
            replace.Run(s);
            // All three digit runs are replaced with "#".
            Assert.Equal("a# b# c#", replace.ToString());
            // At most one replacement, searched from index 3. In "a1 b22 c333" that index is 'b',
            // so only "22" changes.
            replace.ReplaceCount = 1;
            replace.ReplaceStart = 3;
            replace.Run(s);
            Assert.Equal("a1 b# c333", replace.ToString());
        }

        [Fact]
        public void WebPageGivesNamedPartsAndPartsKeepInXml() {
            var page = new WebPage(Html);
            page.PageParts.Add(TitlePart());
            Assert.Equal("Hello", page["title"]);
            // An unknown part name gives an empty string rather than null or an exception.
            Assert.Equal("", page["none"]);
            string file = Path.Combine(_dir, "part.xml");
            page.PageParts[0].SaveXml(file);
            Assert.Equal("Hello", Serialize.XmlFileDeSerialize<PagePart>(file).GetResult(Html));
        }

        [Fact]
        public void IndexPageListsTheFilteredLinks() {
            var index = new IndexPage { Url = _site.Root + "list/index.html", Name = "list" };
            // The filter keeps only the list, so the nav Home link and pager links are not
            // indexed.
            index.Filters.Add(new Filter(@"<ul id=""list"">[\s\S]*?</ul>"));
            index.GetIndex();
            Assert.Equal(2, index.Index.Length);
            Assert.Equal(_site.Root + "list/a.html", index.Index[0].Href);
            // The link text loses its b tags, and the title attribute comes through as Title.
            Assert.Equal("Story A", index.Index[0].Text);
            Assert.Equal("First", index.Index[0].Title);
            Assert.Equal(_site.Root + "list/b.html", index.Index[1].Href);
            Assert.Equal("Story B", index.Index[1].Text);
        }

        [Fact]
        public void MetaRefreshIsFollowedToTheNewPageAlone() {
            using (var d = new Download(_site.Root + "refresh.html")) {
                d.Get();
                // The refresh is followed and URI moves to the target, so the text is only the
                // short page.
                Assert.Equal(_site.Root + "short.html", d.URI.ToString());
                Assert.Equal("short", d.ResultText);
            }
            using (var d = new Download(_site.Root + "ping.html")) {
                d.Get();
                // Checks only that the text matches the page the URI ends on, whichever of ping or
                // pong that is.
                Assert.EndsWith(Path.GetFileNameWithoutExtension(d.URI.AbsolutePath), d.ResultText);
            }
        }

        // Faults mended

        [Fact]
        public void SecondGetOnAShorterPageGivesThatPageAlone() {
            using (var d = new Download(new Uri(_site.Root + "long.html"))) {
                // A Uri given to the constructor comes back through the Url string property.
                Assert.Equal(_site.Root + "long.html", d.Url);
                d.Get();
                d.Url = _site.Root + "short.html";
                d.Get();
                // The second, shorter download gives exactly its own text, with no tail left over
                // from long.html.
                Assert.Equal("short", d.ResultText);
            }
        }

        [Fact]
        public void DefaultFilterInAChainPassesTheTextOn() {
            var part = new PagePart { Name = "number" };
            // A default filter first in the chain hands its input on unchanged, and the chain
            // works again for a second input.
            part.Filters.Add(new Filter());
            part.Filters.Add(new Filter(@"\d+"));
            Assert.Equal("1", part.GetResult("a1"));
            Assert.Equal("2", part.GetResult("b2"));
        }

        [Fact]
        public void NewIndexPageCanBeReadRunAndSaved() {
            var index = new IndexPage();
            // A new IndexPage has empty strings, not nulls, and an empty Index after GetIndex.
            Assert.Equal("", index.Url);
            Assert.Equal("", index.Name);
            index.GetIndex();
            Assert.Empty(index.Index);
            Assert.Contains("<IndexPage", Serialize.XmlString(index));
        }

        [Fact]
        public void SubIndexHoldsThisRunsFormattedAndFilteredPages() {
            // The {0} format with start 2 and a maximum count of 1 gives index_2. The pager filter
            // adds index_3 and the https link on port 1.
            var index = new IndexPage { Url = _site.Root + "list/index.html", SubIndexFormat = _site.Root + "list/index_{0}.html", SubIndexStartNumber = 2, SubIndexMaxCount = 1 };
            index.SubIndexFilters.Add(new Filter(@"<div id=""pager"">[\s\S]*?</div>"));
            index.GetIndex();
            Assert.Equal(new[] { _site.Root + "list/index_2.html", _site.Root + "list/index_3.html", "https://127.0.0.1:1/list/index_4.html" }, index.SubIndex);
            Assert.Contains(index.Index, h => h.Href == _site.Root + "list/c.html");
            Assert.Contains(index.Index, h => h.Href == _site.Root + "list/d.html");
            index.SubIndexStartNumber = 3;
            index.SubIndexFilters.Clear();
            // With start 3 and no filters, GetSubPage gives only the formatted index_3, which
            // replaces the earlier list.
            index.GetSubPage();
            Assert.Equal(new[] { _site.Root + "list/index_3.html" }, index.SubIndex);
        }

        // Error paths

        [Fact]
        public void HttpErrorsGiveTheirCodeAndNoText() {
            using (var d = new Download(_site.Root + "missing.html")) {
                d.Get();
                // The status code comes through and the text is empty. The same object is then
                // reused for the 500 page.
                Assert.Equal(404, d.DistanceErrorCode);
                Assert.Equal("", d.ResultText);
                d.Url = _site.Root + "500.html";
                d.Get();
                Assert.Equal(500, d.DistanceErrorCode);
            }
        }

        [Fact]
        public void TimeoutEndsTheRequestWithAMessage() {
            // The second argument is a short timeout. The server holds slow.html for up to 5
            // seconds, so finishing within 4 seconds shows the timeout ended the request.
            using (var d = new Download(_site.Root + "slow.html", 1)) {
                var started = DateTime.Now;
                d.Get();
                Assert.True(DateTime.Now - started < TimeSpan.FromSeconds(4));
                Assert.NotNull(d.DistanceMessage);
                Assert.Equal("", d.ResultText);
            }
        }
    }
}
