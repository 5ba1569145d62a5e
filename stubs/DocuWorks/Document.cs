// Stand-in for the DocuWorks host (its API DLL and the maker's .NET wrapper): an open document, its
// pages collection, document attributes, binder children and extracted files. Changes are kept in
// memory and written to the file by Save.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using BelvoRo.DocuWorksAPI;

namespace BelvoRo
{
    public class DocuWorksDocument : IDisposable
    {
        internal readonly XdwData D;
        readonly bool mReadOnly;
        internal readonly bool HideAnnotations;
        internal bool Modified;
        Extracted mDocuments, mOriginals;

        public DocuWorksDocument(string aFileName) : this(aFileName, null, null) { }

        /// <summary>Opens the file; with binder initial data a missing file is created as an empty binder.</summary>
        public DocuWorksDocument(string aFileName, XDW_OPEN_MODE_EX aMode, XDW_BINDER_INITIAL_DATA_V10 aInitial)
        {
            FileName = aFileName;
            if (aInitial != null && !File.Exists(aFileName))
            {
                D = Xdw.NewDocument("Binder");
                D.Root.SetAttributeValue("color", (int)aInitial.BinderColor.Value);
                D.Root.SetAttributeValue("size", (int)aInitial.BinderSize.Value);
                D.Save(aFileName);
            }
            else D = Xdw.Load(aFileName);
            var option = aMode == null ? XDW_OPEN.Modify : aMode.Option.Value;
            mReadOnly = option != XDW_OPEN.Modify;
            HideAnnotations = option == XDW_OPEN.XDW_OPEN_HIDE_ANNOTATIONS;
            Handle = new DocumentHandle();
        }

        /// <summary>
        /// Value is always IntPtr.Zero in this stub, even while the document is open, whereas a
        /// DocuWorks document handle identifies the open document to the API functions.
        /// </summary>
        public class DocumentHandle { public IntPtr Value { get { return IntPtr.Zero; } } }
        /// <summary>The two names of the extracted state stand for one value; NotExtracted: the files are still inside the document.</summary>
        public enum FILE_ACCESS_METHOD { NotExtracted = 0, XDW_FILE_ACCESS_DIRECT = 1, Extract = 1 }
        public enum FILE_ADD_POSITION { Last = 0, XDW_FILE_ADD_LAST = 0, First = 1, XDW_FILE_ADD_TOP = 1 }

        public string FileName { get; private set; }
        /// <summary>Nothing once the document is closed.</summary>
        public DocumentHandle Handle { get; private set; }
        internal bool IsBinder { get { return (string)D.Root.Attribute("type") == "Binder"; } }

        /// <summary>Checks the document may be changed and marks it changed.</summary>
        internal void Touch()
        {
            if (Handle == null) throw Err.Make("XDW_E_INVALID_OPERATION", string.Format("文書は閉じられています。 '{0}'", FileName));
            if (mReadOnly) throw Err.Make("XDW_E_INVALID_ACCESS", string.Format("読み込み専用で開いた文書は変更できません。 '{0}'", FileName));
            Modified = true;
        }

        internal List<XElement> PageElements() { return D.Root.Descendants("page").ToList(); }

        public XDW_DOCUMENT_INFO_V10 Info { get { return MakeInfo(D.Root, IsBinder ? XDW_DT.XDW_DT_BINDER : XDW_DT.XDW_DT_DOCUMENT); } }

        static XDW_DOCUMENT_INFO_V10 MakeInfo(XElement aRoot, XDW_DT aType, XDW_DOCUMENT_INFO_V10 aInfo = null)
        {
            var i = aInfo ?? new XDW_DOCUMENT_INFO_V10();
            i.Pages = P.Get(aRoot.Descendants("page").Count());
            i.Version = P.Get(DocuWorks.Version);
            i.OriginalData = P.Get(aRoot.Elements("orig").Count());
            i.DocType = P.Get(aType);
            i.Permission = P.Get(XDW_PERMISSION.All);
            i.ShowAnnotations = P.Get((XDW_SA)Xdw.I(aRoot, "show"));
            i.Documents = P.Get(aRoot.Elements("doc").Count());
            i.BinderColor = P.Get((XDW_BINDER_COLOR)Xdw.I(aRoot, "color"));
            i.BinderSize = P.Get((XDW_SIZE)Xdw.I(aRoot, "size"));
            return i;
        }

        public DocuWorksPageCollection Pages { get { return new DocuWorksPageCollection(this); } }
        public DocuWorksDocumentAttribute Attributes { get { return new DocuWorksDocumentAttribute(this, D.Root); } }
        public DocuWorksDocumentCollection Documents { get { return new DocuWorksDocumentCollection(this); } }
        public DocuWorksPageForms PageForms { get { return new DocuWorksPageForms(); } }

        public DocuWorksDocumentInfoInBinderCollection InfosInBinder
        {
            get
            {
                var r = new DocuWorksDocumentInfoInBinderCollection();
                int page = 1;
                foreach (var d in D.Root.Elements("doc"))
                {
                    var i = (DocuWorksDocumentInfoInBinder)MakeInfo(d, XDW_DT.XDW_DT_DOCUMENT, new DocuWorksDocumentInfoInBinder { Name = (string)d.Attribute("name") });
                    i.SerialPageNos = new DwList<int>(Enumerable.Range(page, i.Pages.Value));
                    page += i.Pages.Value;
                    r.L.Add(i);
                }
                return r;
            }
        }

        public FILE_ACCESS_METHOD DocumentAccessMethod { get { return mDocuments == null ? FILE_ACCESS_METHOD.NotExtracted : FILE_ACCESS_METHOD.Extract; } }
        public FILE_ACCESS_METHOD OriginalDataAccessMethod { get { return mOriginals == null ? FILE_ACCESS_METHOD.NotExtracted : FILE_ACCESS_METHOD.Extract; } }
        /// <summary>The binder's documents as files in a work folder; Save takes the folder back.</summary>
        public Extracted ExtractDocumentFile { get { return mDocuments ?? (mDocuments = new Extracted(this, "doc")); } }
        /// <summary>The original data files in a work folder; Save takes the folder back.</summary>
        public Extracted ExtractOriginalDataFile { get { return mOriginals ?? (mOriginals = new Extracted(this, "orig")); } }

        /// <summary>Writes the document to its file; returns the number of retries (always 0 here).</summary>
        public int Save()
        {
            if (mReadOnly || Handle == null) return 0;
            if (mDocuments != null) mDocuments.TakeBack();
            if (mOriginals != null) mOriginals.TakeBack();
            D.Save(FileName);
            Modified = false;
            return 0;
        }

        public void Close()
        {
            if (Handle == null) return;
            Handle = null;
            foreach (var x in new[] { mDocuments, mOriginals }) if (x != null) x.Dispose();
        }

        public void Dispose() { Close(); }

        /// <summary>"Show" or "Hide" the annotations when the document is viewed.</summary>
        public void ShowOrHideAnnotation(string aMode)
        {
            var m = (aMode ?? "").ToLowerInvariant();
            if (m != "show" && m != "hide") throw Err.Make("XDW_E_INVALIDARG", string.Format("表示モードが正しくありません。 {0}", aMode));
            Touch();
            D.Root.SetAttributeValue("show", m == "show" ? 0 : 1);
        }

        /// <summary>Copies the Summary and/or User document attributes of another document file.</summary>
        public void SucceedAttribute(string aFromFile, string aTargets)
        {
            var from = new DocuWorksDocument(aFromFile, new XDW_OPEN_MODE_EX(XDW_OPEN.Read_Only, XDW_AUTH.Normal), null);
            var kinds = aTargets.ToLowerInvariant().Split('|');
            var attrs = Attributes;
            foreach (var kv in from.Attributes)
                if (kinds.Contains(attrs.IsSummaryPropertyName(kv.Key) ? "summary" : "user")) attrs[kv.Key] = kv.Value;
        }

        /// <summary>Copies the annotations of another document file, page by page.</summary>
        public void SucceedAttribute(string aFromFile, XDW_SUCCESSION aWhat)
        {
            var from = Xdw.Load(aFromFile);
            var src = from.Root.Descendants("page").ToList();
            var dst = PageElements();
            Touch();
            for (int i = 0; i < Math.Min(src.Count, dst.Count); i++)
                foreach (var a in src[i].Elements("ann")) D.AddCopy(from, a, dst[i]);
        }

        /// <summary>Files of the binder (or the original data) extracted into a work folder.</summary>
        public class Extracted : IDisposable
        {
            readonly DocuWorksDocument mDoc;
            readonly string mKind;
            readonly DocuWorksIO.SafeWorkFolder mFolder;
            readonly List<Tuple<string, string>> mFiles = new List<Tuple<string, string>>();

            internal Extracted(DocuWorksDocument aDoc, string aKind)
            {
                mDoc = aDoc; mKind = aKind;
                mFolder = new DocuWorksIO.SafeWorkFolder(DocuWorks.WorkFolder, "extract");
                foreach (var e in aDoc.D.Root.Elements(aKind))
                {
                    string original = aKind == "doc" ? (string)e.Attribute("name") + ".xdw" : (string)e.Attribute("name");
                    string file = System.IO.Path.Combine(Path, string.Format("{0:000}_{1}", mFiles.Count + 1, original));
                    if (aKind == "doc")
                    {
                        var d = Xdw.NewDocument();
                        foreach (var c in e.Elements()) d.AddCopy(aDoc.D, c, d.Root);
                        d.Save(file);
                    }
                    else File.WriteAllBytes(file, aDoc.D.Blobs[(string)e.Attribute("img")]);
                    mFiles.Add(Tuple.Create(file, original));
                }
            }

            public string Path { get { return mFolder.Path; } }
            public FILE_ADD_POSITION AddPosition { get; set; }

            public ExtractedFile FileNames(int aNo)
            {
                if (aNo < 1 || aNo > mFiles.Count) throw Err.Make("XDW_E_INVALIDARG", string.Format("ファイル番号が正しくありません。 {0}", aNo));
                return new ExtractedFile { ExtractFileName = mFiles[aNo - 1].Item1, OriginalFileName = mFiles[aNo - 1].Item2 };
            }

            public string OriginalFileNameOfExtractFileName(string aExtractFileName)
            {
                var f = mFiles.FirstOrDefault(x => string.Equals(System.IO.Path.GetFileName(x.Item1), System.IO.Path.GetFileName(aExtractFileName), StringComparison.OrdinalIgnoreCase));
                return f == null ? "" : f.Item2;
            }

            /// <summary>Replaces the document's files with the folder's: kept ones in order, new ones at AddPosition.</summary>
            internal void TakeBack()
            {
                var root = mDoc.D.Root;
                var items = new List<XElement>();
                var known = mFiles.Where(x => File.Exists(x.Item1)).ToList();
                var added = Directory.GetFiles(Path).Where(f => !mFiles.Any(x => x.Item1 == f) && (mKind != "doc" || f.EndsWith(".xdw", StringComparison.OrdinalIgnoreCase)))
                    .OrderBy(f => f, StringComparer.Ordinal).Select(f => Tuple.Create(f, System.IO.Path.GetFileName(f))).ToList();
                var all = AddPosition == FILE_ADD_POSITION.First ? added.Concat(known) : known.Concat(added);
                foreach (var f in all)
                {
                    if (mKind == "doc")
                    {
                        var d = Xdw.Load(f.Item1);
                        var e = new XElement("doc", new XAttribute("name", System.IO.Path.GetFileNameWithoutExtension(f.Item2)));
                        foreach (var c in d.Root.Elements()) mDoc.D.AddCopy(d, c, e);
                        items.Add(e);
                    }
                    else items.Add(new XElement("orig", new XAttribute("name", f.Item2), new XAttribute("img", mDoc.D.AddBlob(File.ReadAllBytes(f.Item1), System.IO.Path.GetExtension(f.Item1)))));
                }
                root.Elements(mKind).Remove();
                root.Add(items);
            }

            public void Dispose() { mFolder.Dispose(); }
        }

        public class ExtractedFile
        {
            public string ExtractFileName { get; internal set; }
            public string OriginalFileName { get; internal set; }
        }
    }

    /// <summary>A read-only list numbered from 1.</summary>
    public class DwList<T> : IEnumerable<T>
    {
        internal readonly List<T> L;
        internal DwList(IEnumerable<T> aItems = null) { L = new List<T>(aItems ?? new T[0]); }
        public int Count { get { return L.Count; } }
        public T this[int aNo]
        {
            get
            {
                if (aNo < 1 || aNo > L.Count) throw Err.Make("XDW_E_INVALIDARG", string.Format("番号が範囲外です。 {0}", aNo));
                return L[aNo - 1];
            }
        }
        public IEnumerator<T> GetEnumerator() { return L.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return L.GetEnumerator(); }
    }

    public class DocuWorksDocumentInfoInBinder : XDW_DOCUMENT_INFO_V10
    {
        public string Name { get; internal set; }
        public DwList<int> SerialPageNos { get; internal set; }
    }

    public class DocuWorksDocumentInfoInBinderCollection : DwList<DocuWorksDocumentInfoInBinder> { }

    /// <summary>Page forms (headers, page numbers); documents written here carry none, so Update changes nothing.</summary>
    public class DocuWorksPageForms { public void Update(XDW_PAGEFORM_OTHER aOther) { } }

    public class DocuWorksPageCollection : IEnumerable<DocuWorksPage>
    {
        internal DocuWorksPageCollection(DocuWorksDocument aDoc) { ParentDocument = aDoc; }
        public DocuWorksDocument ParentDocument { get; private set; }

        public DocuWorksPage this[int aNo]
        {
            get
            {
                var l = ParentDocument.PageElements();
                if (aNo < 1 || aNo > l.Count) throw Err.Make("XDW_E_INVALIDARG", string.Format("ページ番号が範囲外です。 {0}", aNo));
                return new DocuWorksPage(ParentDocument, l[aNo - 1]);
            }
        }

        public void Add(string aFileName) { Insert(ParentDocument.PageElements().Count + 1, aFileName); }

        /// <summary>Inserts all pages of another document file (or an image file) before page aNo.</summary>
        public void Insert(int aNo, string aFileName)
        {
            var d = ParentDocument;
            var l = d.PageElements();
            if (aNo < 1 || aNo > l.Count + 1) throw Err.Make("XDW_E_INVALIDARG", string.Format("ページ番号が範囲外です。 {0}", aNo));
            if (d.IsBinder) throw Err.Make("XDW_E_INVALID_OPERATION", "バインダーにはページを挿入できません。");
            d.Touch();
            var before = aNo <= l.Count ? l[aNo - 1] : null;
            if (Xdw.IsImageFile(aFileName)) { Xdw.AddImagePages(d.D, aFileName, new XDW_CREATE_OPTION_EX2(), before); return; }
            var from = Xdw.Load(aFileName);
            foreach (var p in from.Root.Descendants("page")) d.D.AddCopy(from, p, d.D.Root, before);
        }

        public void Remove(int aNo)
        {
            var e = this[aNo].E;
            ParentDocument.Touch();
            e.Remove();
        }

        public IEnumerator<DocuWorksPage> GetEnumerator() { return ParentDocument.PageElements().Select(p => new DocuWorksPage(ParentDocument, p)).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>The documents of a binder, numbered from 1.</summary>
    public class DocuWorksDocumentCollection
    {
        readonly DocuWorksDocument mDoc;
        internal DocuWorksDocumentCollection(DocuWorksDocument aDoc) { mDoc = aDoc; }

        List<XElement> Items()
        {
            if (!mDoc.IsBinder) throw Err.Make("XDW_E_INVALID_OPERATION", string.Format("バインダーではありません。 '{0}'", mDoc.FileName));
            return mDoc.D.Root.Elements("doc").ToList();
        }

        public BinderItem this[int aNo]
        {
            get
            {
                var l = Items();
                if (aNo < 1 || aNo > l.Count) throw Err.Make("XDW_E_INVALIDARG", string.Format("文書番号が範囲外です。 {0}", aNo));
                return new BinderItem(mDoc, l[aNo - 1]);
            }
        }

        public void Add(string aFileName, object aReserved) { Insert(Items().Count + 1, aFileName, aReserved); }

        public void Insert(int aNo, string aFileName, object aReserved)
        {
            var l = Items();
            if (aNo < 1 || aNo > l.Count + 1) throw Err.Make("XDW_E_INVALIDARG", string.Format("文書番号が範囲外です。 {0}", aNo));
            var from = Xdw.Load(aFileName);
            if ((string)from.Root.Attribute("type") == "Binder") throw Err.Make("XDW_E_INVALID_OPERATION", string.Format("バインダーはバインダーに入れられません。 '{0}'", aFileName));
            mDoc.Touch();
            var e = new XElement("doc", new XAttribute("name", Path.GetFileNameWithoutExtension(aFileName)));
            foreach (var c in from.Root.Elements()) mDoc.D.AddCopy(from, c, e);
            if (aNo <= l.Count) l[aNo - 1].AddBeforeSelf(e); else mDoc.D.Root.Add(e);
        }

        public void Remove(int aNo) { var e = this[aNo].E; mDoc.Touch(); e.Remove(); }

        /// <summary>Commits a changed item (names are stored when set).</summary>
        public void Update(int aNo) { var e = this[aNo]; }

        public class BinderItem
        {
            readonly DocuWorksDocument mDoc;
            internal readonly XElement E;
            internal BinderItem(DocuWorksDocument aDoc, XElement aE) { mDoc = aDoc; E = aE; }
            public string Name { get { return (string)E.Attribute("name"); } set { mDoc.Touch(); E.SetAttributeValue("name", value); } }
        }
    }

    /// <summary>Named, typed attributes stored under an element (document or annotation).</summary>
    public class DocuWorksDocumentAttribute : IEnumerable<KeyValuePair<string, DocuWorksDocumentAttribute.Element>>
    {
        internal readonly DocuWorksDocument Doc;
        internal readonly XElement Owner;
        internal readonly string Tag;
        internal DocuWorksDocumentAttribute(DocuWorksDocument aDoc, XElement aOwner, string aTag = "attr") { Doc = aDoc; Owner = aOwner; Tag = aTag; }

        public class Element
        {
            public Element(string aValue) : this(aValue, "STRING") { }
            public Element(string aValue, string aType)
            {
                string t = (aType ?? "").ToLowerInvariant();
                Type = P.Of(t == "integer" || t == "int" ? XDW_ATYPE.INT : t == "boolean" || t == "bool" ? XDW_ATYPE.BOOL : t == "octets" ? XDW_ATYPE.OCTS
                    : t == "" || t == "string" ? XDW_ATYPE.STRING : (XDW_ATYPE)Names.Parse(typeof(XDW_ATYPE), aType, 1));
                int i; bool b; DateTime dt;
                bool ok = Type.Value == XDW_ATYPE.INT ? int.TryParse(aValue, out i) : Type.Value == XDW_ATYPE.BOOL ? bool.TryParse(aValue, out b)
                    : Type.Value == XDW_ATYPE.DATE ? DateTime.TryParse(aValue, out dt) : true;
                if (!ok) throw Err.Make("XDW_E_INVALIDARG", string.Format("属性値 [{0}] は型 {1} にできません。", aValue, aType));
                Value = aValue ?? "";
            }
            public string Name { get; internal set; }
            public DwProperty<XDW_ATYPE> Type { get; private set; }
            public string Value { get; private set; }
        }

        List<XElement> Items() { return Owner.Elements(Tag).ToList(); }
        XElement Find(string aName) { return Owner.Elements(Tag).FirstOrDefault(e => (string)e.Attribute("n") == aName); }
        Element ToElement(XElement e)
        {
            return new Element((string)e, ((XDW_ATYPE)Xdw.I(e, "t")).ToString()) { Name = (string)e.Attribute("n") };
        }

        public Element this[string aName]
        {
            get
            {
                var e = Find(aName);
                if (e == null) throw Err.Make("XDW_E_INFO_NOT_FOUND", string.Format("属性がありません。 {0}", aName));
                return ToElement(e);
            }
            set
            {
                Doc.Touch();
                var e = Find(aName);
                if (e == null) Owner.Add(e = new XElement(Tag, new XAttribute("n", aName)));
                e.SetAttributeValue("t", (int)value.Type.Value);
                e.Value = value.Value;
            }
        }

        public Element this[int aNo] { get { return ToElement(new DwList<XElement>(Items())[aNo]); } }
        public int Count { get { return Items().Count; } }
        public List<string> Keys { get { return Items().Select(e => (string)e.Attribute("n")).ToList(); } }
        public bool ContainsKey(string aName) { return Find(aName) != null; }
        public void Remove(string aName) { var e = Find(aName); if (e != null) { Doc.Touch(); e.Remove(); } }
        public void Clear() { Doc.Touch(); Owner.Elements(Tag).Remove(); }

        static readonly string[] sSummary = { "%Title", "%Subject", "%Author", "%Keywords", "%Comments" };
        public bool IsSummaryPropertyName(string aName) { return sSummary.Contains(aName, StringComparer.OrdinalIgnoreCase); }

        public IEnumerator<KeyValuePair<string, Element>> GetEnumerator()
        {
            return Items().Select(e => new KeyValuePair<string, Element>((string)e.Attribute("n"), ToElement(e))).ToList().GetEnumerator();
        }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
