// Stand-in for the DocuWorks host: the document file format it writes itself. A document is a zip
// holding an XML manifest (pages, annotations, attributes, binder children, original data) and the
// page and annotation images; a file without that manifest is refused with DocuWorksException.
// PDF pages come in as images rendered by the PDF core (BelvoRo.Pdf2).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Xml.Linq;
using BelvoRo.DocuWorksAPI;
using BelvoRo.Pdf2;

namespace BelvoRo
{
    sealed class XdwData
    {
        const string Manifest = "docuworks-standin.xml";
        internal XElement Root;
        internal readonly Dictionary<string, byte[]> Blobs = new Dictionary<string, byte[]>();

        internal static XdwData Load(string aFileName)
        {
            Xdw.Require(aFileName);
            var d = new XdwData();
            try
            {
                using (var z = new ZipArchive(new MemoryStream(File.ReadAllBytes(aFileName)), ZipArchiveMode.Read))
                {
                    var m = z.GetEntry(Manifest);
                    if (m == null) throw new InvalidDataException();
                    using (var s = m.Open()) d.Root = XDocument.Load(s).Root;
                    foreach (var e in z.Entries.Where(x => x.FullName.StartsWith("blobs/")))
                        using (var s = e.Open()) { var ms = new MemoryStream(); s.CopyTo(ms); d.Blobs[e.Name] = ms.ToArray(); }
                }
            }
            catch (Exception ex) when (ex is InvalidDataException || ex is System.Xml.XmlException)
            {
                throw Err.Make("XDW_E_BAD_FORMAT", string.Format("DocuWorks文書を開けません。 '{0}'", aFileName));
            }
            if (d.Root.Name != "xdw") throw Err.Make("XDW_E_BAD_FORMAT", string.Format("DocuWorks文書を開けません。 '{0}'", aFileName));
            return d;
        }

        internal void Save(string aFileName)
        {
            var used = new HashSet<string>(Root.DescendantsAndSelf().Select(e => (string)e.Attribute("img")).Where(x => x != null));
            string temp = aFileName + ".saving";
            using (var f = new FileStream(temp, FileMode.Create))
            using (var z = new ZipArchive(f, ZipArchiveMode.Create))
            {
                using (var s = z.CreateEntry(Manifest).Open()) new XDocument(Root).Save(s);
                foreach (var b in Blobs.Where(x => used.Contains(x.Key)))
                    using (var s = z.CreateEntry("blobs/" + b.Key, CompressionLevel.Fastest).Open()) s.Write(b.Value, 0, b.Value.Length);
            }
            File.Copy(temp, aFileName, true);
            File.Delete(temp);
        }

        internal string AddBlob(byte[] aData, string aExt)
        {
            string name = Guid.NewGuid().ToString("N") + aExt.ToLowerInvariant();
            Blobs[name] = aData;
            return name;
        }

        /// <summary>Copies an element of another document (with its images) under aParent.</summary>
        internal XElement AddCopy(XdwData aFrom, XElement aElement, XElement aParent, XElement aBefore = null)
        {
            var c = new XElement(aElement);
            foreach (var n in c.DescendantsAndSelf().Select(e => (string)e.Attribute("img")).Where(x => x != null)) Blobs[n] = aFrom.Blobs[n];
            foreach (var a in c.DescendantsAndSelf("ann")) a.SetAttributeValue("key", Xdw.NewKey());
            if (aBefore != null) aBefore.AddBeforeSelf(c); else aParent.Add(c);
            return c;
        }

        internal Bitmap Image(XElement aElement)
        {
            using (var img = System.Drawing.Image.FromStream(new MemoryStream(Blobs[(string)aElement.Attribute("img")]))) return new Bitmap(img);
        }
    }

    static class Xdw
    {
        internal static int ToUnit(double aPixels, double aDpi) { return (int)Math.Round(aPixels * 2540.0 / aDpi); }
        internal static int ToPixels(int aUnits, double aDpi) { return Math.Max(1, (int)Math.Round(aUnits * aDpi / 2540.0)); }
        internal static string NewKey() { return Guid.NewGuid().ToString("N").Substring(0, 16).ToUpperInvariant(); }
        internal static int I(XElement e, string n, int aDefault = 0) { var a = e.Attribute(n); return a == null ? aDefault : (int)a; }

        internal static void Require(string aFileName)
        {
            if (string.IsNullOrEmpty(aFileName) || !File.Exists(aFileName)) throw Err.Make("XDW_E_FILE_NOT_FOUND", string.Format("ファイルが見つかりません。 '{0}'", aFileName));
        }

        internal static bool IsImageFile(string aFileName)
        {
            return new[] { ".tif", ".tiff", ".jpg", ".jpeg", ".png", ".bmp", ".gif" }.Contains(Path.GetExtension(aFileName).ToLowerInvariant());
        }

        internal static Image LoadImage(string aFileName)
        {
            Require(aFileName);
            Image img;
            byte[] bytes = File.ReadAllBytes(aFileName);
            try { img = System.Drawing.Image.FromStream(new MemoryStream(bytes)); }
            catch (ArgumentException) { throw Err.Make("XDW_E_BAD_FORMAT", string.Format("イメージファイルを読み込めません。 '{0}'", aFileName)); }
            // A TIFF frame's ResolutionUnit (0x128) 3 gives its resolution per centimetre: turn it into dpi.
            for (int i = img.RawFormat.Equals(ImageFormat.Tiff) ? img.GetFrameCount(FrameDimension.Page) - 1 : -1; i >= 0; i--)
            {
                img.SelectActiveFrame(FrameDimension.Page, i);
                if (img.PropertyIdList.Contains(0x128) && img.GetPropertyItem(0x128).Value[0] == 3)
                    ((Bitmap)img).SetResolution((float)Math.Round(img.HorizontalResolution * 2.54, 2), (float)Math.Round(img.VerticalResolution * 2.54, 2));
            }
            // libgdiplus reads a BMP's resolution as 0: take the header's (pixels per metre).
            if (img.RawFormat.Equals(ImageFormat.Bmp) && BitConverter.ToInt32(bytes, 38) > 0 && BitConverter.ToInt32(bytes, 42) > 0)
                ((Bitmap)img).SetResolution((float)Math.Round(BitConverter.ToInt32(bytes, 38) * 0.0254, 2), (float)Math.Round(BitConverter.ToInt32(bytes, 42) * 0.0254, 2));
            return img;
        }

        internal static XdwData NewDocument(string aType = "Document")
        {
            return new XdwData { Root = new XElement("xdw", new XAttribute("type", aType), new XAttribute("show", 0)) };
        }

        internal static XdwData Load(string aFileName) { return XdwData.Load(aFileName); }

        static readonly int[][] sPapers = { new[] { 14800, 21000 }, new[] { 18200, 25700 }, new[] { 21000, 29700 }, new[] { 25700, 36400 }, new[] { 29700, 42000 } };

        /// <summary>Adds one page per image frame, sized as the create option says.</summary>
        internal static void AddImagePages(XdwData aData, string aImageFile, XDW_CREATE_OPTION_EX2 aOption, XElement aBefore = null)
        {
            string ext = Path.GetExtension(aImageFile).ToLowerInvariant();
            bool fixedDpi = ext == ".jpg" || ext == ".jpeg" || ext == ".bmp";
            using (var img = LoadImage(aImageFile))
            {
                int frames = img.GetFrameCount(FrameDimension.Page);
                for (int i = 0; i < frames; i++)
                {
                    img.SelectActiveFrame(FrameDimension.Page, i);
                    float hr = fixedDpi || img.HorizontalResolution <= 1 ? 200 : img.HorizontalResolution;
                    float vr = fixedDpi || img.VerticalResolution <= 1 ? 200 : img.VerticalResolution;
                    int depth = img.PixelFormat == PixelFormat.Format1bppIndexed ? 1 : img.PixelFormat == PixelFormat.Format8bppIndexed ? 8 : 24;
                    // A grey file gives its own depth: a TIFF frame's photometric (0x106) 0 or 1 with its bits per sample (0x102), a PNG header's colour type 0 or 4 with its bit depth.
                    byte[] png = ext == ".png" ? File.ReadAllBytes(aImageFile) : null;
                    bool tiffGrey = img.PropertyIdList.Contains(0x106) && img.GetPropertyItem(0x106).Value[0] <= 1;
                    if (tiffGrey || png != null && (png[25] == 0 || png[25] == 4)) depth = (tiffGrey ? img.GetPropertyItem(0x102).Value[0] : png[24]) == 1 ? 1 : 8;
                    int iw = ToUnit(img.Width, hr), ih = ToUnit(img.Height, vr), pw = iw, ph = ih;
                    double zoom = 1;
                    bool center = false;
                    switch (aOption.FitImage.Value)
                    {
                        case XDW_CREATE.FITDEF:
                            var paper = sPapers.Select(p => ih >= iw ? p : new[] { p[1], p[0] }).FirstOrDefault(p => p[0] >= iw && p[1] >= ih);
                            if (paper != null) { pw = paper[0]; ph = paper[1]; }
                            break;
                        case XDW_CREATE.AutoSel_Local:
                            pw = aOption.Width.Value > 0 ? aOption.Width.Value : iw; ph = aOption.Height.Value > 0 ? aOption.Height.Value : ih;
                            zoom = Math.Min(aOption.ZoomDetail.Value, 100) / 100.0;
                            break;
                        case XDW_CREATE.UseInternalFit:
                            pw = aOption.Width.Value > 0 ? aOption.Width.Value : iw; ph = aOption.Height.Value > 0 ? aOption.Height.Value : ih;
                            zoom = Math.Min((double)pw / iw, (double)ph / ih); center = true;
                            break;
                    }
                    byte[] bytes;
                    string cmp = "png";
                    // JPEG kinds store colour and grey pages as JPEG of their quality; LOSSLESS and the others, and black-and-white pages, losslessly.
                    var c = aOption.Compress.Value;
                    bool jpeg = depth > 1 && (c == XDW_COMPRESS.NORMAL || c == XDW_COMPRESS.HIGHQUALITY || c == XDW_COMPRESS.HIGHCOMPRESS || c == XDW_COMPRESS.JPEG || c >= XDW_COMPRESS.MRC_NORMAL);
                    int pxW = img.Width, pxH = img.Height;
                    if (pw == iw && ph == ih && zoom == 1)
                    {
                        if (frames == 1 && (ext == ".jpg" || ext == ".jpeg") && c == XDW_COMPRESS.NORMAL) { bytes = File.ReadAllBytes(aImageFile); cmp = "jpeg"; }
                        else using (var b = new Bitmap(img)) bytes = Png(b);
                    }
                    else
                    {
                        pxW = ToPixels(pw, hr); pxH = ToPixels(ph, vr);
                        using (var canvas = new Bitmap(pxW, pxH, PixelFormat.Format24bppRgb))
                        {
                            using (var g = Graphics.FromImage(canvas))
                            {
                                g.Clear(Color.White);
                                g.InterpolationMode = InterpolationMode.HighQualityBicubic;
                                float w = (float)(img.Width * zoom), h = (float)(img.Height * zoom);
                                g.DrawImage(img, center ? (pxW - w) / 2 : 0, center ? (pxH - h) / 2 : 0, w, h);
                            }
                            bytes = Png(canvas);
                        }
                    }
                    if (jpeg && cmp == "png") { bytes = Jpeg(bytes, c); cmp = "jpeg"; }
                    var page = new XElement("page", new XAttribute("w", pw), new XAttribute("h", ph), new XAttribute("hr", (int)Math.Round(hr)), new XAttribute("vr", (int)Math.Round(vr)),
                        new XAttribute("deg", 0), new XAttribute("iw", pxW), new XAttribute("ih", pxH), new XAttribute("depth", depth), new XAttribute("cmp", cmp), new XAttribute("compress", (int)c),
                        new XAttribute("ow", iw), new XAttribute("oh", ih), new XAttribute("ohr", (int)Math.Round(hr)), new XAttribute("ovr", (int)Math.Round(vr)),
                        new XAttribute("img", aData.AddBlob(bytes, cmp == "png" ? ".png" : ".jpg")));
                    if (aBefore != null) aBefore.AddBeforeSelf(page); else aData.Root.Add(page);
                }
            }
        }

        /// <summary>Renders each PDF page through the PDF core at 200 dpi and adds it as an image page of the PDF page's size.</summary>
        internal static void AddPdfPages(XdwData aData, string aPdfFile, XDW_COMPRESS aCompress = XDW_COMPRESS.LOSSLESS)
        {
            string folder = Path.Combine(Path.GetTempPath(), "xdw-pdf-" + NewKey());
            Directory.CreateDirectory(folder);
            try
            {
                using (var session = new PdfSession())
                using (var document = session.Open(aPdfFile, PdfOpenMode.ReadOnly))
                    foreach (var rendered in document.RenderPages(null, folder, new PdfRenderOptions { Dpi = 200, Format = PdfRenderFormat.Tiff, Overwrite = true }))
                    {
                        var option = new XDW_CREATE_OPTION_EX2();
                        option.FitImage.Value = XDW_CREATE.UseInternalFit;
                        option.Compress.Value = aCompress;
                        option.Width.Value = (int)Math.Round(document.Pages[rendered.Index].Width * 100);
                        option.Height.Value = (int)Math.Round(document.Pages[rendered.Index].Height * 100);
                        AddImagePages(aData, rendered.Path, option);
                    }
            }
            finally { Directory.Delete(folder, true); }
        }

        internal static byte[] Png(Image aImage) { var ms = new MemoryStream(); aImage.Save(ms, ImageFormat.Png); return ms.ToArray(); }
        internal static byte[] Jpeg(byte[] aImage, XDW_COMPRESS aCompress)
        {
            var ms = new MemoryStream();
            var p = new EncoderParameters(1);
            p.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, DocuWorksPage.Quality(aCompress));
            using (var i = System.Drawing.Image.FromStream(new MemoryStream(aImage))) using (var b = new Bitmap(i)) b.Save(ms, ImageFiles.Codec(ImageFormat.Jpeg), p);
            return ms.ToArray();
        }

        /// <summary>Draws the page (and its visible annotations) at aDpi in the given colour mode.</summary>
        internal static Bitmap Render(XdwData aData, XElement aPage, int aDpi, XDW_IMAGE_COLOR aColor, bool aAnnotations)
        {
            if (aDpi < 10 || aDpi > 1200) throw Err.Make("XDW_E_INVALIDARG", string.Format("解像度が正しくありません。 {0}", aDpi));
            var bmp = new Bitmap(ToPixels(I(aPage, "w"), aDpi), ToPixels(I(aPage, "h"), aDpi), PixelFormat.Format24bppRgb);
            bmp.SetResolution(aDpi, aDpi);
            using (var g = Graphics.FromImage(bmp))
            using (var img = aData.Image(aPage))
            {
                g.Clear(Color.White);
                g.InterpolationMode = InterpolationMode.HighQualityBicubic;
                g.DrawImage(img, new Rectangle(0, 0, bmp.Width, bmp.Height));
                if (aAnnotations) foreach (var a in aPage.Elements("ann")) DocuWorksAnnotation.Draw(g, aData, a, aDpi / 2540f);
            }
            if (aColor != XDW_IMAGE_COLOR.Color) ToGray(bmp, aColor != XDW_IMAGE_COLOR.Gray, aColor == XDW_IMAGE_COLOR.MonoHighQuality);
            return bmp;
        }

        /// <summary>Grey, or black and white by a threshold, or (aDiffuse) halftoned by Floyd-Steinberg error diffusion.</summary>
        static void ToGray(Bitmap aBitmap, bool aMono, bool aDiffuse = false)
        {
            var err = new int[2, aBitmap.Width + 2];
            var r = new Rectangle(0, 0, aBitmap.Width, aBitmap.Height);
            var data = aBitmap.LockBits(r, ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb);
            var px = new byte[data.Stride * data.Height];
            System.Runtime.InteropServices.Marshal.Copy(data.Scan0, px, 0, px.Length);
            for (int y = 0; y < data.Height; y++)
                for (int x = 0; x < data.Width; x++)
                {
                    int i = y * data.Stride + x * 3;
                    int v = (px[i] * 29 + px[i + 1] * 150 + px[i + 2] * 77) >> 8;
                    if (aDiffuse)
                    {
                        int g = v + err[y & 1, x + 1] / 16, q;
                        err[y & 1, x + 1] = 0;
                        v = g < 128 ? 0 : 255; q = g - v;
                        err[y & 1, x + 2] += q * 7; err[~y & 1, x] += q * 3; err[~y & 1, x + 1] += q * 5; err[~y & 1, x + 2] += q;
                    }
                    else if (aMono) v = v < 128 ? 0 : 255;
                    px[i] = px[i + 1] = px[i + 2] = (byte)v;
                }
            System.Runtime.InteropServices.Marshal.Copy(px, 0, data.Scan0, px.Length);
            aBitmap.UnlockBits(data);
        }

        /// <summary>Re-makes every page as an image with its annotations drawn in, then saves.</summary>
        internal static void Imaging(string aFileName, int? aDpi, XDW_IMAGE_COLOR aColor, int? aAppDpi = null, XDW_IMAGE_COLOR? aAppColor = null)
        {
            var data = Load(aFileName);
            foreach (var p in data.Root.Descendants("page"))
            {
                bool app = I(p, "app") == 1;
                int dpi = (app ? aAppDpi : aDpi) ?? I(p, "hr");
                var color = app ? aAppColor ?? aColor : aColor;
                using (var b = Render(data, p, dpi, color, true))
                {
                    p.SetAttributeValue("img", data.AddBlob(Png(b), ".png"));
                    p.SetAttributeValue("hr", dpi); p.SetAttributeValue("vr", dpi); p.SetAttributeValue("iw", b.Width); p.SetAttributeValue("ih", b.Height);
                    p.SetAttributeValue("cmp", "png");
                    p.SetAttributeValue("depth", color == XDW_IMAGE_COLOR.Color ? 24 : color == XDW_IMAGE_COLOR.Gray ? 8 : 1);
                    p.SetAttributeValue("app", null);
                }
                p.Elements("ann").Remove();
            }
            data.Save(aFileName);
        }
    }
}
