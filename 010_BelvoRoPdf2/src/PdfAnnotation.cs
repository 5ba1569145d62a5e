/*
 * Keeps the per-annotation state that the owning collection fills in: Attach sets the owner, id
 * and kind, and Load swaps in a new snapshot of values, custom items, group id and bounds from a
 * parsed JSON dictionary. Readers check ThrowIfUnusable, call the owner's EnsureFresh, then read
 * the snapshot under mSync, the lock Load also takes. Change does not edit the snapshot itself; it
 * checks usability and passes a command name, this annotation and JSON arguments to the owner's
 * ChangeAnnot.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using BelvoRo.Pdf2.Core;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// アノテーションの共通部分。
    /// </summary>
    public abstract partial class PdfAnnotation
    {
        // ------------------------------------------------------------
        // 内部（アノテーション集合が使う）
        // ------------------------------------------------------------

        private readonly object mSync = new object();

        private Dictionary<string, object> mValues = new Dictionary<string, object>();   // 広げた JSON の値
        /// <summary>
        /// CustomRaw returns this list object itself, so callers share the list Load stored.
        /// </summary>
        private List<object> mCustom = new List<object>();                                       // 独自の項目

        /// <summary>
        /// Instances come from New with no owner; Attach must run before any member that reaches
        /// mOwner or Page.
        /// </summary>
        protected PdfAnnotation()
        {
        }

        public PdfAnnotationKind Kind
        {
            get { return mKind; }
        }

        public string PdfSubtype
        {
            get { return GetText("PdfSubtype"); }
        }

        public PdfPage Page
        {
            get { return mOwner.Page; }
        }

        public bool IsDetached
        {
            get { return mDetached; }
        }

        public PdfCustomAttributes CustomAttributes
        {
            get
            {
                ThrowIfUnusable();
                lock (mSync)
                {
                    // Created once, on first use; the lock keeps two threads from each making one.
                    if (mCustomAttributes == null)
                    {
                        mCustomAttributes = new PdfCustomAttributes(this);
                    }
                    return mCustomAttributes;
                }
            }
        }

        internal long Id
        {
            get { return mId; }
        }

        internal PdfAnnotationCollection Owner
        {
            get { return mOwner; }
        }

        internal void Attach(PdfAnnotationCollection owner, long id, PdfAnnotationKind kind)
        {
            mOwner = owner;
            mId = id;
            mKind = kind;
        }

        /// <summary>集合の更新で受け取る</summary>
        internal void Load(Dictionary<string, object> json)
        {
            // Load replaces all four snapshot fields inside one lock, so a reader holding mSync
            // never sees values from one JSON and bounds from another.
            var bounds = Json.List(json, "bounds");
            lock (mSync)
            {
                // A missing "values" object becomes an empty dictionary, so Raw lookups simply
                // miss.
                mValues = Json.Dict(json, "values") ?? new Dictionary<string, object>();
                mCustom = Json.List(json, "custom");
                mGroup = Json.LongOrNull(json, "group");
                // Only a list of exactly four numbers makes a rectangle, passed in order: [10, 20,
                // 30, 40] gives new PdfRect(10, 20, 30, 40); any other count leaves
                // default(PdfRect).
                mBounds = bounds.Count == 4
                    ? new PdfRect(Json.Double(bounds[0]), Json.Double(bounds[1]), Json.Double(bounds[2]), Json.Double(bounds[3]))
                    : default(PdfRect);
            }
        }

        internal void Detach()
        {
            // One-way: nothing here clears the flag. It is volatile, so other threads read it
            // without mSync.
            mDetached = true;
        }

        private PdfAnnotationCollection mOwner;
        private long mId;
        private PdfAnnotationKind mKind;
        private PdfRect mBounds;
        private long? mGroup;
        private volatile bool mDetached;
        private PdfCustomAttributes mCustomAttributes;

        /// <summary>グループの ID（集合の更新に追いついてから読む）</summary>
        internal long? GroupId
        {
            get { ThrowIfUnusable(); mOwner.EnsureFresh(); lock (mSync) { return mGroup; } }
        }

        /// <summary>集合の更新を待たずに読む</summary>
        internal long? GroupIdRaw
        {
            // No usability check and no EnsureFresh, so it works on a detached annotation and
            // returns whatever Load stored last.
            get { lock (mSync) { return mGroup; } }
        }

        /// <summary>独自の項目（受け取ったまま）</summary>
        internal List<object> CustomRaw
        {
            get { ThrowIfUnusable(); mOwner.EnsureFresh(); lock (mSync) { return mCustom; } }
        }

        internal void ThrowIfUnusable()
        {
            // The page check runs first, so a page that is no longer usable is reported before the
            // detached state.
            Page.ThrowIfUnusable();
            if (mDetached)
            {
                throw PdfException.Create(PdfErrorCode.Detached, "（消したアノテーションです）", Page.Document.FileName);
            }
        }

        internal void Change(string command, JsonArgs args)
        {
            ThrowIfUnusable();
            mOwner.ChangeAnnot(command, this, args);
        }

        /// <summary>1 つの値を JSON のまま送る</summary>
        internal void SetJson(string name, string json)
        {
            // json is inserted unquoted, so it must already be JSON text: name "Opacity" with
            // "0.5" sends values {"Opacity":0.5}.
            Change("annot_set", new JsonArgs().AddRaw("values", "{" + MiniJson.Quote(name) + ":" + json + "}"));
        }

        internal void SetJsonValues(IEnumerable<KeyValuePair<string, string>> values)
        {
            Change("annot_set", new JsonArgs().AddRaw("values", AnnotJson.Object(values)));
        }

        internal string PageJson(PdfPage page)
        {
            if (page == null) { return "null"; }
            // Documents are compared by reference; a page from another document is rejected before
            // its own state is checked.
            if (page.Document != Page.Document)
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument, "行き先のページは、同じ文書のページにしてください。");
            }
            page.ThrowIfUnusable();
            return page.Id.ToString(CultureInfo.InvariantCulture);
        }
    }
}
