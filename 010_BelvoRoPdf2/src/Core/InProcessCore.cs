/*
 * Loads the core DLL that matches the process bitness into this process and calls its exported
 * functions through delegates. Load resolves the path and loads each path only once per process.
 * The constructor then binds the four exports. Strings come back as a pointer and a length that
 * TakeString copies as UTF-8 and frees through pdf2_free. Call sends one JSON request and parses
 * the JSON reply through CoreReply. Progress and cancellation travel through a callback that the
 * native side calls.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;

namespace BelvoRo.Pdf2.Core
{
    /// <summary>
    /// 子プロセスを使わず、DLL を呼び出し元のプロセスへ読み込んで動かすコア。
    /// </summary>
    internal sealed class InProcessCore : ICore
    {
        internal const string DllNameX86 = "BelvoRo.Pdf2.Core.x86.dll";
        internal const string DllNameX64 = "BelvoRo.Pdf2.Core.x64.dll";

        [DllImport("kernel32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        private static extern IntPtr LoadLibraryExW(string fileName, IntPtr file, uint flags);

        [DllImport("kernel32.dll", CharSet = CharSet.Ansi, BestFitMapping = false, SetLastError = true)]
        private static extern IntPtr GetProcAddress(IntPtr module, string procName);

        /// <summary>
        /// 読み込んだ DLL を、パスごとに覚えておく。同じ DLL は二度読み込まない。
        /// </summary>
        private static readonly object sLoadLock = new object();
        /// <summary>
        /// Keyed by full path, ignoring case; entries are never removed, matching Dispose, which
        /// never frees the module.
        /// </summary>
        private static readonly Dictionary<string, IntPtr> sLoaded =
            new Dictionary<string, IntPtr>(StringComparer.OrdinalIgnoreCase);

        private readonly string mPath;
        private readonly GetBytesFunc mVersion;
        private readonly GetBytesFunc mLastError;
        private readonly FreeFunc mFree;
        private readonly CallFunc mCall;

        /// <summary>
        /// Every export is bound at once; any missing export throws CoreMismatch, so a core object
        /// always has all four.
        /// </summary>
        private InProcessCore(string path, IntPtr module)
        {
            mPath = path;
            mVersion = GetFunction<GetBytesFunc>(module, "pdf2_version");
            mLastError = GetFunction<GetBytesFunc>(module, "pdf2_last_error");
            mFree = GetFunction<FreeFunc>(module, "pdf2_free");
            mCall = GetFunction<CallFunc>(module, "pdf2_call");
        }

        /// <summary>
        /// 実行環境に合う方（x86 か x64）を選んで読み込む。
        /// </summary>
        public static InProcessCore Load(PdfOptions options)
        {
            string folder = options.ResolveModuleFolder();
            // IntPtr.Size is 8 in a 64-bit process, which picks the x64 DLL; otherwise the x86
            // DLL.
            string fileName = IntPtr.Size == 8 ? DllNameX64 : DllNameX86;
            string path = System.IO.Path.GetFullPath(System.IO.Path.Combine(folder, fileName));
            if (!System.IO.File.Exists(path))
            {
                throw PdfException.Create(PdfErrorCode.CoreMismatch,
                    string.Format("コアの DLL が見つかりません。指定された値 [{0}]", path), path);
            }

            IntPtr module;
            lock (sLoadLock)
            {
                if (!sLoaded.TryGetValue(path, out module))
                {
                    // With this flag and a full path, Windows looks for the DLL's own dependencies
                    // in the DLL's folder.
                    module = LoadLibraryExW(path, IntPtr.Zero, LOAD_WITH_ALTERED_SEARCH_PATH);
                    if (module == IntPtr.Zero)
                    {
                        int error = Marshal.GetLastWin32Error();
                        throw PdfException.Create(PdfErrorCode.CoreMismatch,
                            string.Format("コアの DLL を読み込めません（Windows のエラー {0}）。指定された値 [{1}]",
                                error, path), path);
                    }
                    // Stored only after a successful load, so a failed path is tried again on the
                    // next Load.
                    sLoaded.Add(path, module);
                }
            }
            return new InProcessCore(path, module);
        }

        public string Domain
        {
            // Upper-casing makes paths that differ only in case give the same domain, as they
            // share one loaded module.
            get { return "dll|" + mPath.ToUpperInvariant(); }
        }

        private const uint LOAD_WITH_ALTERED_SEARCH_PATH = 0x00000008;

        public string GetVersion()
        {
            IntPtr ptr;
            UIntPtr len;
            // A nonzero return code is turned into an exception carrying the DLL's last error
            // text.
            int rc = mVersion(out ptr, out len);
            if (rc != 0)
            {
                throw FromLastError(rc);
            }
            return TakeString(ptr, len);
        }

        public Dictionary<string, object> Call(string command, string arguments,
            IProgress<PdfProgress> progress, System.Threading.CancellationToken token)
        {
            if (token.IsCancellationRequested)
            {
                throw PdfException.Create(PdfErrorCode.Canceled, "取り消されました。");
            }

            // The id is always 0, since each native call returns its own reply directly.
            byte[] request = Encoding.UTF8.GetBytes(CoreReply.Request(0, command, arguments));

            // 進み具合の知らせ先は、取り消しの確かめにも使う。
            // 呼び出しの間は GC に回収されないように保つ。
            ProgressFunc callback = null;
            // The callback is created only when there is a progress target or a token that can be
            // cancelled; otherwise null is passed.
            if (progress != null || token.CanBeCanceled)
            {
                callback = (ctx, done, total) =>
                {
                    try
                    {
                        if (progress != null)
                        {
                            progress.Report(new PdfProgress((long)done, (long)total));
                        }
                    }
                    catch
                    {
                    }
                    // Returning 1 asks the native side to stop. A progress handler that throws is
                    // ignored, so cancellation is still checked.
                    return token.IsCancellationRequested ? 1 : 0;
                };
            }

            IntPtr resultPtr;
            UIntPtr resultLen;
            mCall(request, (UIntPtr)(ulong)request.Length, callback, IntPtr.Zero,
                out resultPtr, out resultLen);
            GC.KeepAlive(callback);

            // The returned buffer is copied and freed before parsing, so it is freed even when the
            // JSON cannot be read.
            string json = TakeString(resultPtr, resultLen);
            Dictionary<string, object> message;
            try
            {
                message = MiniJson.Parse(json) as Dictionary<string, object>;
            }
            catch (FormatException error)
            {
                throw PdfException.Create(PdfErrorCode.Internal, "コアの応答を読めません：" + error.Message);
            }
            if (message == null)
            {
                throw PdfException.Create(PdfErrorCode.Internal, "コアの応答がオブジェクトではありません。");
            }
            return CoreReply.Result(message);
        }

        public void Dispose()
        {
            // 読み込んだ DLL は、以後の呼び出しで同じ呼び出し口を使う決まりがあるので、
            // ここでは解放しない。アプリの終わりまで残す。
        }

        public void Abandon()
        {
            // 子プロセスがここにないので、やめる処理はなにもない。
        }

        private T GetFunction<T>(IntPtr module, string name) where T : class
        {
            IntPtr addr = GetProcAddress(module, name);
            if (addr == IntPtr.Zero)
            {
                throw PdfException.Create(PdfErrorCode.CoreMismatch,
                    string.Format("コアの DLL に関数 {0} がありません。指定された値 [{1}]", name, mPath), mPath);
            }
            return Marshal.GetDelegateForFunctionPointer(addr, typeof(T)) as T;
        }

        private string TakeString(IntPtr ptr, UIntPtr len)
        {
            if (ptr == IntPtr.Zero)
            {
                // A null pointer gives an empty string and nothing is freed; for a Call reply,
                // that empty string then fails to parse.
                return "";
            }
            try
            {
                // A length above int.MaxValue throws OverflowException; the finally block still
                // frees the buffer.
                int count = checked((int)len.ToUInt64());
                var buffer = new byte[count];
                Marshal.Copy(ptr, buffer, 0, count);
                return Encoding.UTF8.GetString(buffer);
            }
            finally
            {
                // The same pointer and length that the DLL returned are handed back to it.
                mFree(ptr, len);
            }
        }

        private PdfException FromLastError(int rc)
        {
            IntPtr ptr;
            UIntPtr len;
            // If fetching the last error itself fails, the text becomes "E-" followed by the code,
            // for example "E-3".
            string text = mLastError(out ptr, out len) == 0 ? TakeString(ptr, len) : "E-" + rc;
            // rc is cast to PdfErrorCode as it stands.
            return new PdfException((PdfErrorCode)rc, text, null, null, null, null);
        }

        [UnmanagedFunctionPointer(CallingConvention.Winapi)]
        private delegate int CallFunc(byte[] request, UIntPtr requestLength,
            ProgressFunc progress, IntPtr ctx, out IntPtr ptr, out UIntPtr len);

        [UnmanagedFunctionPointer(CallingConvention.Winapi)]
        private delegate void FreeFunc(IntPtr ptr, UIntPtr len);

        [UnmanagedFunctionPointer(CallingConvention.Winapi)]
        private delegate int GetBytesFunc(out IntPtr ptr, out UIntPtr len);

        [UnmanagedFunctionPointer(CallingConvention.Winapi)]
        private delegate int ProgressFunc(IntPtr ctx, ulong done, ulong total);
    }
}
