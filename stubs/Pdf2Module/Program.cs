// Stand-in for the PDF core (BelvoRo.Pdf2.Module.exe), the child process that BelvoRo.Pdf2's ChildProcessCore
// starts. It speaks the same JSON-lines protocol on standard input and output, for the commands the project
// reaches, and does the work with PDFium (and qpdf for the document information dictionary).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Web.Script.Serialization;

namespace BelvoRo.Pdf2.Module
{
    /// <summary>要求を 1 行ずつ読み、同じ番号で答える。</summary>
    internal static class Program
    {
        private static readonly JavaScriptSerializer sJson = new JavaScriptSerializer { MaxJsonLength = int.MaxValue, RecursionLimit = 1000 };
        private static readonly object sWriteLock = new object();
        private static TextWriter sOut;

        private static readonly object sQueueLock = new object();
        private static readonly Queue<Dictionary<string, object>> sQueue = new Queue<Dictionary<string, object>>();
        private static bool sInputEnded;

        /// <summary>いま処理している要求の番号と、取り消しを頼まれた番号。</summary>
        private static long sCurrent;
        private static long sCancelTarget = -1;

        private static int Main(string[] args)
        {
            sOut = new StreamWriter(Console.OpenStandardOutput(), new UTF8Encoding(false)) { NewLine = "\n", AutoFlush = true };
            var input = new StreamReader(Console.OpenStandardInput(), new UTF8Encoding(false));
            new Thread(() => ReadInput(input)) { IsBackground = true, Name = "input" }.Start();

            var core = new Core();
            while (true)
            {
                Dictionary<string, object> request;
                lock (sQueueLock)
                {
                    while (sQueue.Count == 0 && !sInputEnded) Monitor.Wait(sQueueLock);
                    if (sQueue.Count == 0) break;
                    request = sQueue.Dequeue();
                }
                string cmd = Args.String(request, "cmd");
                if (cmd == "exit") break;
                long id = Args.Long(request, "id", 0);
                Interlocked.Exchange(ref sCurrent, id);
                try
                {
                    object result = core.Call(cmd, request);
                    Send(new Dictionary<string, object> { { "id", id }, { "ok", true }, { "result", result } });
                }
                catch (Exception error)
                {
                    Send(Failure(id, error));
                }
                finally
                {
                    Interlocked.Exchange(ref sCurrent, 0);
                }
            }
            core.Dispose();
            return 0;
        }

        /// <summary>取り消しだけは処理中にも受け付けるので、読むのは別のスレッド。</summary>
        private static void ReadInput(TextReader input)
        {
            try
            {
                string line;
                while ((line = input.ReadLine()) != null)
                {
                    if (line.Trim().Length == 0) continue;
                    Dictionary<string, object> request;
                    try
                    {
                        request = sJson.DeserializeObject(line) as Dictionary<string, object>;
                        if (request == null) throw new FormatException("オブジェクトではありません。");
                    }
                    catch (Exception error)
                    {
                        // A line that cannot be read belongs to no call, so the reply has a null id.
                        Send(Failure(null, new CoreException(PdfErrorCode.InvalidArgument, "要求を読めません：" + error.Message)));
                        continue;
                    }
                    if (Args.String(request, "cmd") == "cancel")
                    {
                        Interlocked.Exchange(ref sCancelTarget, Args.Long(request, "target", -1));
                        continue;
                    }
                    lock (sQueueLock)
                    {
                        sQueue.Enqueue(request);
                        Monitor.PulseAll(sQueueLock);
                    }
                }
            }
            finally
            {
                lock (sQueueLock)
                {
                    sInputEnded = true;
                    Monitor.PulseAll(sQueueLock);
                }
            }
        }

        public static string Version
        {
            get
            {
                Version version = Assembly.GetExecutingAssembly().GetName().Version;
                return string.Format("{0}.{1}.{2}", version.Major, version.Minor, version.Build);
            }
        }

        /// <summary>取り消しを頼まれていたら、取り消しの失敗にする。長い処理の区切りごとに呼ぶ。</summary>
        public static void ThrowIfCanceled()
        {
            long current = Interlocked.Read(ref sCurrent);
            if (current != 0 && Interlocked.Read(ref sCancelTarget) == current)
            {
                throw new CoreException(PdfErrorCode.Canceled, "取り消されました。");
            }
        }

        public static void Progress(long done, long total)
        {
            Send(new Dictionary<string, object> { { "id", Interlocked.Read(ref sCurrent) }, { "progress", new Dictionary<string, object> { { "done", done }, { "total", total } } } });
        }

        /// <summary>保存で一時ファイルに書いているあいだの知らせ。</summary>
        public static void TempFile(string path)
        {
            Send(new Dictionary<string, object> { { "id", Interlocked.Read(ref sCurrent) }, { "event", new Dictionary<string, object> { { "temp", path } } } });
        }

        private static Dictionary<string, object> Failure(long? id, Exception error)
        {
            var core = error as CoreException;
            var node = new Dictionary<string, object>
            {
                { "code", (int)(core != null ? core.Code : Code(error)) },
                { "message", error.Message },
            };
            if (core != null && core.File != null) node["file"] = core.File;
            if (core != null && core.Page != null) node["page"] = core.Page.Value;
            return new Dictionary<string, object> { { "id", id }, { "ok", false }, { "error", node } };
        }

        private static PdfErrorCode Code(Exception error)
        {
            if (error is FileNotFoundException || error is DirectoryNotFoundException) return PdfErrorCode.FileNotFound;
            if (error is UnauthorizedAccessException) return PdfErrorCode.FileAccessDenied;
            if (error is IOException) return PdfErrorCode.FileLocked;
            return PdfErrorCode.Internal;
        }

        private static void Send(Dictionary<string, object> message)
        {
            string line = sJson.Serialize(message);
            lock (sWriteLock)
            {
                sOut.Write(line);
                sOut.Write('\n');
            }
        }
    }

    /// <summary>番号つきの失敗。番号は PdfErrorCode のまま応答に載る。</summary>
    internal sealed class CoreException : Exception
    {
        public CoreException(PdfErrorCode code, string message, string file = null, int? page = null)
            : base(message)
        {
            Code = code;
            File = file;
            Page = page;
        }

        public PdfErrorCode Code { get; }
        public string File { get; }
        public int? Page { get; }
    }

    /// <summary>要求の値の読み方（数は int・long・decimal のどれでも来る）。</summary>
    internal static class Args
    {
        public static string String(Dictionary<string, object> node, string key)
        {
            object value;
            return node != null && node.TryGetValue(key, out value) ? value as string : null;
        }

        public static long Long(Dictionary<string, object> node, string key, long fallback)
        {
            object value;
            if (node == null || !node.TryGetValue(key, out value) || value == null || value is string || value is bool) return fallback;
            return Convert.ToInt64(value);
        }

        public static double Double(object value)
        {
            return value == null ? 0 : Convert.ToDouble(value, System.Globalization.CultureInfo.InvariantCulture);
        }

        public static double Double(Dictionary<string, object> node, string key, double fallback)
        {
            object value;
            return node != null && node.TryGetValue(key, out value) && value != null && !(value is string) ? Double(value) : fallback;
        }

        public static bool Bool(Dictionary<string, object> node, string key, bool fallback = false)
        {
            object value;
            return node != null && node.TryGetValue(key, out value) && value is bool ? (bool)value : fallback;
        }

        public static Dictionary<string, object> Dict(Dictionary<string, object> node, string key)
        {
            object value;
            return node != null && node.TryGetValue(key, out value) ? value as Dictionary<string, object> : null;
        }

        /// <summary>配列。無いときは null。</summary>
        public static List<object> List(Dictionary<string, object> node, string key)
        {
            object value;
            if (node == null || !node.TryGetValue(key, out value) || !(value is IEnumerable) || value is string) return null;
            var list = new List<object>();
            foreach (object item in (IEnumerable)value) list.Add(item);
            return list;
        }

        public static string Required(Dictionary<string, object> node, string key)
        {
            string value = String(node, key);
            if (string.IsNullOrEmpty(value)) throw new CoreException(PdfErrorCode.InvalidArgument, key + " がありません。");
            return value;
        }
    }
}
