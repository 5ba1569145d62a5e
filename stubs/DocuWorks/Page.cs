// Stand-in for the DocuWorks host (its API DLL and the maker's .NET wrapper): one page of a document,
// rendered from its stored image with the annotations drawn on; rotation, noise reduction, text search
// and page extraction work on that data. OCR and automatic upright read the page with the OCR module beside the programs.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using BelvoRo.DocuWorksAPI;

namespace BelvoRo
{
    public class DocuWorksPage
    {
        internal readonly DocuWorksDocument Doc;
        internal readonly XElement E;
        internal DocuWorksPage(DocuWorksDocument aDoc, XElement aE) { Doc = aDoc; E = aE; }

        int A(string n) { return Xdw.I(E, n); }
        public int No { get { return Doc.PageElements().IndexOf(E) + 1; } }
        public DocuWorksPageCollection ParentPages { get { return Doc.Pages; } }
        public string Text { get { return (string)E.Element("text") ?? ""; } }
        public DocuWorksAnnotationCollection Annotations { get { return new DocuWorksAnnotationCollection(this, E); } }
        public PageUserAttributes UserAttributes { get { return new PageUserAttributes(Doc, E); } }
        /// <summary>Signatures on the page; documents written here cannot be signed.</summary>
        public DwList<DocuWorksSignature> Signatures { get { return new DwList<DocuWorksSignature>(); } }
        public void ClearInfo() { }

        public XDW_PAGE_INFO_EX Info
        {
            get
            {
                return new XDW_PAGE_INFO_EX
                {
                    Width = P.GetMm(A("w")), Height = P.GetMm(A("h")), PageType = P.Get(A("app") == 1 ? XDW_PGT.XDW_PGT_FROMAPPL : XDW_PGT.XDW_PGT_FROMIMAGE), HorRes = P.Get(A("hr")), VerRes = P.Get(A("vr")),
                    CompressType = P.Get((string)E.Attribute("cmp") == "jpeg" ? (XDW_COMPRESS)A("compress") : XDW_COMPRESS.LOSSLESS), Annotations = P.Get(E.Elements("ann").Count()),
                    Degree = P.Get(A("deg")), OrgWidth = P.GetMm(A("ow")), OrgHeight = P.GetMm(A("oh")), OrgHorRes = P.Get(A("ohr")), OrgVerRes = P.Get(A("ovr")),
                    ImageWidth = P.Get(A("iw")), ImageHeight = P.Get(A("ih"))
                };
            }
        }

        public XDW_PAGE_COLOR_INFO ColorInfo
        {
            get { int d = A("depth"); return new XDW_PAGE_COLOR_INFO { Color = P.Get(d == 1 ? XDW_PC.XDW_PC_BW : d == 8 ? XDW_PC.XDW_PC_GRAY : XDW_PC.XDW_PC_COLOR), ImageDepth = P.Get(d) }; }
        }

        bool ShowAnnotations { get { return !Doc.HideAnnotations && Xdw.I(Doc.D.Root, "show") == 0; } }

        public Bitmap ConvertToBitmap(XDW_IMAGE_OPTION aOption)
        {
            return Xdw.Render(Doc.D, E, aOption.Dpi.Value, aOption.Color.Value, ShowAnnotations);
        }

        /// <summary>Writes this page (to EndOfMultiPages for TIFF/PDF) as an image file of the option's format.</summary>
        public void ConvertToImageFile(string aFileName, XDW_IMAGE_OPTION aOption, object aFormatOption)
        {
            var pages = new List<XElement> { E };
            var tiff = aFormatOption as XDW_IMAGE_OPTION_TIFF;
            var pdf = aFormatOption as XDW_IMAGE_OPTION_PDF;
            int end = tiff != null ? tiff.EndOfMultiPages.Value : pdf != null ? pdf.EndOfMultiPages.Value : 0;
            var all = Doc.PageElements();
            for (int i = No + 1; i <= Math.Min(end, all.Count); i++) pages.Add(all[i - 1]);
            var bitmaps = pages.Select(p => Xdw.Render(Doc.D, p, aOption.Dpi.Value, aOption.Color.Value, ShowAnnotations)).ToList();
            try
            {
                if (pdf != null) ImageFiles.SavePdf(bitmaps, aFileName, Quality(pdf.Compress.Value));
                else if (tiff != null) ImageFiles.SaveTiff(bitmaps, aFileName);
                else if (aFormatOption is XDW_IMAGE_OPTION_JPEG) ImageFiles.SaveJpeg(bitmaps[0], aFileName, Quality(((XDW_IMAGE_OPTION_JPEG)aFormatOption).Compress.Value));
                else ImageFiles.Save(bitmaps[0], aFileName, aFormatOption is XDW_IMAGE_OPTION_DIB ? ImageFormat.Bmp : ImageFiles.FormatOf(aFileName), null);
            }
            finally { bitmaps.ForEach(b => b.Dispose()); }
        }

        internal static long Quality(XDW_COMPRESS c)
        {
            return c == XDW_COMPRESS.HIGHQUALITY || c == XDW_COMPRESS.MRC_HIGHQUALITY ? 90 : c == XDW_COMPRESS.HIGHCOMPRESS || c == XDW_COMPRESS.MRC_HIGHCOMPRESS ? 50 : 75;
        }

        /// <summary>A small image of the page (longer side 256 pixels), format by extension.</summary>
        public void ToThumbnailImageFile(string aFileName)
        {
            int dpi = Math.Max(10, (int)(256 * 2540.0 / Math.Max(A("w"), A("h"))));
            using (var b = Xdw.Render(Doc.D, E, dpi, XDW_IMAGE_COLOR.Color, ShowAnnotations)) b.Save(aFileName, ImageFiles.FormatOf(aFileName));
        }

        /// <summary>Writes this page with its annotations as a new document file.</summary>
        public void ToDocumentFile(string aFileName)
        {
            if (File.Exists(aFileName)) throw Err.Make("XDW_E_FILE_EXISTS", string.Format("文書ファイルを作成できません。 '{0}'", aFileName));
            var d = Xdw.NewDocument();
            d.AddCopy(Doc.D, E, d.Root);
            d.Save(aFileName);
        }

        /// <summary>Turns the page clockwise by 90, 180 or 270 degrees, annotations included.</summary>
        public void Rotate(string aDegree)
        {
            int deg;
            if (!int.TryParse(aDegree, out deg) || deg % 90 != 0) throw Err.Make("XDW_E_INVALIDARG", string.Format("回転角度が正しくありません。 {0}", aDegree));
            deg = ((deg % 360) + 360) % 360;
            Doc.Touch();
            for (int n = deg / 90; n > 0; n--)
            {
                int h = A("h");
                using (var b = Doc.D.Image(E))
                {
                    b.RotateFlip(RotateFlipType.Rotate90FlipNone);
                    E.SetAttributeValue("img", Doc.D.AddBlob(Xdw.Png(b), ".png"));
                    E.SetAttributeValue("cmp", "png");
                }
                foreach (var s in new[] { "w,h", "iw,ih", "hr,vr" }.Select(x => x.Split(','))) { int a = A(s[0]); E.SetAttributeValue(s[0], A(s[1])); E.SetAttributeValue(s[1], a); }
                foreach (var a in E.Descendants("ann")) DocuWorksAnnotation.Rotate90(a, h);
            }
            E.SetAttributeValue("deg", (A("deg") + deg) % 360);
        }

        /// <summary>Turns the page by the angle (0, 90, 180 or 270) at which OCR reads the most text across the page, on a copy turned step by step.</summary>
        public void RotateAuto()
        {
            var copy = new DocuWorksPage(Doc, new XElement(E));
            var read = new double[4];
            for (int n = 0; n < 4; n++)
            {
                if (n > 0) copy.Rotate("90");
                copy.ApplyOcr(null, null, 0, null, null, null, false, null, null, null, null, null, null, null);
                read[n] = copy.mRead;
            }
            int best = Array.IndexOf(read, read.Max());
            if (best > 0) Rotate((best * 90).ToString(CultureInfo.InvariantCulture));
        }

        /// <summary>The characters ApplyOcr last read in lines across the page, each counted by its line's score.</summary>
        double mRead;

        /// <summary>Reads the page image with the OCR module beside the programs (BelvoRo.Ocr\BelvoRo.Ocr.Module.exe, one
        /// request on its standard input), each given area (0.01 mm) on its own, keeps the lines read with their characters' boxes as the page's text and returns them.</summary>
        public string ApplyOcr(string aNoiseReduction, string aLanguage, XDW_OCR_MULTIPLE_LANGUAGES_V9 aLanguagesV9, string aInsertSpace, string aForm, string aColumn,
            bool aMultiLine, string aAutoDeskew, XDW_RECT[] aRects, string aPriorityV7, string aPriorityV9, string aEngineLevel, string aMixedRate, string aHalfSizeChar)
        {
            // Only aRects is used of the OCR options; the language, noise reduction, deskew and
            // other settings, which the DocuWorks API passes to its own OCR engine, have no effect
            // in this stub.
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BelvoRo.Ocr", "BelvoRo.Ocr.Module.exe");
            if (!File.Exists(exe)) throw Err.Make("XDW_E_NOT_INSTALLED", "DocuWorksのOCR機能がありません。");
            string png = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".png");
            var json = new System.Web.Script.Serialization.JavaScriptSerializer { MaxJsonLength = int.MaxValue };
            var lines = new List<string>();
            var boxes = new List<string>();
            mRead = 0;
            try
            {
                double hr = A("hr"), vr = A("vr");
                using (var b = Doc.D.Image(E)) b.Save(png, ImageFormat.Png);
                Func<int, double, int> px = (v, dpi) => (int)Math.Round(v * dpi / 2540.0);
                foreach (var r in aRects != null && aRects.Length > 0 ? aRects : new XDW_RECT[] { null })
                {
                    var req = new Dictionary<string, object> { ["cmd"] = "ocr", ["image"] = png };
                    if (r != null) req["region"] = new[] { px(r.Left.Value, hr), px(r.Top.Value, vr), px(r.Width.Value, hr), px(r.Height.Value, vr) };
                    var info = new System.Diagnostics.ProcessStartInfo(exe) { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true,
                        StandardOutputEncoding = new UTF8Encoding(false), WorkingDirectory = Path.GetDirectoryName(exe) };
                    string answer;
                    using (var proc = System.Diagnostics.Process.Start(info))
                    {
                        byte[] bytes = new UTF8Encoding(false).GetBytes(json.Serialize(req));
                        proc.StandardInput.BaseStream.Write(bytes, 0, bytes.Length);
                        proc.StandardInput.Close();
                        answer = proc.StandardOutput.ReadToEnd();
                        proc.WaitForExit();
                    }
                    var d = json.Deserialize<Dictionary<string, object>>(answer);
                    if (!(d.ContainsKey("ok") && true.Equals(d["ok"])))
                        throw Err.Make("XDW_E_UNEXPECTED", string.Format("OCRに失敗しました。 {0}", d.ContainsKey("error") ? d["error"] : answer));
                    // Pixels of the page image to 0.01 mm: the image covers the page.
                    Func<object, string, string, int> unit = (v, size, pixels) => (int)Math.Round(Convert.ToDouble(v) * A(size) / Convert.ToDouble(d[pixels]));
                    if (d.ContainsKey("lines") && d["lines"] is System.Collections.IEnumerable found)
                        foreach (Dictionary<string, object> l in found)
                        {
                            if (lines.Count > 0) boxes.Add("");
                            lines.Add((string)l["text"]);
                            if (!(bool)l["vertical"]) mRead += ((string)l["text"]).Trim().Length * Convert.ToDouble(l["score"]);
                            foreach (Dictionary<string, object> c in (System.Collections.IEnumerable)l["chars"])
                                boxes.AddRange(((string)c["t"]).Select(ch => string.Join(",", unit(c["x"], "w", "width_px"), unit(c["y"], "h", "height_px"), unit(c["w"], "w", "width_px"), unit(c["h"], "h", "height_px"))));
                        }
                }
            }
            finally { File.Delete(png); }
            // The page's text keeps one line break (a stored \r\n would come back as \n) and one box per character.
            E.SetElementValue("text", string.Join("\n", lines));
            E.Element("text").SetAttributeValue("boxes", string.Join("|", boxes));
            return string.Join("\r\n", lines);
        }

        /// <summary>Removes isolated dark specks from the page image ("Weak", "Normal" or "Strong").</summary>
        public void ReduceNoise(string aLevel)
        {
            int k = Array.IndexOf(new[] { "weak", "normal", "strong" }, (aLevel ?? "").ToLowerInvariant());
            if (k < 0) throw Err.Make("XDW_E_INVALIDARG", string.Format("ノイズ除去の強さが正しくありません。 {0}", aLevel));
            Doc.Touch();
            using (var b = Doc.D.Image(E))
            using (var c = b.Clone(new Rectangle(0, 0, b.Width, b.Height), PixelFormat.Format24bppRgb))
            {
                var r = new Rectangle(0, 0, c.Width, c.Height);
                var data = c.LockBits(r, ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb);
                var px = new byte[data.Stride * data.Height];
                System.Runtime.InteropServices.Marshal.Copy(data.Scan0, px, 0, px.Length);
                Func<int, int, bool> dark = (x, y) => x >= 0 && y >= 0 && x < c.Width && y < c.Height && px[y * data.Stride + x * 3 + 1] < 128;
                var clear = new List<int>();
                for (int y = 0; y < c.Height; y++)
                    for (int x = 0; x < c.Width; x++)
                    {
                        if (!dark(x, y)) continue;
                        int n = 0;
                        for (int dy = -1; dy <= 1; dy++) for (int dx = -1; dx <= 1; dx++) if ((dx != 0 || dy != 0) && dark(x + dx, y + dy)) n++;
                        if (n <= k) clear.Add(y * data.Stride + x * 3);
                    }
                foreach (int i in clear) px[i] = px[i + 1] = px[i + 2] = 255;
                System.Runtime.InteropServices.Marshal.Copy(px, 0, data.Scan0, px.Length);
                c.UnlockBits(data);
                E.SetAttributeValue("img", Doc.D.AddBlob(Xdw.Png(c), ".png"));
                E.SetAttributeValue("cmp", "png");
            }
        }

        public XDW_FOUND_RECT[][] FindText(string aText) { return FindText(aText, "0", "0", "0", "0"); }

        /// <summary>Finds the text in the page's text; each hit gives the boxes of its characters.</summary>
        public XDW_FOUND_RECT[][] FindText(string aText, string aIgnoreCase, string aIgnoreWidth, string aIgnoreHiraKata, string aPadding)
        {
            if (string.IsNullOrEmpty(aText)) throw Err.Make("XDW_E_INVALIDARG", "検索文字列が指定されていません。");
            Func<string, string> fold = s => new string(s.Select(ch =>
            {
                if (aIgnoreWidth == "1") { var f = ch.ToString().Normalize(NormalizationForm.FormKC); if (f.Length == 1) ch = f[0]; }
                if (aIgnoreHiraKata == "1" && ch >= '\u30A1' && ch <= '\u30F6') ch = (char)(ch - 0x60);
                return aIgnoreCase == "1" ? char.ToLowerInvariant(ch) : ch;
            }).ToArray());
            string text = fold(Text), find = fold(aText);
            int pad = (int)Math.Round(decimal.Parse(string.IsNullOrEmpty(aPadding) ? "0" : aPadding, CultureInfo.InvariantCulture) * 100);
            var boxes = ((string)E.Element("text")?.Attribute("boxes") ?? "").Split('|');
            var hits = new List<XDW_FOUND_RECT[]>();
            for (int i = text.IndexOf(find, StringComparison.Ordinal); i >= 0; i = text.IndexOf(find, i + 1, StringComparison.Ordinal))
                hits.Add(Enumerable.Range(i, find.Length).Where(j => j < boxes.Length && boxes[j].Length > 0).Select(j =>
                {
                    var v = boxes[j].Split(',').Select(int.Parse).ToArray();
                    return new XDW_FOUND_RECT(v[0] - pad, v[1] - pad, v[2] + 2 * pad, v[3] + 2 * pad);
                }).ToArray());
            return hits.ToArray();
        }

        /// <summary>One rectangle per hit: the union of its boxes.</summary>
        public XDW_FOUND_RECT[] MergeFindTextResults(XDW_FOUND_RECT[][] aResults)
        {
            return aResults.Select(h => h.Length == 0 ? new XDW_FOUND_RECT(0, 0, 0, 0) : new XDW_FOUND_RECT(h.Min(r => r.Left.Value), h.Min(r => r.Top.Value),
                h.Max(r => r.Left.Value + r.Width.Value) - h.Min(r => r.Left.Value), h.Max(r => r.Top.Value + r.Height.Value) - h.Min(r => r.Top.Value))).ToArray();
        }
    }

    /// <summary>The page's user attributes (text values by name).</summary>
    public class PageUserAttributes
    {
        readonly DocuWorksDocumentAttribute mStore;
        internal PageUserAttributes(DocuWorksDocument aDoc, XElement aPage) { mStore = new DocuWorksDocumentAttribute(aDoc, aPage, "uattr"); }
        public string this[string aName] { get { return mStore[aName].Value; } set { mStore[aName] = new DocuWorksDocumentAttribute.Element(value); } }
        public bool ContainsKey(string aName) { return mStore.ContainsKey(aName); }
        public void Remove(string aName) { mStore.Remove(aName); }
    }

    /// <summary>A signature on a page (never present in documents written here).</summary>
    public class DocuWorksSignature
    {
        DocuWorksSignature() { }
        public Details Info { get; private set; }
        public Details StampInfo { get; private set; }
        public Details PkiInfo { get; private set; }
        public void Update() { throw Err.Make("XDW_E_SIGNATURE_MODULE", "署名を検証できません。"); }

        public class Details
        {
            public DwProperty<XDW_SIGNATURE> SignatureType { get; internal set; }
            public DwProperty<int> Page { get; internal set; }
            public DwProperty<int> HorPos { get; internal set; }
            public DwProperty<int> VerPos { get; internal set; }
            public DwProperty<int> Width { get; internal set; }
            public DwProperty<int> Height { get; internal set; }
            public DwProperty<string> SignedTime { get; internal set; }
            public DwProperty<string> StampName { get; internal set; }
            public DwProperty<string> OwnerName { get; internal set; }
            public DwProperty<string> ValidDate { get; internal set; }
            public DwProperty<string> Remarks { get; internal set; }
            public DwProperty<string> DocVerificationStatus { get; internal set; }
            public string DocVerificationStatusMessage { get; internal set; }
            public DwProperty<string> StampVerificationStatus { get; internal set; }
            public string StampVerificationStatusMessage { get; internal set; }
            public DwProperty<string> Module { get; internal set; }
            public DwProperty<string> SubjectDN { get; internal set; }
            public DwProperty<string> Subject { get; internal set; }
            public DwProperty<string> IssuerDN { get; internal set; }
            public DwProperty<string> Issuer { get; internal set; }
            public DwProperty<string> NotBefore { get; internal set; }
            public DwProperty<string> NotAfter { get; internal set; }
            public DwProperty<string> Serial { get; internal set; }
            public byte[] SignerCert { get; internal set; }
            public DwProperty<string> SigningTime { get; internal set; }
            public DwProperty<string> CertVerificationType { get; internal set; }
            public string CertVerificationTypeMessage { get; internal set; }
            public DwProperty<string> CertVerificationStatus { get; internal set; }
            public string CertVerificationStatusMessage { get; internal set; }
        }
    }

    /// <summary>Image file writers (multi-page TIFF, image PDF, JPEG quality).</summary>
    static class ImageFiles
    {
        internal static ImageFormat FormatOf(string aFileName)
        {
            switch (Path.GetExtension(aFileName).ToLowerInvariant())
            {
                case ".jpg": case ".jpeg": return ImageFormat.Jpeg;
                case ".bmp": return ImageFormat.Bmp;
                case ".tif": case ".tiff": return ImageFormat.Tiff;
                case ".gif": return ImageFormat.Gif;
                default: return ImageFormat.Png;
            }
        }

        internal static ImageCodecInfo Codec(ImageFormat f) { return ImageCodecInfo.GetImageEncoders().First(c => c.FormatID == f.Guid); }

        internal static void SaveJpeg(Bitmap aBitmap, string aFileName, long aQuality)
        {
            var p = new EncoderParameters(1);
            p.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, aQuality);
            Save(aBitmap, aFileName, ImageFormat.Jpeg, p);
        }

        /// <summary>Saves the image through memory and writes its resolution into the file, which libgdiplus leaves out (it
        /// writes 96 dpi into a BMP): BMP pixels per metre, PNG pHYs chunk, JPEG JFIF density.</summary>
        internal static void Save(Image aImage, string aFileName, ImageFormat aFormat, EncoderParameters aParams)
        {
            var ms = new MemoryStream();
            aImage.Save(ms, Codec(aFormat), aParams);
            byte[] b = ms.ToArray(), x = BitConverter.GetBytes((int)Math.Round(aImage.HorizontalResolution / 0.0254)), y = BitConverter.GetBytes((int)Math.Round(aImage.VerticalResolution / 0.0254));
            int dx = (int)Math.Round(aImage.HorizontalResolution), dy = (int)Math.Round(aImage.VerticalResolution);
            if (aFormat.Equals(ImageFormat.Bmp)) { x.CopyTo(b, 38); y.CopyTo(b, 42); }
            else if (aFormat.Equals(ImageFormat.Jpeg) && Encoding.ASCII.GetString(b, 6, 4) == "JFIF") { b[13] = 1; b[14] = (byte)(dx >> 8); b[15] = (byte)dx; b[16] = (byte)(dy >> 8); b[17] = (byte)dy; }
            else if (aFormat.Equals(ImageFormat.Png))
            {
                var chunk = new byte[] { 0, 0, 0, 9, (byte)'p', (byte)'H', (byte)'Y', (byte)'s' }.Concat(x.Reverse()).Concat(y.Reverse()).Concat(new byte[] { 1 }).ToArray();
                uint crc = 0xFFFFFFFF;
                foreach (byte c in chunk.Skip(4)) { crc ^= c; for (int k = 0; k < 8; k++) crc = (crc & 1) != 0 ? (crc >> 1) ^ 0xEDB88320 : crc >> 1; }
                b = b.Take(33).Concat(chunk).Concat(BitConverter.GetBytes(~crc).Reverse()).Concat(b.Skip(33)).ToArray();
            }
            File.WriteAllBytes(aFileName, b);
        }

        /// <summary>A multi-page TIFF (baseline, uncompressed RGB: libgdiplus cannot add pages or choose compression).</summary>
        internal static void SaveTiff(List<Bitmap> aPages, string aFileName)
        {
            using (var w = new BinaryWriter(new FileStream(aFileName, FileMode.Create)))
            {
                w.Write(new byte[] { 0x49, 0x49, 42, 0 });
                long next = w.BaseStream.Position; w.Write(0);
                foreach (var b in aPages)
                {
                    var data = b.LockBits(new Rectangle(0, 0, b.Width, b.Height), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb);
                    var row = new byte[data.Stride];
                    long strip = w.BaseStream.Position;
                    for (int y = 0; y < b.Height; y++)
                    {
                        System.Runtime.InteropServices.Marshal.Copy(data.Scan0 + y * data.Stride, row, 0, data.Stride);
                        for (int x = 0; x < b.Width; x++) { w.Write(row[x * 3 + 2]); w.Write(row[x * 3 + 1]); w.Write(row[x * 3]); }
                    }
                    b.UnlockBits(data);
                    long extra = w.BaseStream.Position;
                    w.Write((short)8); w.Write((short)8); w.Write((short)8); w.Write((int)b.HorizontalResolution); w.Write(1); w.Write((int)b.VerticalResolution); w.Write(1);
                    long ifd = w.BaseStream.Position;
                    w.BaseStream.Position = next; w.Write((int)ifd); w.BaseStream.Position = ifd;
                    var tags = new[] { new[] { 256, 4, 1, b.Width }, new[] { 257, 4, 1, b.Height }, new[] { 258, 3, 3, (int)extra }, new[] { 259, 3, 1, 1 }, new[] { 262, 3, 1, 2 },
                        new[] { 273, 4, 1, (int)strip }, new[] { 277, 3, 1, 3 }, new[] { 278, 4, 1, b.Height }, new[] { 279, 4, 1, b.Width * b.Height * 3 },
                        new[] { 282, 5, 1, (int)extra + 6 }, new[] { 283, 5, 1, (int)extra + 14 }, new[] { 296, 3, 1, 2 } };
                    w.Write((short)tags.Length);
                    foreach (var t in tags) { w.Write((short)t[0]); w.Write((short)t[1]); w.Write(t[2]); w.Write(t[3]); }
                    next = w.BaseStream.Position; w.Write(0);
                }
            }
        }

        /// <summary>An image-only PDF: one JPEG per page, page size from the image's resolution.</summary>
        internal static void SavePdf(List<Bitmap> aPages, string aFileName, long aQuality)
        {
            using (var f = new FileStream(aFileName, FileMode.Create))
            {
                var offsets = new List<long>();
                Action<string> w = s => { var b = Encoding.ASCII.GetBytes(s); f.Write(b, 0, b.Length); };
                Action<int, string> obj = (n, s) => { while (offsets.Count < n) offsets.Add(0); offsets[n - 1] = f.Position; w(n + " 0 obj\n" + s); };
                w("%PDF-1.4\n");
                int count = aPages.Count;
                obj(1, "<< /Type /Catalog /Pages 2 0 R >>\nendobj\n");
                obj(2, "<< /Type /Pages /Count " + count + " /Kids [" + string.Join(" ", Enumerable.Range(0, count).Select(i => (3 + i * 3) + " 0 R")) + "] >>\nendobj\n");
                for (int i = 0; i < count; i++)
                {
                    var b = aPages[i];
                    string pw = (b.Width * 72.0 / b.HorizontalResolution).ToString("0.##", CultureInfo.InvariantCulture);
                    string ph = (b.Height * 72.0 / b.VerticalResolution).ToString("0.##", CultureInfo.InvariantCulture);
                    int n = 3 + i * 3;
                    obj(n, "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " + pw + " " + ph + "] /Resources << /XObject << /Im0 " + (n + 2) + " 0 R >> >> /Contents " + (n + 1) + " 0 R >>\nendobj\n");
                    string content = "q " + pw + " 0 0 " + ph + " 0 0 cm /Im0 Do Q";
                    obj(n + 1, "<< /Length " + content.Length + " >>\nstream\n" + content + "\nendstream\nendobj\n");
                    var ms = new MemoryStream();
                    var p = new EncoderParameters(1);
                    p.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, aQuality);
                    b.Save(ms, Codec(ImageFormat.Jpeg), p);
                    obj(n + 2, "<< /Type /XObject /Subtype /Image /Width " + b.Width + " /Height " + b.Height + " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length " + ms.Length + " >>\nstream\n");
                    ms.Position = 0; ms.CopyTo(f);
                    w("\nendstream\nendobj\n");
                }
                long xref = f.Position;
                w("xref\n0 " + (offsets.Count + 1) + "\n0000000000 65535 f \n" + string.Concat(offsets.Select(o => o.ToString("0000000000") + " 00000 n \n")));
                w("trailer\n<< /Size " + (offsets.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
            }
        }
    }
}
