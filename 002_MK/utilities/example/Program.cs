using System;
using System.Drawing;
using System.IO;
using CALNELIA;
using CALNELIA.WebPumper;

// Downloads a page, prints its links and its "title" part, gzips it, keeps the part as XML and binary, and crops an image.
static class Program {
    static int Main(string[] args) {
        if (args.Length == 0) {
            Console.Error.WriteLine("usage: CALNELIA.Utilities.Example.exe URL [output folder]");
            return 2;
        }
        string url = args[0];
        string dir = args.Length > 1 ? args[1] : Path.Combine(Path.GetTempPath(), "calnelia-example");
        Directory.CreateDirectory(dir);

        // Download the page.
        string html;
        byte[] bytes;
        using (var download = new Download(url)) {
            download.Get();
            if (download.DistanceMessage != null) {
                Console.Error.WriteLine("download failed: " + download.DistanceMessage);
                return 1;
            }
            html = download.ResultText;
            bytes = download.ResultStream.ToArray();
            Console.WriteLine("{0}: {1}, {2} bytes", download.URI, download.ContentType, download.ResultStream.Length);
        }

        // A named part: the page's title, through a chain of two filters.
        var title = new PagePart { Name = "title" };
        title.Filters.Add(new Filter(@"<title>[\s\S]*?</title>"));
        title.Filters.Add(new Filter(@"</?title>", Filter.MatchTypes.Replace));
        var page = new WebPage(html);
        page.PageParts.Add(title);
        Console.WriteLine("title: " + page["title"]);

        // The page's links.
        var index = new IndexPage { Url = url, Name = "links" };
        index.GetIndex();
        Console.WriteLine("{0} links:", index.Index.Length);
        foreach (IndexPage.HrefItem link in index.Index)
            Console.WriteLine("  {0}  {1}", link.Href, link.Text);

        // Gzip the page.
        string file = Path.Combine(dir, "page.html");
        File.WriteAllBytes(file, bytes);
        GZip.Compress(file);
        Console.WriteLine("gzip: {0} ({1} bytes) -> {0}.gz ({2} bytes)", file, new FileInfo(file).Length, new FileInfo(file + ".gz").Length);

        // Keep the part as XML and as binary, read both back and run them again.
        string xml = Path.Combine(dir, "title.xml"), bin = Path.Combine(dir, "title.bin");
        title.SaveXml(xml);
        title.Save(bin);
        Console.WriteLine("xml:    {0} -> title: {1}", xml, Serialize.XmlFileDeSerialize<PagePart>(xml).GetResult(html));
        Console.WriteLine("binary: {0} -> title: {1}", bin, Serialize.BinaryDeSerialize<PagePart>(bin).GetResult(html));

        // Crop a 400x200 picture (red left half, blue right half) to 100x100, from its left and its right.
        string picture = Path.Combine(dir, "picture.png");
        using (var bitmap = new Bitmap(400, 200))
        using (var g = Graphics.FromImage(bitmap)) {
            g.FillRectangle(Brushes.Red, 0, 0, 200, 200);
            g.FillRectangle(Brushes.Blue, 200, 0, 200, 200);
            bitmap.Save(picture);
        }
        foreach (int offset in new[] { -100, 100 }) {
            string cut = Path.Combine(dir, offset < 0 ? "left.png" : "right.png");
            Tools.FixImageCut(picture, cut, 100, 100, offset, true);
            using (var result = new Bitmap(cut))
                Console.WriteLine("crop:   {0} offset {1} -> {2} {3}x{4}, centre {5}", picture, offset, cut, result.Width, result.Height, result.GetPixel(50, 50).Name);
        }
        return 0;
    }
}
