// Stand-in for the PDF core (BelvoRo.Pdf2.Module.exe): the commands and the open documents. Geometry crosses the
// wire in millimetres with the origin at the top left of the page as shown.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;

namespace BelvoRo.Pdf2.Module
{
    /// <summary>開いている文書 1 件（PDFium の文書と、ページの番号と、属性）。</summary>
    internal sealed class Doc
    {
        public long Id;
        public IntPtr Handle;
        public IntPtr Buffer;
        public string Path;
        public bool ReadWrite = true;
        public string Password;
        public string OpenedWith = "none";
        public long FileSize;
        public List<long> PageIds = new List<long>();
        public List<Attr> Attrs = new List<Attr>();
        /// <summary>属性を変えた（PDFium の文書の Info 辞書とは違うので、保存は qpdf を通す）。</summary>
        public bool InfoTouched;
        public bool Modified;

        public void Close()
        {
            if (Handle != IntPtr.Zero) Pdfium.FPDF_CloseDocument(Handle);
            if (Buffer != IntPtr.Zero) Marshal.FreeHGlobal(Buffer);
            Handle = Buffer = IntPtr.Zero;
        }
    }

    internal sealed partial class Core : IDisposable
    {
        public const double MmPerPoint = 25.4 / 72.0;
        private const uint PermissionModify = 1 << 3;
        private const uint PermissionAssemble = 1 << 10;
        private static readonly string[] PermissionNames = { "print", "modify", "copy", "annotate", "fill_forms", "accessibility", "assemble", "print_high" };
        private static readonly int[] PermissionBits = { 2, 3, 4, 5, 8, 9, 10, 11 };

        private readonly Dictionary<long, Doc> mDocs = new Dictionary<long, Doc>();
        private long mNextDoc;
        private long mNextPage;

        public Core()
        {
            Pdfium.FPDF_InitLibrary();
        }

        public void Dispose()
        {
            foreach (Doc doc in mDocs.Values) doc.Close();
            mDocs.Clear();
        }

        public object Call(string cmd, Dictionary<string, object> a)
        {
            switch (cmd)
            {
                case "version": return new Dictionary<string, object> { { "version", Program.Version } };
                case "open": return Open(a);
                case "create": return Create(a);
                case "create_from_images": return CreateFromImages(a);
                case "close": return Close(a);
                case "save": return SaveDoc(GetDoc(a), a);
                case "page_render": return Render(GetDoc(a), a);
                case "text_extract": return ExtractText(GetDoc(a), a);
                case "text_build": return BuildText(a);
                case "pages_extract": return ExtractPages(GetDoc(a), a);
                case "pages_import": return ImportPages(GetDoc(a), a);
                case "pages_remove": return RemovePages(GetDoc(a), a);
                case "attr_set": return SetAttr(GetDoc(a), a);
                case "attr_remove": return RemoveAttr(GetDoc(a), a);
                default: throw new CoreException(PdfErrorCode.InvalidArgument, "このコアにない命令です。指定された値 [" + cmd + "]");
            }
        }

        private Doc GetDoc(Dictionary<string, object> a)
        {
            Doc doc;
            if (!mDocs.TryGetValue(Args.Long(a, "doc", -1), out doc))
            {
                throw new CoreException(PdfErrorCode.DocumentClosed, "文書は閉じています。");
            }
            return doc;
        }

        private object Open(Dictionary<string, object> a)
        {
            string path = Args.Required(a, "path");
            var doc = new Doc { Path = path, ReadWrite = Args.String(a, "mode") == "readwrite", Password = Args.String(a, "password") };
            byte[] bytes = ReadFile(path, (int)Args.Long(a, "wait_ms", 0));
            doc.FileSize = bytes.Length;
            doc.Buffer = Marshal.AllocHGlobal(bytes.Length);
            Marshal.Copy(bytes, 0, doc.Buffer, bytes.Length);
            doc.Handle = Pdfium.FPDF_LoadMemDocument64(doc.Buffer, (UIntPtr)(ulong)bytes.Length, doc.Password);
            if (doc.Handle == IntPtr.Zero)
            {
                uint error = Pdfium.FPDF_GetLastError();
                doc.Close();
                if (error == Pdfium.ErrorPassword)
                {
                    throw new CoreException(doc.Password == null ? PdfErrorCode.PasswordRequired : PdfErrorCode.PdfiumPasswordError, "パスワードが違います。", path);
                }
                throw new CoreException(error == Pdfium.ErrorFormat ? PdfErrorCode.PdfiumFormatError : PdfErrorCode.PdfiumLoadFailed,
                    "PDF として読めません（PDFium のエラー " + error + "）。", path);
            }
            if (Pdfium.FPDF_GetSecurityHandlerRevision(doc.Handle) >= 0)
            {
                doc.OpenedWith = Pdfium.FPDF_GetDocPermissions(doc.Handle) == 0xFFFFFFFF ? "owner" : "user";
            }
            try
            {
                doc.Attrs = Qpdf.ReadInfo(bytes, doc.Password);
            }
            catch (CoreException)
            {
                // PDFium can repair files qpdf refuses; such a file just shows no attributes.
            }
            return Register(doc);
        }

        private object Create(Dictionary<string, object> a)
        {
            var doc = new Doc { Path = Args.Required(a, "path"), Handle = Pdfium.FPDF_CreateNewDocument(), Modified = true };
            return Register(doc);
        }

        private Dictionary<string, object> Register(Doc doc)
        {
            doc.Id = ++mNextDoc;
            int count = Pdfium.FPDF_GetPageCount(doc.Handle);
            for (int i = 0; i < count; i++) doc.PageIds.Add(++mNextPage);
            mDocs[doc.Id] = doc;
            var result = PageReply(doc);
            int version;
            result["doc"] = doc.Id;
            result["info"] = new Dictionary<string, object>
            {
                { "version", Pdfium.FPDF_GetFileVersion(doc.Handle, out version) != 0 ? (version / 10) + "." + (version % 10) : "" },
                { "file_size", doc.FileSize },
                { "encrypted", doc.OpenedWith != "none" },
                { "signed", Pdfium.FPDF_GetSignatureCount(doc.Handle) > 0 },
                { "form", Pdfium.FPDF_GetFormType(doc.Handle) != 0 },
                { "page_count", count },
            };
            result["attributes"] = AttrsReply(doc);
            result["security"] = Security(doc);
            return result;
        }

        private static Dictionary<string, object> Security(Doc doc)
        {
            int revision = Pdfium.FPDF_GetSecurityHandlerRevision(doc.Handle);
            var result = new Dictionary<string, object>
            {
                { "encrypted", revision >= 0 },
                { "opened_with", doc.OpenedWith },
                { "allowed", Permissions(revision >= 0 ? Pdfium.FPDF_GetDocPermissions(doc.Handle) : 0xFFFFFFFF) },
                { "permissions", Permissions(revision >= 0 ? Pdfium.FPDF_GetDocUserPermissions(doc.Handle) : 0xFFFFFFFF) },
            };
            if (revision >= 0)
            {
                result["revision"] = revision;
                result["method"] = revision >= 4 ? "aes" : "rc4";
                result["key_bits"] = revision == 2 ? 40 : revision >= 5 ? 256 : 128;
            }
            return result;
        }

        private static List<string> Permissions(uint bits)
        {
            var names = new List<string>();
            for (int i = 0; i < PermissionNames.Length; i++)
            {
                if ((bits & (1u << PermissionBits[i])) != 0) names.Add(PermissionNames[i]);
            }
            return names;
        }

        private static void Require(Doc doc, uint permission)
        {
            if (!doc.ReadWrite)
            {
                throw new CoreException(PdfErrorCode.InvalidOperation, "読み込みで開いた文書は変えられません。", doc.Path);
            }
            if (Pdfium.FPDF_GetSecurityHandlerRevision(doc.Handle) >= 0 && (Pdfium.FPDF_GetDocPermissions(doc.Handle) & permission) == 0)
            {
                throw new CoreException(PdfErrorCode.PermissionDenied, "文書の権限で許されていません。", doc.Path);
            }
        }

        private object Close(Dictionary<string, object> a)
        {
            Doc doc = GetDoc(a);
            try
            {
                return Args.Bool(a, "save") ? SaveDoc(doc, a) : new Dictionary<string, object>();
            }
            finally
            {
                mDocs.Remove(doc.Id);
                doc.Close();
            }
        }

        /// <summary>ページの並び（[幅 mm, 高さ mm, 回転, id]）と、変わったかどうか。</summary>
        private static Dictionary<string, object> PageReply(Doc doc)
        {
            var pages = new List<object>();
            for (int i = 0; i < doc.PageIds.Count; i++)
            {
                IntPtr page = Pdfium.FPDF_LoadPage(doc.Handle, i);
                try
                {
                    pages.Add(new object[]
                    {
                        Math.Round(Pdfium.FPDF_GetPageWidthF(page) * MmPerPoint, 3),
                        Math.Round(Pdfium.FPDF_GetPageHeightF(page) * MmPerPoint, 3),
                        Pdfium.FPDFPage_GetRotation(page) * 90,
                        doc.PageIds[i],
                    });
                }
                finally
                {
                    Pdfium.FPDF_ClosePage(page);
                }
            }
            return new Dictionary<string, object> { { "pages", pages }, { "modified", doc.Modified }, { "warnings", new object[0] } };
        }

        private static List<int> Indexes(Doc doc, Dictionary<string, object> a, string key)
        {
            var result = new List<int>();
            List<object> list = Args.List(a, key);
            if (list == null)
            {
                for (int i = 0; i < doc.PageIds.Count; i++) result.Add(i);
                return result;
            }
            foreach (object item in list)
            {
                int index = (int)Args.Double(item);
                if (index < 0 || index >= doc.PageIds.Count)
                {
                    throw new CoreException(PdfErrorCode.IndexOutOfRange,
                        string.Format("（ページは {0} 枚）指定された値 [{1}]", doc.PageIds.Count, index), doc.Path, index + 1);
                }
                result.Add(index);
            }
            return result;
        }

        private object ExtractPages(Doc doc, Dictionary<string, object> a)
        {
            List<int> indexes = Indexes(doc, a, "indexes");
            var part = new Doc { Path = Args.Required(a, "path"), Handle = Pdfium.FPDF_CreateNewDocument(), InfoTouched = true };
            try
            {
                // The new file keeps the document information of the one it is taken from.
                foreach (Attr attr in doc.Attrs) part.Attrs.Add(new Attr { Name = attr.Name, Value = attr.Value, IsName = attr.IsName });
                if (Pdfium.FPDF_ImportPagesByIndex(part.Handle, doc.Handle, indexes.ToArray(), (UIntPtr)(ulong)indexes.Count, 0) == 0)
                {
                    throw new CoreException(PdfErrorCode.Internal, "ページを写せませんでした。", doc.Path);
                }
                return SaveTo(part, part.Path, a, true);
            }
            finally
            {
                part.Close();
            }
        }

        private object ImportPages(Doc doc, Dictionary<string, object> a)
        {
            Doc source;
            if (!mDocs.TryGetValue(Args.Long(a, "source", -1), out source))
            {
                throw new CoreException(PdfErrorCode.DocumentClosed, "取り込み元の文書は閉じています。");
            }
            Require(doc, PermissionAssemble);
            List<int> indexes = Indexes(source, a, "indexes");
            int at = (int)Args.Long(a, "at", doc.PageIds.Count);
            if (at < 0 || at > doc.PageIds.Count)
            {
                throw new CoreException(PdfErrorCode.IndexOutOfRange, string.Format("（ページは {0} 枚）指定された値 [{1}]", doc.PageIds.Count, at), doc.Path);
            }
            if (Pdfium.FPDF_ImportPagesByIndex(doc.Handle, source.Handle, indexes.ToArray(), (UIntPtr)(ulong)indexes.Count, at) == 0)
            {
                throw new CoreException(PdfErrorCode.Internal, "ページを取り込めませんでした。", source.Path);
            }
            var ids = new List<object>();
            foreach (int unused in indexes)
            {
                long id = ++mNextPage;
                doc.PageIds.Insert(at + ids.Count, id);
                ids.Add(id);
            }
            doc.Modified = true;
            Dictionary<string, object> result = PageReply(doc);
            result["ids"] = ids;
            return result;
        }

        private object RemovePages(Doc doc, Dictionary<string, object> a)
        {
            Require(doc, PermissionAssemble);
            var remove = new SortedSet<int>();
            foreach (object item in Args.List(a, "ids") ?? new List<object>())
            {
                int index = doc.PageIds.IndexOf((long)Args.Double(item));
                if (index < 0) throw new CoreException(PdfErrorCode.Detached, "（消したページです）", doc.Path);
                remove.Add(index);
            }
            foreach (int index in remove.Reverse())
            {
                Pdfium.FPDFPage_Delete(doc.Handle, index);
                doc.PageIds.RemoveAt(index);
            }
            doc.Modified = true;
            return PageReply(doc);
        }

        private static byte[] ReadFile(string path, int waitMilliseconds)
        {
            DateTime until = DateTime.UtcNow.AddMilliseconds(waitMilliseconds);
            while (true)
            {
                try
                {
                    return File.ReadAllBytes(path);
                }
                catch (FileNotFoundException)
                {
                    throw new CoreException(PdfErrorCode.FileNotFound, "ファイルがありません。指定された値 [" + path + "]", path);
                }
                catch (DirectoryNotFoundException)
                {
                    throw new CoreException(PdfErrorCode.FileNotFound, "ファイルがありません。指定された値 [" + path + "]", path);
                }
                catch (UnauthorizedAccessException)
                {
                    throw new CoreException(PdfErrorCode.FileAccessDenied, "ファイルを読めません。指定された値 [" + path + "]", path);
                }
                catch (IOException)
                {
                    // Another process holds the file: wait for it as long as the caller allows.
                    if (DateTime.UtcNow >= until)
                    {
                        throw new CoreException(waitMilliseconds > 0 ? PdfErrorCode.FileOpenTimeout : PdfErrorCode.FileLocked,
                            "ファイルがほかで使われています。指定された値 [" + path + "]", path);
                    }
                    System.Threading.Thread.Sleep(100);
                }
            }
        }

        // ---- saving ----

        private object SaveDoc(Doc doc, Dictionary<string, object> a)
        {
            if (!doc.ReadWrite)
            {
                throw new CoreException(PdfErrorCode.InvalidOperation, "読み込みで開いた文書は保存できません。", doc.Path);
            }
            return SaveTo(doc, doc.Path, a, true);
        }

        /// <summary>
        /// PDFium で書き出し、属性を変えていれば qpdf で Info 辞書を入れ替える。
        /// 一時ファイルに書いてから置き換えるので、途中で止まっても元のファイルは残る。
        /// </summary>
        private Dictionary<string, object> SaveTo(Doc doc, string path, Dictionary<string, object> a, bool overwrite)
        {
            if (!Args.Bool(a, "overwrite", overwrite) && File.Exists(path))
            {
                throw new CoreException(PdfErrorCode.InvalidOperation, "書き出し先のファイルがあります。指定された値 [" + path + "]", path);
            }
            Dictionary<string, object> now = Args.Dict(a, "now");
            if (Args.Bool(a, "update_modified_date") && now != null)
            {
                string date = PdfDate(now);
                if (Find(doc, "CreationDate") == null && doc.FileSize == 0) Set(doc, "CreationDate", date);
                Set(doc, "ModDate", date);
            }
            bool incremental = Args.String(a, "save_mode") == "incremental" && !doc.InfoTouched && doc.FileSize > 0;
            var output = new MemoryStream();
            if (!Pdfium.Save(doc.Handle, output, incremental ? (uint)Pdfium.SaveIncremental : Pdfium.SaveNoIncremental))
            {
                throw new CoreException(PdfErrorCode.Internal, "PDFium で書き出せませんでした。", path);
            }
            string folder = Args.String(a, "temp_folder");
            if (string.IsNullOrEmpty(folder)) folder = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(path));
            string temp = System.IO.Path.Combine(folder, System.IO.Path.GetFileName(path) + "." + Guid.NewGuid().ToString("N") + ".tmp");
            Program.TempFile(temp);
            try
            {
                if (doc.InfoTouched) Qpdf.WriteWithInfo(output.ToArray(), doc.Password, doc.Attrs, temp);
                else File.WriteAllBytes(temp, output.ToArray());
                File.Copy(temp, path, true);
            }
            finally
            {
                File.Delete(temp);
            }
            doc.Modified = false;
            return new Dictionary<string, object>
            {
                { "written", true },
                { "save_mode", incremental ? "incremental" : "rewrite" },
                { "size", new FileInfo(path).Length },
                { "modified", false },
                { "warnings", new object[0] },
                { "attributes", AttrsReply(doc) },
            };
        }

        // ---- attributes ----

        private object SetAttr(Doc doc, Dictionary<string, object> a)
        {
            Require(doc, PermissionModify);
            string name = Args.Required(a, "name");
            Dictionary<string, object> date = Args.Dict(a, "date");
            string value = date != null ? PdfDate(date) : Args.String(a, "value");
            if (value == null) throw new CoreException(PdfErrorCode.InvalidArgument, "属性の値がありません。指定された値 [" + name + "]");
            Set(doc, name, value);
            return new Dictionary<string, object> { { "attributes", AttrsReply(doc) }, { "modified", doc.Modified } };
        }

        private object RemoveAttr(Doc doc, Dictionary<string, object> a)
        {
            Require(doc, PermissionModify);
            Attr attr = Find(doc, Args.Required(a, "name"));
            if (attr != null)
            {
                doc.Attrs.Remove(attr);
                doc.InfoTouched = doc.Modified = true;
            }
            return new Dictionary<string, object> { { "attributes", AttrsReply(doc) }, { "modified", doc.Modified }, { "removed", attr != null } };
        }

        private static Attr Find(Doc doc, string name)
        {
            return doc.Attrs.Find(x => x.Name == name);
        }

        private static void Set(Doc doc, string name, string value)
        {
            Attr attr = Find(doc, name);
            if (attr == null) doc.Attrs.Add(attr = new Attr { Name = name });
            attr.Value = value;
            attr.IsName = false;
            doc.InfoTouched = doc.Modified = true;
        }

        private static List<object> AttrsReply(Doc doc)
        {
            var list = new List<object>();
            foreach (Attr attr in doc.Attrs)
            {
                var row = new Dictionary<string, object> { { "name", attr.Name }, { "value", attr.Value } };
                Dictionary<string, object> date = attr.Name == "CreationDate" || attr.Name == "ModDate" ? ParseDate(attr.Value) : null;
                if (date != null) row["date"] = date;
                list.Add(row);
            }
            return list;
        }

        /// <summary>{y, mo, d, h, mi, s, off} を「D:20240305140709+09'00'」にする。</summary>
        private static string PdfDate(Dictionary<string, object> d)
        {
            string text = string.Format(CultureInfo.InvariantCulture, "D:{0:0000}{1:00}{2:00}{3:00}{4:00}{5:00}",
                Args.Long(d, "y", 0), Args.Long(d, "mo", 1), Args.Long(d, "d", 1), Args.Long(d, "h", 0), Args.Long(d, "mi", 0), Args.Long(d, "s", 0));
            if (!d.ContainsKey("off")) return text;
            long off = Args.Long(d, "off", 0);
            if (off == 0) return text + "Z";
            return text + string.Format(CultureInfo.InvariantCulture, "{0}{1:00}'{2:00}'", off < 0 ? "-" : "+", Math.Abs(off) / 60, Math.Abs(off) % 60);
        }

        /// <summary>PDF の日付の文字列を {y, mo, d, h, mi, s, off?} にする。読めなければ null。</summary>
        private static Dictionary<string, object> ParseDate(string text)
        {
            if (text == null) return null;
            string s = text.StartsWith("D:", StringComparison.Ordinal) ? text.Substring(2) : text;
            int[] parts = { 0, 1, 1, 0, 0, 0 };
            int[] widths = { 4, 2, 2, 2, 2, 2 };
            int at = 0;
            for (int i = 0; i < parts.Length && at + widths[i] <= s.Length && char.IsDigit(s[at]); i++)
            {
                if (!int.TryParse(s.Substring(at, widths[i]), NumberStyles.None, CultureInfo.InvariantCulture, out parts[i])) return null;
                at += widths[i];
            }
            if (at < 4) return null;
            var date = new Dictionary<string, object> { { "y", parts[0] }, { "mo", parts[1] }, { "d", parts[2] }, { "h", parts[3] }, { "mi", parts[4] }, { "s", parts[5] } };
            if (at < s.Length && s[at] == 'Z')
            {
                date["off"] = 0;
            }
            else if (at + 3 <= s.Length && (s[at] == '+' || s[at] == '-'))
            {
                int hours, minutes = 0;
                if (!int.TryParse(s.Substring(at + 1, 2), NumberStyles.None, CultureInfo.InvariantCulture, out hours)) return date;
                if (at + 6 <= s.Length) int.TryParse(s.Substring(at + 4, 2), NumberStyles.None, CultureInfo.InvariantCulture, out minutes);
                date["off"] = (s[at] == '-' ? -1 : 1) * (hours * 60 + minutes);
            }
            return date;
        }
    }
}
