/*
 * Groups documents under one options snapshot and one core that is created lazily, with each
 * document stored under a string key. Open and Create validate their input and resolve the full
 * path, then go through Register. Register reserves the key under the lock, runs the core call
 * outside it, and only then stores the finished document. Every core command goes through Call,
 * which creates the core on first use. When the core reports that it stalled or crashed, Call
 * drops it and marks each registered document closed, so the next call starts a fresh core.
 * Dispose disposes the documents first and then the core, while the finalizer only abandons the
 * core.
 */
using System;
using System.Collections.Generic;
using BelvoRo.Pdf2.Core;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 複数の文書をまとめて扱うための「束」。設定を複数の文書で共有でき、文書をキーで取り出せます。
    /// </summary>
    public sealed class PdfSession : IDisposable
    {
        /// <summary>
        /// 束を作ります。
        /// </summary>
        /// <param name="options">実行の設定。null のときは既定値です。</param>
        public PdfSession(PdfOptions options = null)
            : this(options, false)
        {
        }

        /// <summary>
        /// この束の実行の設定の写し。
        /// </summary>
        public PdfOptions Options { get { return mOptions; } }

        /// <summary>
        /// この束に入っている文書の辞書の写し（キーは文書のキーです）。
        /// </summary>
        public IReadOnlyDictionary<string, PdfDocument> Documents
        {
            get
            {
                // Copies under the lock, so callers can iterate while other threads open or close
                // documents. The copy keeps ordinal key comparison.
                lock (mSync) { return new Dictionary<string, PdfDocument>(mDocuments, StringComparer.Ordinal); }
            }
        }

        /// <summary>
        /// 文書を開きます。
        /// </summary>
        /// <param name="fileName">本文のファイルのパス。</param>
        /// <param name="mode">開き方。</param>
        /// <param name="openOptions">開き方の設定。null のときは既定値です。</param>
        /// <param name="key">この文書のキー（null にすると自動でほかと重ならない文字列が振られます。すでに使われているキーを指定すると例外）。</param>
        public PdfDocument Open(string fileName, PdfOpenMode mode,
            PdfOpenOptions openOptions = null, string key = null)
        {
            // ownsSession is false, so FinalizeDocument for a document opened here never abandons
            // the shared core.
            return OpenCore(fileName, mode, openOptions, key, false);
        }

        /// <summary>
        /// この束の実行の設定で、空の文書を新しく作ります。
        /// </summary>
        /// <param name="fileName">本文のファイルのパス。</param>
        /// <param name="key">この文書のキー。</param>
        public PdfDocument Create(string fileName, string key = null)
        {
            return CreateCore(fileName, key, false);
        }

        /// <summary>
        /// 画像を1枚ずつ PDF のページにして、新しい PDF を作ります。
        /// </summary>
        /// <param name="fileName">書き出す先のパス。</param>
        /// <param name="imageFileNames">ページにする画像のパス。</param>
        /// <param name="imageOptions">画像からページにするときの設定（null のときは既定値）。</param>
        /// <param name="saveOptions">保存するときの設定（null のときは既定値）。</param>
        public PdfSaveResult CreateFromImages(string fileName, IEnumerable<string> imageFileNames,
            PdfImageOptions imageOptions = null, PdfSaveOptions saveOptions = null)
        {
            imageOptions = imageOptions ?? new PdfImageOptions();
            saveOptions = saveOptions ?? new PdfSaveOptions();
            string path = FullPath(fileName, "書き出し先のファイルの名前がありません。");
            // Save arguments are built first, then path and overwrite are added, and ImageArgs
            // appends the image list. Progress and cancellation come from the image options, not
            // the save options.
            var args = PdfDocument.SaveArgsFor(saveOptions, mOptions.TempFolder)
                .Add("path", path)
                .Add("overwrite", saveOptions.Overwrite);
            PdfPageCollection.ImageArgs(args, imageFileNames, imageOptions);
            return PdfDocument.SaveResultOf(Call("create_from_images", args.ToString(),
                imageOptions.Progress, imageOptions.CancellationToken));
        }

        /// <summary>
        /// 字とその矩形の並びから、ページの文章を組み立てます。
        /// </summary>
        /// <param name="chars">字の並び。</param>
        /// <param name="options">文字起こしの設定。null のときは Ver2 の方式を使います。</param>
        public PdfPageText BuildText(IEnumerable<PdfTextChar> chars, PdfTextOptions options = null)
        {
            // A null options falls back to this fresh object set to Ver2, whereas a PdfTextOptions
            // the caller builds starts at Ver1.
            var result = new PdfTextOptions();
            result.Method = PdfTextMethod.Ver2;
            options = options ?? result;
            JsonArgs args = PdfPageText.BuildArgs(chars, options);
            // The reply carries a pages list like page extraction does, and only its first entry
            // is returned; an empty list makes the [0] index throw.
            return PdfPageText.FromReply(
                Call("text_build", args.ToString(), options.Progress, options.CancellationToken), options)[0];
        }

        /// <summary>
        /// この束にある文書をすべて同じ方法で閉じます。
        /// </summary>
        /// <param name="mode">閉じ方。</param>
        public void CloseAll(PdfCloseMode mode)
        {
            // Iterates a snapshot, so documents may leave the dictionary during the loop. After a
            // failed PdfException it keeps closing the rest, then rethrows only the first one;
            // other exception types escape at once and leave the remaining documents open.
            PdfException failure = null;
            foreach (PdfDocument doc in Snapshot())
            {
                try
                {
                    doc.Close(mode);
                }
                catch (PdfException ex)
                {
                    failure = failure ?? ex;
                }
            }
            if (failure != null) { throw failure; }
        }

        /// <summary>
        /// 束を終えます（この束に入っている文書もすべて終わります）。
        /// </summary>
        public void Dispose()
        {
            ICore core;
            lock (mSync)
            {
                // An already disposed session returns here, so a second Dispose does nothing.
                if (mDisposed) { return; }
            }
            // Documents are disposed outside the lock while mCore is still set.
            foreach (PdfDocument doc in Snapshot())
            {
                doc.Dispose();
            }
            lock (mSync)
            {
                // mDisposed is set only after the documents are disposed, and from then on
                // Register and GetCore throw. The core is detached under the lock and disposed
                // outside it.
                mDisposed = true;
                core = mCore;
                mCore = null;
            }
            if (core != null) { core.Dispose(); }
            GC.SuppressFinalize(this);
        }

        internal PdfSession(PdfOptions options, bool isPrivate)
        {
            // The caller's options are cloned, so later changes to their object do not reach this
            // session; the Options property returns this clone.
            mOptions = (options ?? new PdfOptions()).Clone();
            mPrivate = isPrivate;
        }

        ~PdfSession()
        {
            // The finalizer abandons the core instead of disposing it.
            ICore core = mCore;
            if (core != null) { core.Abandon(); }
        }

        /// <summary>1つの文書専用の束か。</summary>
        internal bool IsPrivate { get { return mPrivate; } }

        internal PdfDocument OpenCore(string fileName, PdfOpenMode mode, PdfOpenOptions openOptions, string key, bool ownsSession)
        {
            if (string.IsNullOrEmpty(fileName))
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument, "ファイルの名前がありません。");
            }
            // Only the two named modes pass; any other value cast to PdfOpenMode throws. A zero
            // wait is accepted, and only a negative one is rejected below.
            if (mode != PdfOpenMode.Read && mode != PdfOpenMode.ReadWrite)
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument,
                    "開き方が正しくありません。指定された値 [" + mode.ToString() + "]");
            }
            openOptions = openOptions ?? new PdfOpenOptions();
            if (openOptions.WaitMilliseconds < 0)
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument,
                    "待つ時間が負です。指定された値 [" + openOptions.WaitMilliseconds + "]");
            }
            string fullPath = FullPath(fileName, "ファイルの名前がありません。");
            // The delegate runs inside Register after the key is reserved, so k is the final key,
            // possibly one generated there.
            return Register(key, delegate(string k)
            {
                var args = new JsonArgs()
                    .Add("path", fullPath)
                    .Add("mode", mode == PdfOpenMode.Read ? "read" : "readwrite")
                    .Add("release", openOptions.ReleaseFile)
                    .Add("wait_ms", (long)openOptions.WaitMilliseconds)
                    .Add("password", openOptions.Password);
                AddAnnotOptions(args);
                Dictionary<string, object> r = Call("open", args.ToString(), openOptions.Progress, openOptions.CancellationToken);
                return new PdfDocument(this, ownsSession, k, fullPath, mode, r);
            });
        }

        internal PdfDocument CreateCore(string fileName, string key, bool ownsSession)
        {
            string fullPath = FullPath(fileName, "ファイルの名前がありません。");
            return Register(key, delegate(string k)
            {
                var args = new JsonArgs().Add("path", fullPath);
                AddAnnotOptions(args);
                Dictionary<string, object> r = Call("create", args.ToString(), null, System.Threading.CancellationToken.None);
                return new PdfDocument(this, ownsSession, k, fullPath, PdfOpenMode.ReadWrite, r);
            });
        }

        /// <summary>
        /// Blank folder entries are skipped and the rest are made absolute. font_folders is left
        /// out when none remain, while default_font and default_author are always added, even when
        /// null.
        /// </summary>
        private void AddAnnotOptions(JsonArgs args)
        {
            var folders = new List<string>();
            if (mOptions.FontFolders != null)
            {
                foreach (string folder in mOptions.FontFolders)
                {
                    if (!string.IsNullOrWhiteSpace(folder))
                    {
                        folders.Add(FullPath(folder, "書体のフォルダの名前がありません。"));
                    }
                }
            }
            if (folders.Count > 0) { args.Add("font_folders", folders); }
            args.Add("default_font", mOptions.DefaultFontName);
            args.Add("default_author", mOptions.DefaultAuthor);
        }

        /// <summary>
        /// Resolves relative names against the process's current directory through
        /// Path.GetFullPath.
        /// </summary>
        internal static string FullPath(string fileName, string emptyMessage)
        {
            if (string.IsNullOrEmpty(fileName))
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument, emptyMessage);
            }
            try
            {
                return System.IO.Path.GetFullPath(fileName);
            }
            catch (Exception ex) when (ex is ArgumentException || ex is NotSupportedException || ex is System.IO.PathTooLongException)
            {
                throw PdfException.Create(PdfErrorCode.InvalidFileName, "指定された値 [" + fileName + "]", fileName, ex);
            }
        }

        /// <summary>
        /// A key sits in mReserved while make runs, so two concurrent opens cannot claim it, and
        /// the lock is not held during the core call. A null key takes the smallest free decimal
        /// number: with "0" and "2" in use, null gives "1".
        /// </summary>
        private PdfDocument Register(string key, Func<string, PdfDocument> make)
        {
            lock (mSync)
            {
                ThrowIfDisposed();
                if (key == null)
                {
                    int n = 0;
                    while (mDocuments.ContainsKey(n.ToString()) || mReserved.Contains(n.ToString())) { n++; }
                    key = n.ToString();
                }
                else if (mDocuments.ContainsKey(key) || mReserved.Contains(key))
                {
                    throw PdfException.Create(PdfErrorCode.KeyInUse, "指定された値 [" + key + "]");
                }
                mReserved.Add(key);
            }
            try
            {
                PdfDocument doc = make(key);
                lock (mSync)
                {
                    // The document becomes visible only after make succeeds; if make throws, the
                    // finally block just frees the reservation.
                    mDocuments[key] = doc;
                }
                return doc;
            }
            finally
            {
                lock (mSync)
                {
                    mReserved.Remove(key);
                }
            }
        }

        internal Dictionary<string, object> Call(string command, string arguments, IProgress<PdfProgress> progress, System.Threading.CancellationToken token)
        {
            // The core is fetched under the lock, but the command runs outside it.
            ICore core = GetCore();
            try
            {
                return core.Call(command, arguments, progress, token);
            }
            catch (PdfException ex) when (ex.Code == PdfErrorCode.ModuleStalled || ex.Code == PdfErrorCode.ModuleCrashed)
            {
                // Only stall and crash codes reset the core; other PdfExceptions propagate
                // untouched. The original exception is rethrown after cleanup.
                OnCoreBroken(core);
                throw;
            }
        }

        internal ICore GetCore()
        {
            lock (mSync)
            {
                ThrowIfDisposed();
                if (mCore == null)
                {
                    // Created on first use, and again after OnCoreBroken has cleared it.
                    mCore = CoreFactory.Create(mOptions);
                }
                return mCore;
            }
        }

        private void OnCoreBroken(ICore core)
        {
            List<PdfDocument> docs;
            lock (mSync)
            {
                // If another thread has already replaced the broken core, this call does nothing,
                // so documents opened on the new core are not marked closed.
                if (!ReferenceEquals(mCore, core)) { return; }
                docs = new List<PdfDocument>(mDocuments.Values);
                mDocuments.Clear();
                mCore = null;
            }
            // Documents are marked closed and the old core disposed outside the lock, after the
            // dictionary was emptied and mCore cleared.
            foreach (PdfDocument doc in docs)
            {
                doc.MarkClosedByCore();
            }
            core.Dispose();
        }

        internal void Remove(PdfDocument doc)
        {
            lock (mSync)
            {
                PdfDocument found;
                // Removes the entry only when the one under that key is this very instance, so a
                // stale document cannot remove a newer one registered under the same key.
                if (doc.InternalKey != null && mDocuments.TryGetValue(doc.InternalKey, out found) && ReferenceEquals(found, doc))
                {
                    mDocuments.Remove(doc.InternalKey);
                }
            }
        }

        internal void FinalizeDocument(long docId, bool ownsSession)
        {
            // Does nothing once the core is gone. In-process hosting closes the document by id
            // through the core. Otherwise, only a document that owns its session abandons the
            // whole core, and a shared core is left untouched.
            ICore core = mCore;
            if (core == null) { return; }
            if (mOptions.Hosting == PdfHosting.InProcess)
            {
                core.Call("close", new JsonArgs().Add("doc", docId).ToString(), null, System.Threading.CancellationToken.None);
            }
            else if (ownsSession)
            {
                core.Abandon();
            }
        }

        private List<PdfDocument> Snapshot()
        {
            lock (mSync)
            {
                return new List<PdfDocument>(mDocuments.Values);
            }
        }

        private void ThrowIfDisposed()
        {
            if (mDisposed)
            {
                throw PdfException.Create(PdfErrorCode.InvalidOperation, "文書の束は閉じています。");
            }
        }

        private readonly object mSync = new object();
        private readonly Dictionary<string, PdfDocument> mDocuments = new Dictionary<string, PdfDocument>(StringComparer.Ordinal);
        private readonly HashSet<string> mReserved = new HashSet<string>(StringComparer.Ordinal);
        private readonly PdfOptions mOptions;
        private readonly bool mPrivate;
        private ICore mCore;
        private bool mDisposed;
    }
}
