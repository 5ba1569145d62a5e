// Stand-in for the DocuWorks host (its API DLL and the maker's .NET wrapper): the application object,
// its shared file operations, and the work-folder helper. Conversions work on image files and on
// documents this stand-in wrote; what only the real engine can do is refused with DocuWorksException.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using BelvoRo.DocuWorksAPI;

namespace BelvoRo
{
    public class DocuWorks
    {
        /// <summary>Documents opened with a process name.</summary>
        public Dictionary<string, DocuWorksDocument> Documents { get; } = new Dictionary<string, DocuWorksDocument>();

        public DocuWorksDocument OpenDocument(string aFileName) { return new DocuWorksDocument(aFileName); }

        public DocuWorksDocument OpenDocument(string aFileName, XDW_OPEN_MODE_EX aMode, XDW_BINDER_INITIAL_DATA_V10 aInitial, string aName)
        {
            var doc = new DocuWorksDocument(aFileName, aMode, aInitial);
            if (aName != null) Documents[aName] = doc;
            return doc;
        }

        public void CloseAllDocuments()
        {
            foreach (var d in Documents.Values) d.Close();
            Documents.Clear();
        }

        public static string WorkFolder { get; set; } = Path.GetTempPath();
        public static string Version { get { return "9.1.0"; } }
        public static bool IsInstalled { get { return true; } }

        public static bool CheckVersion(int aMajor, int aMinor, int aBuild)
        {
            return new Version(Version) >= new Version(aMajor, aMinor, aBuild);
        }

        /// <summary>The stand-in's install folder: "DocuWorks" beside the application.</summary>
        public static string Information(XDW_GI aItem) { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DocuWorks"); }

        public static void CheckVersionExceptionOnlyUnexpectedErrors() { }
        public static void InitializeResidentStaThread() { }
        public static void FinalizeResidentStaThread() { }
        public static void CountermeasuresForAnnotationDeletionError() { }

        public class ImageInfo
        {
            readonly int mPixelWidth, mPixelHeight;
            internal ImageInfo(int aWidth, int aHeight, float aHorRes, float aVerRes) { mPixelWidth = aWidth; mPixelHeight = aHeight; HorizontalResolution = aHorRes; VerticalResolution = aVerRes; }
            public float HorizontalResolution { get; set; }
            public float VerticalResolution { get; set; }
            /// <summary>Physical size in 0.01 mm at the current resolution.</summary>
            public DwProperty<int> Width { get { return new DwProperty<int>(() => Xdw.ToUnit(mPixelWidth, HorizontalResolution), null, 100); } }
            public DwProperty<int> Height { get { return new DwProperty<int>(() => Xdw.ToUnit(mPixelHeight, VerticalResolution), null, 100); } }
        }

        public static ImageInfo ImageInformation(string aFileName)
        {
            using (var img = Xdw.LoadImage(aFileName))
            {
                float hr = img.HorizontalResolution > 1 ? img.HorizontalResolution : 200, vr = img.VerticalResolution > 1 ? img.VerticalResolution : 200;
                return new ImageInfo(img.Width, img.Height, hr, vr);
            }
        }

        /// <summary>Splits a multi-page TIFF into one file per page in aFolder (other images are copied).</summary>
        public static string[] SplitImage(string aFileName, string aFolder)
        {
            var result = new List<string>();
            string name = Path.GetFileNameWithoutExtension(aFileName);
            using (var img = Xdw.LoadImage(aFileName))
            {
                int n = img.GetFrameCount(FrameDimension.Page);
                if (n <= 1)
                {
                    string dst = Path.Combine(aFolder, Path.GetFileName(aFileName));
                    if (Path.GetFullPath(dst) != Path.GetFullPath(aFileName)) File.Copy(aFileName, dst, true);
                    return new[] { dst };
                }
                for (int i = 0; i < n; i++)
                {
                    img.SelectActiveFrame(FrameDimension.Page, i);
                    string dst = Path.Combine(aFolder, string.Format("{0}_{1:0000}.tif", name, i + 1));
                    using (var frame = new Bitmap(img)) { frame.SetResolution(img.HorizontalResolution, img.VerticalResolution); ImageFiles.SaveTiff(new List<Bitmap> { frame }, dst); }
                    result.Add(dst);
                }
            }
            return result.ToArray();
        }

        /// <summary>Makes a document of the image file's pages (every TIFF page), sized by the option; an image PDF's pages
        /// come in as CreateDocumentFromAppFileAsync takes them.</summary>
        public static void CreateDocumentFromImageFile(string aImageFile, string aDocumentFile, XDW_CREATE_OPTION_EX2 aOption)
        {
            Xdw.Require(aImageFile);
            if (File.Exists(aDocumentFile)) throw Err.Make("XDW_E_FILE_EXISTS", string.Format("文書ファイルを作成できません。 '{0}'", aDocumentFile));
            var data = Xdw.NewDocument();
            if (Path.GetExtension(aImageFile).ToLowerInvariant() == ".pdf") Xdw.AddPdfPages(data, aImageFile, (aOption ?? new XDW_CREATE_OPTION_EX2()).Compress.Value);
            else Xdw.AddImagePages(data, aImageFile, aOption ?? new XDW_CREATE_OPTION_EX2 { });
            data.Save(aDocumentFile);
        }

        public static void MergeDocumentFiles(string[] aFiles, string aDocumentFile)
        {
            var data = Xdw.NewDocument();
            for (int i = 0; i < aFiles.Length; i++)
            {
                var from = Xdw.Load(aFiles[i]);
                if (i == 0) foreach (var a in from.Root.Elements("attr")) data.Root.Add(new System.Xml.Linq.XElement(a));
                foreach (var p in from.Root.Descendants("page")) data.AddCopy(from, p, data.Root);
            }
            data.Save(aDocumentFile);
        }

        /// <summary>Splits a document at the given first pages; the files live until the result is disposed.</summary>
        public static IDisposable Pagination(string aFileName, int[] aStartPages, ref string[] aResultFiles)
        {
            var from = Xdw.Load(aFileName);
            var pages = from.Root.Descendants("page").ToList();
            var folder = new DocuWorksIO.SafeWorkFolder(WorkFolder, "pagination");
            var files = new List<string>();
            var starts = aStartPages.OrderBy(x => x).ToList();
            for (int i = 0; i < starts.Count; i++)
            {
                int end = i + 1 < starts.Count ? starts[i + 1] - 1 : pages.Count;
                if (starts[i] < 1 || starts[i] > pages.Count) throw Err.Make("XDW_E_INVALIDARG", string.Format("分割ページが正しくありません。 {0}", starts[i]));
                var data = Xdw.NewDocument();
                foreach (var a in from.Root.Elements("attr")) data.Root.Add(new System.Xml.Linq.XElement(a));
                for (int p = starts[i]; p <= end; p++) data.AddCopy(from, pages[p - 1], data.Root);
                string f = Path.Combine(folder.Path, starts[i] + ".xdw");
                data.Save(f);
                files.Add(f);
            }
            aResultFiles = files.ToArray();
            return folder;
        }

        public static void SetBinderInfo(string aFileName, string aColor, string aSize, object aReserved) { SetBinderInfo(aFileName, aFileName, aColor, aSize, aReserved); }

        public static void SetBinderInfo(string aFileName, string aSaveFileName, string aColor, string aSize, object aReserved)
        {
            var data = Xdw.Load(aFileName);
            if ((string)data.Root.Attribute("type") != "Binder") throw Err.Make("XDW_E_INVALID_OPERATION", string.Format("バインダーではありません。 '{0}'", aFileName));
            var init = new XDW_BINDER_INITIAL_DATA_V10(XDW_BINDER_COLOR.Blue, XDW_SIZE.Page_Maximum, 0);
            init.BinderColor.Any = aColor;
            init.BinderSize.Any = aSize;
            data.Root.SetAttributeValue("color", (int)init.BinderColor.Value);
            data.Root.SetAttributeValue("size", (int)init.BinderSize.Value);
            data.Save(aSaveFileName);
        }

        /// <summary>Embeds each page's annotations into its image ("re-DocuWorks").</summary>
        public static void ReDocumentUsingMerge(string aFileName) { Xdw.Imaging(aFileName, null, XDW_IMAGE_COLOR.Color); }

        /// <summary>Turns every page into an image page at the chosen dpi ("指定する") and colour ("1" colour, "0" mono, "2" mono high quality).</summary>
        public static void ImagedDocument(string aFileName, string aDpiTypeForAppXdw, string aDpiTypeForImageXdw, string aDpiForAppXdw, string aDpiForImageXdw,
            string aColorForAppXdw, string aColorForImageXdw, object aReserved1, object aReserved2, object aReserved3, object aReserved4)
        {
            // Image pages take the ForImageXdw values, application pages the ForAppXdw values.
            Func<string, string, int?> dpiOf = (aDpiType, aDpi) =>
            {
                int d;
                if (aDpiType != "指定する") return null;
                if (!int.TryParse(aDpi, out d) || d < 10 || d > 600) throw Err.Make("XDW_E_INVALIDARG", string.Format("解像度が正しくありません。 {0}", aDpi));
                return d;
            };
            Func<string, XDW_IMAGE_COLOR> colorOf = c => c == "0" ? XDW_IMAGE_COLOR.Mono : c == "2" ? XDW_IMAGE_COLOR.MonoHighQuality : XDW_IMAGE_COLOR.Color;
            Xdw.Imaging(aFileName, dpiOf(aDpiTypeForImageXdw, aDpiForImageXdw), colorOf(aColorForImageXdw), dpiOf(aDpiTypeForAppXdw, aDpiForAppXdw), colorOf(aColorForAppXdw));
        }

        /// <summary>
        /// ProtectDocument always throws XDW_E_PROTECT_MODULE in this stub, without opening the
        /// file or reading aType and aOption, whereas DocuWorks itself applies the chosen
        /// protection to the document.
        /// </summary>
        public static void ProtectDocument(string aFileName, XDW_PROTECT aType, XDW_SECURITY_OPTION_PSWD aOption)
        {
            throw Err.Make("XDW_E_PROTECT_MODULE", string.Format("文書にセキュリティを設定できません。 '{0}'", aFileName));
        }

        /// <summary>
        /// SignDocument always throws XDW_E_SIGNATURE_MODULE in this stub and never returns a
        /// value, whereas DocuWorks signs the document.
        /// </summary>
        public static int SignDocument(string aFileName, XDW_SIGNATURE_OPTION_V5 aOption, object aReserved)
        {
            throw Err.Make("XDW_E_SIGNATURE_MODULE", string.Format("文書に署名できません。 '{0}'", aFileName));
        }

        /// <summary>Converts an application file: image files and PDFs (pages rendered through the PDF core) become
        /// documents; other files need the application and the DocuWorks printer, which this host does not have.</summary>
        public static AppFileCreation CreateDocumentFromAppFileAsync(string aAppFile, string aDocumentFile, bool aWithOriginal, XDW_BEGIN_CREATE_OPTION aOption)
        {
            // In this stub the whole conversion finishes inside this call and aOption is never
            // read, whereas DocuWorks starts the conversion and the caller polls the creation
            // status until it reaches the finished phase.
            Xdw.Require(aAppFile);
            bool pdf = Path.GetExtension(aAppFile).ToLowerInvariant() == ".pdf";
            if (!pdf && !Xdw.IsImageFile(aAppFile))
                throw Err.Make("XDW_E_APPLICATION_FAILED", string.Format("アプリケーションファイルを文書に変換できません。 '{0}'", aAppFile));
            var data = Xdw.NewDocument();
            if (pdf) Xdw.AddPdfPages(data, aAppFile);
            else { var o = new XDW_CREATE_OPTION_EX2(); o.Compress.Value = XDW_COMPRESS.LOSSLESS; Xdw.AddImagePages(data, aAppFile, o); }
            // Pages made from an application file are application pages.
            foreach (var p in data.Root.Elements("page")) p.SetAttributeValue("app", 1);
            if (aWithOriginal)
                data.Root.Add(new System.Xml.Linq.XElement("orig", new System.Xml.Linq.XAttribute("name", Path.GetFileName(aAppFile)),
                    new System.Xml.Linq.XAttribute("img", data.AddBlob(File.ReadAllBytes(aAppFile), Path.GetExtension(aAppFile)))));
            data.Save(aDocumentFile);
            int n = data.Root.Elements("page").Count();
            // The status is built once, already at the finished phase with Page equal to
            // TotalPage, so a caller polling it never sees an earlier phase as it can in
            // DocuWorks.
            return new AppFileCreation(new XDW_CREATE_STATUS { Phase = P.Get(XDW_CRTP.XDW_CRTP_FINISHED), Page = P.Get(n), TotalPage = P.Get(n) });
        }

        public class AppFileCreation : IDisposable
        {
            internal AppFileCreation(XDW_CREATE_STATUS aStatus) { Status = aStatus; }
            public XDW_CREATE_STATUS Status { get; private set; }
            public void Dispose() { }
        }

        public class PaperSize
        {
            public PaperSize(string aWidth, string aHeight)
            {
                Width = decimal.Parse(aWidth, CultureInfo.InvariantCulture);
                Height = decimal.Parse(aHeight, CultureInfo.InvariantCulture);
            }
            internal readonly decimal Width, Height;
        }

        public class PaperInfo
        {
            public DwProperty<string> PaperSizeName { get; internal set; }
            public DwProperty<XDW_PAPER_ORIENTATION> PaperOrientation { get; internal set; }
        }

        static readonly Dictionary<string, PaperSize> sStandardSizes = new Dictionary<string, PaperSize>
        {
            { "A3", new PaperSize("297", "420") }, { "A4", new PaperSize("210", "297") }, { "A5", new PaperSize("148", "210") }, { "A6", new PaperSize("105", "148") },
            { "B4", new PaperSize("257", "364") }, { "B5", new PaperSize("182", "257") }, { "B6", new PaperSize("128", "182") },
            { "Letter", new PaperSize("215.9", "279.4") }, { "Legal", new PaperSize("215.9", "355.6") }, { "はがき", new PaperSize("100", "148") },
        };

        /// <summary>The paper (mm) nearest to width x height within the tolerance, or an empty name.</summary>
        public static PaperInfo ClosestPaperSize(string aWidth, string aHeight, string aTolerance, Dictionary<string, PaperSize> aUserSizes)
        {
            decimal w = decimal.Parse(aWidth, CultureInfo.InvariantCulture), h = decimal.Parse(aHeight, CultureInfo.InvariantCulture);
            decimal tol = decimal.Parse(aTolerance, CultureInfo.InvariantCulture);
            decimal lo = Math.Min(w, h), hi = Math.Max(w, h);
            var best = (aUserSizes ?? sStandardSizes).Select(kv => new { kv.Key, D = Math.Max(Math.Abs(Math.Min(kv.Value.Width, kv.Value.Height) - lo), Math.Abs(Math.Max(kv.Value.Width, kv.Value.Height) - hi)) })
                .Where(x => x.D <= tol).OrderBy(x => x.D).FirstOrDefault();
            return new PaperInfo
            {
                PaperSizeName = P.Get(best == null ? "" : best.Key),
                PaperOrientation = P.Get(w <= h ? XDW_PAPER_ORIENTATION.XDW_PO_VERTICAL : XDW_PAPER_ORIENTATION.XDW_PO_HORIZONTAL)
            };
        }
    }
}

namespace BelvoRo.DocuWorksIO
{
    /// <summary>The work folder of Library.IO (one copy), under the name DocuWorks callers use.</summary>
    public class SafeWorkFolder : Library.IO.SafeWorkFolder
    {
        public SafeWorkFolder(string aFolder, string aName) : base(aFolder, aName) { }
    }
}
