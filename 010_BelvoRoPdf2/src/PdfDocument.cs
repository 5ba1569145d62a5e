/*
 * Represents one document held by a PdfSession, which knows it by mDocId. The constructor caches
 * what the reply holds: file info, attributes, security, pages and warnings. Later commands go
 * through CallDoc, which refuses to work once the document is closed and adds the document id to
 * every call. Reply handlers fold the returned modified flag and warnings back in under mSync.
 * Close clears mOpen first, then sends the close command, detaches from the session and, when it
 * owns the session, disposes it. The finalizer reaches the session only if Close never ran.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using Json = BelvoRo.Pdf2.Core.Json;
using JsonArgs = BelvoRo.Pdf2.Core.JsonArgs;

namespace BelvoRo.Pdf2
{
    public sealed class PdfDocument : IDisposable
    {
        private readonly PdfSession mSession;
        /// <summary>
        /// True when a static factory made a private session for this document alone. Such a
        /// session is disposed on Close and is hidden by the Session and Key properties.
        /// </summary>
        private readonly bool mOwnsSession;
        private readonly long mDocId;
        private readonly string mKey;
        private readonly string mFileName;
        private readonly PdfOpenMode mMode;
        private readonly object mSync = new object();
        private readonly PdfDocumentInfo mInfo;
        private readonly PdfDocumentAttributes mAttributes;
        private readonly PdfSecurity mSecurity;
        private readonly PdfPageCollection mPages;
        private readonly List<PdfWarning> mWarnings;
        /// <summary>
        /// Volatile so that ThrowIfClosed on any thread sees a close without taking mSync. Close
        /// clears it under mSync, so only one caller gets past the check there.
        /// </summary>
        private volatile bool mOpen = true;
        /// <summary>
        /// Guarded by mSync. It is not tracked locally: after every save, page change or attribute
        /// change it is replaced by the flag the core reports.
        /// </summary>
        private bool mModified;

        internal PdfDocument(PdfSession session, bool ownsSession, string key, string fileName,
                             PdfOpenMode mode, Dictionary<string, object> result)
        {
            mSession = session;
            mOwnsSession = ownsSession;
            mKey = key;
            mFileName = fileName;
            mMode = mode;
            mDocId = Json.Long(result, "doc");
            mInfo = new PdfDocumentInfo(Json.Dict(result, "info"));
            // The parts receive this instance rather than the id, so their own commands also pass
            // through CallDoc and its closed check.
            mAttributes = new PdfDocumentAttributes(this, Json.List(result, "attributes"));
            mSecurity = new PdfSecurity(this, Json.Dict(result, "security"));
            mWarnings = PdfWarning.FromReply(result);
            mPages = new PdfPageCollection(this, Json.List(result, "pages"));
        }

        /// <summary>
        /// Runs only if neither Close nor MarkClosedByCore suppressed finalization. Exceptions are
        /// swallowed because an exception escaping a finalizer ends the process.
        /// </summary>
        ~PdfDocument()
        {
            if (!mOpen)
            {
                return;
            }

            try
            {
                mSession.FinalizeDocument(mDocId, mOwnsSession);
            }
            catch
            {
            }
        }

        public static PdfDocument Open(string fileName, PdfOpenMode mode,
                                       PdfOpenOptions openOptions = null, PdfOptions options = null)
        {
            // Each call makes a fresh session. If opening throws, nothing else holds this session,
            // so it is disposed here before the error is rethrown.
            var session = new PdfSession(options, true);
            try
            {
                return session.OpenCore(fileName, mode, openOptions, null, true);
            }
            catch
            {
                session.Dispose();
                throw;
            }
        }

        public static PdfDocument Create(string fileName, PdfOptions options = null)
        {
            // Same pattern as Open: the session is disposed only on failure, and on success it
            // stays alive for the returned document.
            var session = new PdfSession(options, true);
            try
            {
                return session.CreateCore(fileName, null, true);
            }
            catch
            {
                session.Dispose();
                throw;
            }
        }

        public static PdfSaveResult CreateFromImages(string fileName,
                                                     IEnumerable<string> imageFileNames,
                                                     PdfImageOptions imageOptions = null,
                                                     PdfSaveOptions saveOptions = null,
                                                     PdfOptions options = null)
        {
            // The session lives only for this one call, and the using block disposes it whether or
            // not the call throws.
            using (var session = new PdfSession(options, true))
            {
                return session.CreateFromImages(fileName, imageFileNames, imageOptions, saveOptions);
            }
        }

        public string FileName
        {
            get { return mFileName; }
        }

        public PdfOpenMode Mode
        {
            get { return mMode; }
        }

        public bool IsOpen
        {
            get { return mOpen; }
        }

        public bool IsModified
        {
            get
            {
                lock (mSync)
                {
                    return mModified;
                }
            }
        }

        public PdfSession Session
        {
            // Returns null for a document with its own session, so callers can neither reach nor
            // dispose that private session through it. Key follows the same rule.
            get { return mOwnsSession ? null : mSession; }
        }

        public string Key
        {
            get { return mOwnsSession ? null : mKey; }
        }

        public PdfDocumentInfo Info
        {
            get
            {
                ThrowIfClosed();
                return mInfo;
            }
        }

        public PdfDocumentAttributes Attributes
        {
            get
            {
                ThrowIfClosed();
                return mAttributes;
            }
        }

        public PdfSecurity Security
        {
            get
            {
                ThrowIfClosed();
                return mSecurity;
            }
        }

        public PdfPageCollection Pages
        {
            get
            {
                ThrowIfClosed();
                return mPages;
            }
        }

        public IReadOnlyList<PdfWarning> Warnings
        {
            get
            {
                ThrowIfClosed();
                lock (mSync)
                {
                    // Returns a copy taken under the lock, so warnings appended by later saves or
                    // page edits cannot change a list the caller is still reading.
                    return mWarnings.ToArray();
                }
            }
        }

        public PdfSaveResult Save(PdfSaveOptions options = null)
        {
            // A null options object means default save settings. The same object also supplies the
            // progress reporter and the cancellation token.
            options = options ?? new PdfSaveOptions();
            var result = CallDoc("save", SaveArgs(options), options.Progress, options.CancellationToken);
            return ApplySaveResult(result);
        }

        public PdfSaveResult SaveAs(string fileName, PdfSaveOptions options = null)
        {
            options = options ?? new PdfSaveOptions();
            if (string.IsNullOrEmpty(fileName))
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument, "書き出し先のファイルの名前がありません。");
            }

            string full;
            try
            {
                // A relative name is resolved against the current directory, so the core receives
                // an absolute path. The listed path errors become InvalidFileName, with the
                // original error kept as the inner exception.
                full = System.IO.Path.GetFullPath(fileName);
            }
            catch (Exception ex) when (ex is ArgumentException || ex is NotSupportedException
                || ex is System.IO.PathTooLongException)
            {
                throw PdfException.Create(PdfErrorCode.InvalidFileName, "指定された値 [" + fileName + "]", fileName, ex);
            }

            // Adds the target path and the overwrite flag to the same arguments Save uses.
            var args = SaveArgs(options).Add("path", full).Add("overwrite", options.Overwrite);
            var result = CallDoc("save_as", args, options.Progress, options.CancellationToken);
            return ApplySaveResult(result);
        }

        public IReadOnlyList<PdfPageText> ExtractText(IEnumerable<int> indexes,
                                                      PdfTextOptions options = null)
        {
            options = options ?? new PdfTextOptions();
            // PdfPageText turns the indexes and options into arguments, and the options are passed
            // again when the reply is parsed.
            var args = PdfPageText.Args(indexes, options);
            return PdfPageText.FromReply(CallDoc("text_extract", args, options.Progress, options.CancellationToken), options);
        }

        public IReadOnlyList<PdfRenderedPage> RenderPages(IEnumerable<int> indexes, string folder,
                                                          PdfRenderOptions options = null)
        {
            options = options ?? new PdfRenderOptions();
            var args = PdfRenderedPage.Args(indexes, folder, options);
            return PdfRenderedPage.FromReply(CallDoc("page_render", args, options.Progress, options.CancellationToken));
        }

        public PdfSaveResult Close(PdfCloseMode mode)
        {
            bool modified;
            // mOpen is checked and cleared under one lock, so a second or concurrent Close returns
            // NotWritten instead of sending close twice. The modified flag is captured at that
            // moment for the error rule below.
            lock (mSync)
            {
                if (!mOpen)
                {
                    return PdfSaveResult.NotWritten();
                }

                mOpen = false;
                modified = mModified;
            }

            PdfException error = null;
            var result = PdfSaveResult.NotWritten();
            try
            {
                // A saving close uses default save settings. The call goes to mSession directly,
                // because CallDoc would now reject the document as closed.
                var args = mode == PdfCloseMode.Save ? SaveArgs(new PdfSaveOptions()).Add("save", true) : new JsonArgs();
                var reply = mSession.Call("close", args.Add("doc", mDocId).ToString(), null, CancellationToken.None);
                if (mode == PdfCloseMode.Save)
                {
                    result = ApplySaveResult(reply);
                }
            }
            catch (PdfException ex)
            {
                // These three codes are errors a close normally ignores.
                var tolerated = ex.Code == PdfErrorCode.DocumentClosed
                    || ex.Code == PdfErrorCode.ModuleCrashed
                    || ex.Code == PdfErrorCode.ModuleStalled;
                // They are still reported when a modified document fails with a crash or stall
                // during a saving close. For example, Save with modified true and ModuleCrashed
                // throws, while Discard with ModuleCrashed returns NotWritten.
                if (!tolerated || (mode == PdfCloseMode.Save && modified && ex.Code != PdfErrorCode.DocumentClosed))
                {
                    error = ex;
                }
            }
            finally
            {
                // Runs even when the close command failed. The session therefore always stops
                // tracking this document, an owned session is always released, and the finalizer
                // is cancelled.
                mSession.Remove(this);
                if (mOwnsSession)
                {
                    mSession.Dispose();
                }

                GC.SuppressFinalize(this);
            }

            if (error != null)
            {
                throw error;
            }

            return result;
        }

        public void Dispose()
        {
            try
            {
                // Dispose always discards unsaved changes. PdfException is swallowed so a using
                // block does not throw on exit, but other exception types still propagate.
                Close(PdfCloseMode.Discard);
            }
            catch (PdfException)
            {
            }
        }

        public override string ToString()
        {
            return string.Format("{0}（{1}・{2}）", mFileName,
                mMode == PdfOpenMode.Read ? "読み込み" : "書き込み", mOpen ? "開いている" : "閉じている");
        }

        internal string InternalKey
        {
            get { return mKey; }
        }

        internal long DocId
        {
            get { return mDocId; }
        }

        internal PdfPageCollection PagesCore
        {
            get { return mPages; }
        }

        internal string TempFolder
        {
            get { return mSession.Options.TempFolder; }
        }

        internal bool SharesCoreWith(PdfDocument other)
        {
            // True for the same session, or for two sessions whose cores report the same Domain
            // string, compared ordinally.
            return mSession == other.mSession
                || string.Equals(mSession.GetCore().Domain, other.mSession.GetCore().Domain, StringComparison.Ordinal);
        }

        internal void ApplyPageReply(Dictionary<string, object> r)
        {
            // Page data is applied outside mSync; only the modified flag and the warning list are
            // taken under this document's lock.
            mPages.Apply(Json.List(r, "pages"));
            var warnings = PdfWarning.FromReply(r);
            lock (mSync)
            {
                mModified = Json.Bool(r, "modified");
                mWarnings.AddRange(warnings);
            }
        }

        internal void AddWarnings(IEnumerable<PdfWarning> warnings)
        {
            lock (mSync)
            {
                mWarnings.AddRange(warnings);
            }
        }

        internal void ThrowIfClosed()
        {
            if (!mOpen)
            {
                throw PdfException.Create(PdfErrorCode.DocumentClosed, "指定された値 [" + mFileName + "]", mFileName);
            }
        }

        /// <summary>
        /// Every document command funnels through here: the closed check runs first, then the
        /// document id is added to the caller's arguments before they are serialized.
        /// </summary>
        internal Dictionary<string, object> CallDoc(string command, JsonArgs args, IProgress<PdfProgress> progress = null,
                                                    CancellationToken token = default(CancellationToken))
        {
            ThrowIfClosed();
            return mSession.Call(command, args.Add("doc", mDocId).ToString(), progress, token);
        }

        internal void SetModified(bool modified)
        {
            lock (mSync)
            {
                mModified = modified;
            }
        }

        internal JsonArgs SaveArgs(PdfSaveOptions options)
        {
            // Uses the session's temporary folder. SaveArgsFor is static, so save arguments can
            // also be built without an instance.
            return SaveArgsFor(options, mSession.Options.TempFolder);
        }

        internal static JsonArgs SaveArgsFor(PdfSaveOptions options, string tempFolder)
        {
            string mode;
            // Only three modes are accepted. Any other enum value, such as a cast integer, throws
            // InvalidArgument before anything is sent.
            switch (options.Mode)
            {
                case PdfSaveMode.Auto:
                    mode = "auto";
                    break;
                case PdfSaveMode.Rewrite:
                    mode = "rewrite";
                    break;
                case PdfSaveMode.Incremental:
                    mode = "incremental";
                    break;
                default:
                    throw PdfException.Create(PdfErrorCode.InvalidArgument, "保存の形が正しくありません。指定された値 [" + options.Mode + "]");
            }

            // Sends the current local time with its offset, next to the flag that says whether the
            // modification date should be updated.
            return new JsonArgs()
                .Add("save_mode", mode)
                .Add("update_modified_date", options.UpdateModifiedDate)
                .Add("now", DateTimeOffset.Now)
                .Add("temp_folder", tempFolder);
        }

        private PdfSaveResult ApplySaveResult(Dictionary<string, object> r)
        {
            var warnings = PdfWarning.FromReply(r);
            PdfSaveMode? used = null;
            // A reply mode other than rewrite or incremental, or no mode at all, leaves the used
            // mode as null.
            switch (Json.String(r, "save_mode"))
            {
                case "rewrite": used = PdfSaveMode.Rewrite; break;
                case "incremental": used = PdfSaveMode.Incremental; break;
            }

            lock (mSync)
            {
                mModified = Json.Bool(r, "modified");
                mWarnings.AddRange(warnings);
            }

            // Attributes and security are reloaded only when the reply includes them; otherwise
            // the cached copies stay as they were.
            if (r.ContainsKey("attributes"))
            {
                mAttributes.Reload(Json.List(r, "attributes"));
            }

            if (r.ContainsKey("security"))
            {
                mSecurity.Load(Json.Dict(r, "security"));
            }

            return new PdfSaveResult(Json.Bool(r, "written"), used, Json.Long(r, "size"), warnings);
        }

        /// <summary>
        /// Parses a save reply the same way as ApplySaveResult but changes no document state, so it
        /// works without an instance.
        /// </summary>
        internal static PdfSaveResult SaveResultOf(Dictionary<string, object> r)
        {
            PdfSaveMode? used = null;
            switch (Json.String(r, "save_mode"))
            {
                case "rewrite": used = PdfSaveMode.Rewrite; break;
                case "incremental": used = PdfSaveMode.Incremental; break;
            }

            return new PdfSaveResult(Json.Bool(r, "written"), used, Json.Long(r, "size"), PdfWarning.FromReply(r));
        }

        /// <summary>
        /// Marks the document closed without sending a close command. It also cancels the
        /// finalizer, so the finalizer will not call the session for this id later.
        /// </summary>
        internal void MarkClosedByCore()
        {
            mOpen = false;
            GC.SuppressFinalize(this);
        }
    }
}
