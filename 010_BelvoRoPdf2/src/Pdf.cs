/*
 * Keeps a document's pages as live objects that follow every edit. PdfPageCollection turns indexes
 * into core ids and sends each command through CallDoc. It hands the reply to ApplyPageReply.
 * Apply rebuilds the list from a reply's page rows: it reuses PdfPage objects by id, refreshes
 * their position and size, and detaches any object whose id is gone. mOpLock is held for a whole
 * change, from reading ids to applying the reply. mSync is held only for short reads and the final
 * swap. PdfPage reads its own fields, so a reference kept across reorders still reports its
 * current place, until the page is detached or the document is closed.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using BelvoRo.Pdf2.Core;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// PDF のページです。
    /// <para>
    /// ページの番号（<see cref="Index"/>）は、消したり並べ替えたりすると変わります。
    /// 変わったことは、このオブジェクト自身に届きます。
    /// 控えておいた番号で探し続けるより、ページのプロパティから読み直してください。
    /// </para>
    /// </summary>
    public sealed class PdfPage
    {
        private readonly PdfDocument mDocument;
        /// <summary>
        /// Core-assigned id that stays the same when pages are reordered. Apply matches existing
        /// objects to reply rows by it, and commands such as pages_remove, page_rotate and
        /// text_layer_add address the page by it rather than by position.
        /// </summary>
        private readonly long mId;
        /// <summary>
        /// Current 0-based position, rewritten by Update on every rebuild. It is volatile so that
        /// getters, which take no lock, see the value written under the collection's mSync.
        /// </summary>
        private volatile int mIndex;
        /// <summary>
        /// Width, height and rotation are written with Volatile.Write in Update and read with
        /// Volatile.Read in the getters, for the same lock-free reading.
        /// </summary>
        private double mWidth;
        private double mHeight;
        private int mRotation;
        /// <summary>
        /// Set only by Detach, and no shown code resets it. Once a rebuild drops this id, every
        /// ThrowIfUnusable call fails with Detached.
        /// </summary>
        private volatile bool mDetached;
        /// <summary>
        /// Created on first use by Annotations and invalidated by Update when the page's geometry
        /// changes.
        /// </summary>
        private PdfAnnotationCollection? mAnnotations;

        internal PdfPage(PdfDocument document, long id, int index, double width, double height, int rotation)
        {
            mDocument = document;
            mId = id;
            mIndex = index;
            mWidth = width;
            mHeight = height;
            mRotation = rotation;
        }

        /// <summary>このページを持つ文書。</summary>
        public PdfDocument Document { get { return mDocument; } }

        /// <summary>ページの番号（0 始まり。<see cref="Number"/> の 1 始まりと比べてください）。</summary>
        public int Index { get { ThrowIfUnusable(); return mIndex; } }

        /// <summary>ページの番号（1 始まり。画面に見せる番号。いまのページの順のまま）。</summary>
        public int Number { get { return Index + 1; } }

        /// <summary>
        /// このページが消えているかを示す値です。
        /// <see cref="PdfPageCollection.Remove"/> などで消えると true になります。
        /// </summary>
        public bool IsDetached { get { return mDetached; } }

        /// <summary>ページの幅（mm）。</summary>
        public double Width { get { ThrowIfUnusable(); return Volatile.Read(ref mWidth); } }

        /// <summary>ページの高さ（mm）。</summary>
        public double Height { get { ThrowIfUnusable(); return Volatile.Read(ref mHeight); } }

        /// <summary>
        /// ページを表示するときの向き。
        /// 代入すると回します（足して回したいときは <see cref="Rotate"/>）。
        /// </summary>
        public int Rotation { get { ThrowIfUnusable(); return Volatile.Read(ref mRotation); } set { mDocument.PagesCore.RotatePage(this, value, false); } }

        /// <summary>ページの注釈。</summary>
        public PdfAnnotationCollection Annotations
        {
            get
            {
                ThrowIfUnusable();
                // Reads the field once into a local, so the null test and the return use the same
                // value.
                PdfAnnotationCollection? c = mAnnotations;
                if (c == null)
                {
                    // CompareExchange installs the new collection only if the field is still null.
                    // Two threads racing on first access therefore both return the one instance
                    // that won, and the spare is discarded.
                    Interlocked.CompareExchange(ref mAnnotations, new PdfAnnotationCollection(this), null);
                    c = mAnnotations;
                }
                return c;
            }
        }

        /// <summary>
        /// 足して回します（今の <see cref="Rotation"/> に足した値で置く）。
        /// 向きを直接選びたいときは <see cref="Rotation"/> を代入してください（こちらは足し算ではありません）。
        /// </summary>
        public void Rotate(int degrees) { mDocument.PagesCore.RotatePage(this, degrees, true); }

        /// <summary>ページを消します（<see cref="PdfPageCollection.Remove"/> と同じです）。</summary>
        public void Remove() { mDocument.PagesCore.Remove(this); }

        /// <summary>
        /// このページの文字を読み取ります（<see cref="PdfDocument.ExtractText(int[], PdfTextOptions?)"/> の 1 枚）。
        /// 削ったあとのページは <see cref="PdfException"/>（<see cref="PdfErrorCode.Detached"/>）になります。
        /// </summary>
        public PdfPageText ExtractText(PdfTextOptions? options = null)
        {
            ThrowIfUnusable();
            // mIndex is the page's current position, so the one-element array targets this page in
            // the document as it is now. The result for that single page is taken at [0].
            return mDocument.ExtractText(new[] { mIndex }, options)[0];
        }

        /// <summary>
        /// このページを画像に書き出します（<see cref="PdfDocument.RenderPages(int[], string, PdfRenderOptions?)"/> の 1 枚）。
        /// 削ったあとのページは <see cref="PdfException"/>（<see cref="PdfErrorCode.Detached"/>）になります。
        /// </summary>
        public PdfRenderedPage Render(string folder, PdfRenderOptions? options = null)
        {
            ThrowIfUnusable();
            // Same pattern as ExtractText: one current index in, one rendered page out at [0].
            return mDocument.RenderPages(new[] { mIndex }, folder, options)[0];
        }

        /// <summary>
        /// このページに文字情報の層を加えます。
        /// 削ったあとのページは <see cref="PdfException"/>（<see cref="PdfErrorCode.Detached"/>）になります。
        /// </summary>
        public PdfTextLayerResult AddTextLayer(IEnumerable<PdfTextChar> chars)
        {
            ThrowIfUnusable();
            JsonArgs args = new JsonArgs();
            // The page is sent by its stable id rather than its index, together with the
            // characters serialised by CharsJson as raw JSON.
            args.Add("page", mId);
            args.AddRaw("chars", PdfPageText.CharsJson(chars));
            Dictionary<string, object?> r = mDocument.CallDoc("text_layer_add", args, null);
            // The core reports whether the document changed, and that flag is passed to
            // SetModified as is.
            mDocument.SetModified(Json.Bool(r, "modified"));
            // The counts come back as long and are narrowed to int.
            return new PdfTextLayerResult(
                (int)Json.Long(r, "chars"),
                (int)Json.Long(r, "spaces"),
                (int)Json.Long(r, "blocks"));
        }

        /// <summary>「3 ページ目（210.0 × 297.0 mm）」のような読み方を返します。</summary>
        public override string ToString()
        {
            // Reads the fields directly rather than through the properties, so ToString does not
            // throw for a detached page or a closed document. For example, index 2 with 210 × 297
            // gives page 3 with both sizes to one decimal.
            if (mDetached)
            {
                return "消したページ";
            }
            return string.Format("{0} ページ目（{1:0.0} × {2:0.0} mm）", mIndex + 1, mWidth, mHeight);
        }

        internal long Id { get { return mId; } }

        internal void ThrowIfUnusable()
        {
            // The closed-document check runs first, so a detached page of a closed document
            // reports whatever ThrowIfClosed throws, not Detached.
            mDocument.ThrowIfClosed();
            if (mDetached)
            {
                throw PdfException.Create(PdfErrorCode.Detached, "（消したページです）", mDocument.FileName);
            }
        }

        // PdfPageCollection.Apply から（mSync の内側で呼ぶ）。
        internal void Update(int index, double width, double height, int rotation)
        {
            // Annotations are invalidated only when rotation, width or height differ from the
            // stored values. A pure reorder keeps them as they are.
            if (rotation != Volatile.Read(ref mRotation)
                || width != Volatile.Read(ref mWidth)
                || height != Volatile.Read(ref mHeight))
            {
                PdfAnnotationCollection? a = mAnnotations;
                if (a != null)
                {
                    a.Invalidate();
                }
            }
            // The position is always written, because a page with unchanged geometry can still sit
            // at a new index after a removal or move.
            mIndex = index;
            Volatile.Write(ref mWidth, width);
            Volatile.Write(ref mHeight, height);
            Volatile.Write(ref mRotation, rotation);
        }

        // PdfPageCollection.Apply から。
        internal void Detach()
        {
            // Called by Apply for ids missing from the rebuilt list. The object stays in callers'
            // hands but can no longer be used.
            mDetached = true;
        }
    }

    /// <summary>
    /// 文書のページの並びです。
    /// <para>
    /// 並びを変えるもの（<see cref="AddFrom"/>、<see cref="InsertFrom"/>、<see cref="RemoveAt"/>、
    /// <see cref="Remove"/>、<see cref="RemoveRange"/>、<see cref="Move"/>、
    /// <see cref="AddImages"/>、<see cref="InsertImages"/> ）は、文書を直します。
    /// ページの番号は、どれもいまの番号（0 始まり）です。
    /// 消したページは扱えません（PdfErrorCode.Detached）。
    /// </para>
    /// </summary>
    public sealed class PdfPageCollection : IReadOnlyList<PdfPage>
    {
        private readonly PdfDocument mDocument;
        /// <summary>
        /// Guards reads of mPages and the swap at the end of Apply. It is never held while waiting
        /// on the core.
        /// </summary>
        private readonly object mSync = new object();

        // 並びを変える書き込みの 1 つぶんの排他。mSync は持ったままコアへは送らない。
        private readonly object mOpLock = new object();

        // 並び（コアの応答から組み直したもの）。変えるときは mSync の下で組み直して差す。読みは mSync を短く持って写す。
        private List<PdfPage> mPages;

        /// <summary>
        /// Runs Apply on the initial page rows, so the first PdfPage objects are created the same
        /// way as pages that appear later.
        /// </summary>
        internal PdfPageCollection(PdfDocument document, List<object?> pages)
        {
            mDocument = document;
            mPages = new List<PdfPage>();
            Apply(pages);
        }

        /// <summary>ページの数（文書が開いているとき）。</summary>
        public int Count
        {
            get
            {
                mDocument.ThrowIfClosed();
                lock (mSync) { return mPages.Count; }
            }
        }

        /// <summary>
        /// 指定した番号（0 始まり）のページです。
        /// 範囲の外の番号を渡したときは <see cref="PdfException"/>（<see cref="PdfErrorCode.IndexOutOfRange"/>）になります。
        /// </summary>
        public PdfPage this[int index]
        {
            get
            {
                mDocument.ThrowIfClosed();
                lock (mSync)
                {
                    // The range check and the element read happen under one lock, so a concurrent
                    // Apply cannot shrink the list between them.
                    CheckIndex(index, mPages.Count);
                    return mPages[index];
                }
            }
        }

        /// <summary>指定した番号（0 始まり）のページを消します。</summary>
        public void RemoveAt(int index)
        {
            // A single index becomes a one-element RemoveRange, so both share validation and
            // locking.
            RemoveRange(new[] { index });
        }

        /// <summary>ページを消します（<paramref name="page"/> が null のときは <see cref="PdfException"/>（<see cref="PdfErrorCode.InvalidArgument"/>））。</summary>
        public void Remove(PdfPage page)
        {
            if (page == null) throw PdfException.Create(PdfErrorCode.InvalidArgument, "page が null です。");
            // Ownership is checked by reference before detachment. A page from another document
            // fails with InvalidOperation even if it is still usable.
            CheckOwn(page);
            page.ThrowIfUnusable();
            // No index lookup is needed here: the page's id is sent directly, and Change takes
            // mOpLock.
            Change("pages_remove", new JsonArgs().AddNumbers("ids", new long[] { page.Id }));
        }

        /// <summary>
        /// 指定した番号（0 始まり）のページを消します。
        /// 番号は、どれも消す前のいまの番号です。
        /// 範囲の外の番号は <see cref="PdfException"/>（<see cref="PdfErrorCode.IndexOutOfRange"/>）になります。
        /// </summary>
        public void RemoveRange(IEnumerable<int> indexes)
        {
            if (indexes == null) throw PdfException.Create(PdfErrorCode.InvalidArgument, "indexes が null です。");
            mDocument.ThrowIfClosed();
            // mOpLock is taken before the indexes are turned into ids, so no other change can
            // reorder pages between that step and the command. mSync is released before the core
            // call.
            lock (mOpLock)
            {
                List<long> ids = new List<long>();
                lock (mSync)
                {
                    // Every index is checked before anything is sent, so one bad value throws and
                    // no page is removed. For example, with 3 pages, {0, 2} sends the ids of the
                    // first and third pages together, so the first removal cannot shift the second
                    // target.
                    foreach (int i in indexes)
                    {
                        CheckIndex(i, mPages.Count);
                        ids.Add(mPages[i].Id);
                    }
                }
                ChangeLocked("pages_remove", new JsonArgs().AddNumbers("ids", ids));
            }
        }

        /// <summary>
        /// ページを並べ替えます（<paramref name="fromIndex"/> にあるページを <paramref name="toIndex"/> の番号のところに置く）。
        /// </summary>
        public void Move(int fromIndex, int toIndex)
        {
            mDocument.ThrowIfClosed();
            lock (mOpLock)
            {
                long id;
                lock (mSync)
                {
                    // Both indexes must lie inside the current list, so toIndex equal to Count is
                    // rejected here, unlike the insert position in InsertFrom. For example, with 5
                    // pages, Move(0, 4) sends the first page's id with to = 4.
                    CheckIndex(fromIndex, mPages.Count);
                    CheckIndex(toIndex, mPages.Count);
                    id = mPages[fromIndex].Id;
                }
                // The page goes by id and the target position by index, both read under the same
                // mOpLock hold.
                ChangeLocked("pages_move", new JsonArgs().Add("page", id).Add("to", (long)toIndex));
            }
        }

        /// <summary>
        /// ほかの文書のページを、この文書の末に加えます（<paramref name="sourceIndexes"/> を渡したときは、そのページだけ）。
        /// 戻り値は、加えたページです。
        /// </summary>
        public IReadOnlyList<PdfPage> AddFrom(PdfDocument source, IEnumerable<int>? sourceIndexes = null)
        {
            return Import(null, source, sourceIndexes, null, System.Threading.CancellationToken.None);
        }

        /// <inheritdoc cref="AddFrom(PdfDocument, IEnumerable{int}?)"/>
        public IReadOnlyList<PdfPage> AddFrom(PdfDocument source, IEnumerable<int>? sourceIndexes, IProgress<PdfProgress>? progress, System.Threading.CancellationToken cancellationToken)
        {
            return Import(null, source, sourceIndexes, progress, cancellationToken);
        }

        /// <summary>
        /// ほかの文書のページを、指定した番号（0 始まり）のページの前に入れます（<paramref name="index"/> が今のページの数のときは末に入ります。
        /// 戻り値は、入れたページです。それ以外は <see cref="AddFrom"/> と同じです）。
        /// </summary>
        public IReadOnlyList<PdfPage> InsertFrom(int index, PdfDocument source, IEnumerable<int>? sourceIndexes = null)
        {
            return Import(index, source, sourceIndexes, null, System.Threading.CancellationToken.None);
        }

        /// <inheritdoc cref="InsertFrom(int, PdfDocument, IEnumerable{int}?)"/>
        public IReadOnlyList<PdfPage> InsertFrom(int index, PdfDocument source, IEnumerable<int>? sourceIndexes, IProgress<PdfProgress>? progress, System.Threading.CancellationToken cancellationToken)
        {
            return Import(index, source, sourceIndexes, progress, cancellationToken);
        }

        /// <summary>
        /// この文書の指定したページだけを <paramref name="fileName"/> に新しいファイルで書き出します
        /// （<paramref name="indexes"/> は <see cref="RemoveRange"/> の番号と同じで、いまの番号です）。
        /// </summary>
        public PdfSaveResult ExtractTo(string fileName, IEnumerable<int> indexes, PdfSaveOptions? options = null)
        {
            // Missing options fall back to defaults, so Overwrite is false and UpdateModifiedDate
            // is true.
            PdfSaveOptions o = options ?? new PdfSaveOptions();
            if (indexes == null) throw PdfException.Create(PdfErrorCode.InvalidArgument, "indexes が null です。");
            string full = PdfSession.FullPath(fileName, "書き出し先のファイルの名前がありません。");
            List<long> ids = new List<long>();
            foreach (int i in indexes)
            {
                // Only negative values are rejected here. Count is read just to build the message,
                // and no upper bound is checked in this method.
                if (i < 0) throw PdfException.Create(PdfErrorCode.IndexOutOfRange, string.Format("（ページは {0} 枚）指定された値 [{1}]", Count, i), mDocument.FileName);
                // Unlike RemoveRange, the values go out as plain positions, not page ids.
                ids.Add(i);
            }
            // SaveArgs supplies the save settings, then indexes, the full path and the overwrite
            // flag are appended.
            JsonArgs a = mDocument.SaveArgs(o).AddNumbers("indexes", ids).Add("path", full).Add("overwrite", o.Overwrite);
            // No mOpLock is taken and no page reply is applied, because this document's page list
            // is only read. Progress and cancellation come from the options.
            return PdfDocument.SaveResultOf(mDocument.CallDoc("pages_extract", a, o.Progress, o.CancellationToken));
        }

        /// <summary>
        /// 画像のファイルから作った PDF のページを、この文書の末に加えます。
        /// </summary>
        public IReadOnlyList<PdfPage> AddImages(IEnumerable<string> fileNames, PdfImageOptions? options = null)
        {
            return AddImagesCore(null, fileNames, options);
        }

        /// <summary>
        /// 画像のファイルから作った PDF のページを、指定した番号（0 始まり）のページの前に入れます
        /// （<paramref name="index"/> が今のページの数のときは末に入ります）。
        /// </summary>
        public IReadOnlyList<PdfPage> InsertImages(int index, IEnumerable<string> fileNames, PdfImageOptions? options = null)
        {
            return AddImagesCore(index, fileNames, options);
        }

        /// <summary>ページ（いまの並びの順）を列挙します。</summary>
        public IEnumerator<PdfPage> GetEnumerator()
        {
            mDocument.ThrowIfClosed();
            lock (mSync)
            {
                // Enumerates a copy taken under mSync. A later Apply does not disturb an
                // enumeration in progress, and pages removed meanwhile are still yielded, though
                // using them throws Detached.
                return ((IEnumerable<PdfPage>)mPages.ToArray()).GetEnumerator();
            }
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }

        internal void RotatePage(PdfPage page, int degrees, bool relative)
        {
            // The first check fails fast without waiting for mOpLock. The second repeats it once
            // the lock is held, because another change may have detached the page while this call
            // waited.
            page.ThrowIfUnusable();
            lock (mOpLock)
            {
                page.ThrowIfUnusable();
                // A relative turn adds to the current Rotation, for example 90 + 180 sends 270. An
                // absolute one sends degrees unchanged. Nothing is normalised here, so 270 + 180
                // sends 450. The sum is computed in long, so it cannot overflow int.
                long d = relative ? (long)page.Rotation + degrees : degrees;
                ChangeLocked("page_rotate", new JsonArgs().Add("page", page.Id).Add("degrees", d));
            }
        }

        // 文書を変える呼び出し（mOpLock を持って送る）。
        private Dictionary<string, object?> Change(string command, JsonArgs args)
        {
            lock (mOpLock)
            {
                return ChangeLocked(command, args);
            }
        }

        // mOpLock を持って呼ぶ。
        private Dictionary<string, object?> ChangeLocked(string command, JsonArgs args)
        {
            // The reply is applied before returning, so when a change call returns, callers
            // already see the new order and the refreshed page objects.
            Dictionary<string, object?> r = mDocument.CallDoc(command, args);
            mDocument.ApplyPageReply(r);
            return r;
        }

        // AddFrom / InsertFrom から。
        private IReadOnlyList<PdfPage> Import(int? at, PdfDocument source, IEnumerable<int>? sourceIndexes, IProgress<PdfProgress>? progress, System.Threading.CancellationToken token)
        {
            mDocument.ThrowIfClosed();
            if (source == null) throw PdfException.Create(PdfErrorCode.InvalidArgument, "source が null です。");
            source.ThrowIfClosed();
            // Importing from this same document is refused. Reordering within a document goes
            // through Move.
            if (ReferenceEquals(source, mDocument)) throw PdfException.Create(PdfErrorCode.InvalidOperation, "同じ文書から取り込むことはできません（並べ替えは Move を使う）。", mDocument.FileName);
            // 取り込み元の番号の指定（負の数はここで弾く）。
            List<long>? srcIds = null;
            if (sourceIndexes != null)
            {
                srcIds = new List<long>();
                foreach (int i in sourceIndexes)
                {
                    // Only negative source indexes are rejected. The message reads
                    // source.Pages.Count, which touches the source's own collection.
                    if (i < 0) throw PdfException.Create(PdfErrorCode.IndexOutOfRange, string.Format("（取り込み元のページは {0} 枚）指定された値 [{1}]", source.Pages.Count, i), mDocument.FileName);
                    srcIds.Add(i);
                }
            }
            // 差し込む位置の指定。
            if (at != null)
            {
                // at may equal Count, which appends. For example, with 4 pages, 0 to 4 are
                // accepted and 5 throws.
                int n = Count;
                if (at.Value < 0 || at.Value > n) throw PdfException.Create(PdfErrorCode.IndexOutOfRange, string.Format("（ページは {0} 枚）指定された値 [{1}]", n, at.Value), mDocument.FileName);
            }
            // 同じコアの文書からの取り込み。
            if (mDocument.SharesCoreWith(source))
            {
                // When both documents share a core, one pages_import call names the source by its
                // DocId, and the optional indexes and position go along.
                JsonArgs a = new JsonArgs().Add("source", source.DocId);
                if (srcIds != null) a.AddNumbers("indexes", srcIds);
                if (at != null) a.Add("at", at.Value);
                lock (mOpLock)
                {
                    Dictionary<string, object?> r0 = mDocument.CallDoc("pages_import", a, progress, token);
                    mDocument.ApplyPageReply(r0);
                    return PagesOf(r0);
                }
            }
            // On the cross-core path the source pages are listed explicitly for ExtractTo, so a
            // null selection becomes 0 to n-1 of the source. For example, a 3-page source gives 0,
            // 1, 2.
            if (srcIds == null)
            {
                srcIds = new List<long>();
                int n = source.Pages.Count;
                for (int i = 0; i < n; i++) { srcIds.Add(i); }
            }
            // 別のコア。いったん一時の PDF に書き出してから渡す。
            string work = Path.Combine(mDocument.TempFolder ?? Path.GetTempPath(), "pdf2_import_" + Guid.NewGuid().ToString("N") + ".pdf");
            // The extract step does not touch the modified date. The same progress sink and token
            // serve both the extract and the import.
            PdfSaveOptions save = new PdfSaveOptions { UpdateModifiedDate = false, Progress = progress, CancellationToken = token };
            {
                List<int> ones = new List<int>(srcIds.Count);
                foreach (long x in srcIds) { ones.Add((int)x); }
                // The extract runs before mOpLock is taken, so this collection stays unlocked
                // while the source writes the file.
                PdfSaveResult saved0 = source.Pages.ExtractTo(work, ones, save);
                try
                {
                    // The core receives the work file's path with temp set to true, plus the
                    // position when inserting.
                    JsonArgs a = new JsonArgs().Add("path", work).Add("temp", true);
                    if (at != null) a.Add("at", at.Value);
                    lock (mOpLock)
                    {
                        Dictionary<string, object?> r0 = mDocument.CallDoc("pages_import_file", a, progress, token);
                        // 書き出しの警告を足してから、並びを読み直す。
                        mDocument.AddWarnings(saved0.Warnings);
                        mDocument.ApplyPageReply(r0);
                        return PagesOf(r0);
                    }
                }
                catch
                {
                    // On any failure after the extract, the work file is deleted. IO and
                    // permission errors during that delete are ignored, so the original exception
                    // is the one rethrown.
                    try { File.Delete(work); } catch (IOException) { } catch (UnauthorizedAccessException) { }
                    throw;
                }
            }
        }

        // AddImages / InsertImages から（at は InsertImages のときだけ）。
        private IReadOnlyList<PdfPage> AddImagesCore(int? at, IEnumerable<string> fileNames, PdfImageOptions? options)
        {
            mDocument.ThrowIfClosed();
            PdfImageOptions o = options ?? new PdfImageOptions();
            // 指定の組み立てと点検。
            JsonArgs args = ImageArgs(new JsonArgs(), fileNames, o);
            if (at != null)
            {
                int n = Count;
                // Same bound as Import: 0 to Count inclusive, where Count appends.
                if (at.Value < 0 || at.Value > n) throw PdfException.Create(PdfErrorCode.IndexOutOfRange, string.Format("（ページは {0} 枚）指定された値 [{1}]", n, at.Value), mDocument.FileName);
                args.Add("at", at.Value);
            }
            lock (mOpLock)
            {
                // The image command runs under mOpLock, and its reply is applied like any other
                // change.
                Dictionary<string, object?> r = mDocument.CallDoc("pages_add_images", args, o.Progress, o.CancellationToken);
                mDocument.ApplyPageReply(r);
                return PagesOf(r);
            }
        }

        // 指定の組み立てと点検。
        internal static JsonArgs ImageArgs(JsonArgs args, IEnumerable<string> fileNames, PdfImageOptions options)
        {
            if (fileNames == null) throw PdfException.Create(PdfErrorCode.InvalidArgument, "fileNames が null です。");
            // Quality must be within 0 to 100. For example, 101 or -1 throws InvalidArgument
            // before any path is resolved.
            if (options.JpegQuality < 0 || options.JpegQuality > 100) throw PdfException.Create(PdfErrorCode.InvalidArgument, "JPEG の品質は 0〜100 で指定してください。指定された値 [" + options.JpegQuality + "]");
            List<string> paths = new List<string>();
            foreach (string f in fileNames)
            {
                // Each name is resolved to a full path. An empty name throws from FullPath with
                // the given message.
                paths.Add(PdfSession.FullPath(f, "画像のファイルの名前がありません。"));
            }
            // An empty sequence is rejected only after every name has been resolved.
            if (paths.Count == 0) throw PdfException.Create(PdfErrorCode.InvalidArgument, "（画像のファイルがありません）");
            return args.Add("paths", paths).Add("gray", options.GrayScale).Add("jpeg_quality", options.JpegQuality);
        }

        // 返答の ids → この文書の PdfPage（いまの並びの順）。
        private IReadOnlyList<PdfPage> PagesOf(Dictionary<string, object?> r)
        {
            // A set gives constant-time membership tests while the current list is scanned.
            HashSet<long> ids = new HashSet<long>();
            foreach (object? value in Json.List(r, "ids"))
            {
                // Ids arrive as JSON numbers, are read as double and truncated to long to match
                // PdfPage.Id.
                ids.Add((long)Json.Double(value));
            }
            List<PdfPage> pages = new List<PdfPage>();
            lock (mSync)
            {
                // The result follows the current document order, not the order of ids in the
                // reply. Ids not found in the list are left out.
                foreach (PdfPage p in mPages)
                {
                    if (ids.Contains(p.Id)) pages.Add(p);
                }
            }
            return pages;
        }

        // id からページを探す。
        internal PdfPage? FindById(long id)
        {
            lock (mSync)
            {
                // A linear scan under mSync. It returns null when no page has the id, for example
                // after a removal.
                foreach (PdfPage page in mPages)
                {
                    if (page.Id == id) return page;
                }
                return null;
            }
        }

        // コアの応答（pages）から並びを組み直す。
        internal void Apply(List<object?> pages)
        {
            lock (mSync)
            {
                // Maps existing objects by id. Each one matched is removed, so what remains at the
                // end is exactly the pages missing from the new list.
                Dictionary<long, PdfPage> old = new Dictionary<long, PdfPage>();
                foreach (PdfPage page in mPages) { old[page.Id] = page; }
                List<PdfPage> next = new List<PdfPage>(pages.Count);
                foreach (object? value in pages)
                {
                    List<object?>? p = value as List<object?>;
                    // Each row must be a list of at least four items: width, height, rotation,
                    // then id. Anything shorter throws Internal and leaves mPages unchanged.
                    if (p == null || p.Count < 4) throw PdfException.Create(PdfErrorCode.Internal, "コアの応答のページの並びが正しくありません。");
                    long id = (long)Json.Double(p[3]);
                    double width = Json.Double(p[0]);
                    double height = Json.Double(p[1]);
                    // Rotation is truncated from the JSON double to int.
                    int rotation = (int)Json.Double(p[2]);
                    if (old.TryGetValue(id, out PdfPage? page))
                    {
                        old.Remove(id);
                        // The position given is next.Count before Add, which is the row's place in
                        // the new list. For example, with old [A, B, C] and reply rows [C, A], C
                        // gets 0, A gets 1, and B is left in old.
                        page.Update(next.Count, width, height, rotation);
                    }
                    else
                    {
                        page = new PdfPage(mDocument, id, next.Count, width, height, rotation);
                    }
                    next.Add(page);
                }
                // Every object not matched in the reply is detached, so held references to it
                // start throwing.
                foreach (PdfPage gone in old.Values)
                {
                    gone.Detach();
                }
                // The whole list is replaced at the end. Snapshots copied earlier keep the old
                // list.
                mPages = next;
            }
        }

        private void CheckOwn(PdfPage page)
        {
            // Compares document references, not file names, so the same file opened twice counts
            // as two documents.
            if (!ReferenceEquals(page.Document, mDocument)) throw PdfException.Create(PdfErrorCode.InvalidOperation, "ほかの文書のページです。", mDocument.FileName);
        }

        private void CheckIndex(int index, int count)
        {
            // Valid indexes run from 0 to count - 1. For example, with 3 pages, 3 throws
            // IndexOutOfRange with the count in the message.
            if (index < 0 || index >= count) throw PdfException.Create(PdfErrorCode.IndexOutOfRange, string.Format("（ページは {0} 枚）指定された値 [{1}]", count, index), mDocument.FileName);
        }
    }
}
