/*
 * Runs the module executable as a child process and exchanges one JSON object per line with it
 * over standard input and output. Start launches the exe with all three streams redirected. The
 * constructor tries to place the process in a job, logs each standard error line, and starts a
 * background thread that moves standard output lines into a queue. Call lets one caller in at a
 * time, writes a request with a fresh id, and WaitReply takes queued lines until the final reply
 * for that id arrives. Progress and event lines restart the stall timer. A crash or stall marks
 * the core broken so later calls fail, and Dispose asks the child to exit before killing it.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Threading;

namespace BelvoRo.Pdf2.Core
{
    /// <summary>
    /// BelvoRo.Pdf2.Module.exe を子プロセスとして動かし、標準入出力で要求と応答のやり取りをするコア。
    /// </summary>
    internal sealed class ChildProcessCore : ICore
    {
        /// <summary>
        /// File name that Start looks for inside the folder returned by ResolveModuleFolder.
        /// </summary>
        internal const string ExeName = "BelvoRo.Pdf2.Module.exe";

        /// <summary>
        /// 子プロセスに終了を頼んでから、終わるのを待つ長さ（ミリ秒）。
        /// </summary>
        private const int ExitWaitMilliseconds = 3000;

        private readonly PdfOptions mOptions;
        private readonly Process mProcess;
        private readonly string mPath;
        private readonly StreamWriter mInput;
        private readonly Thread mReader;
        /// <summary>
        /// Null when the process could not be put in a job, in which case Abandon kills the process
        /// directly instead.
        /// </summary>
        private readonly JobObject mJob;

        /// <summary>
        /// Guards mLines and mOutputEnded, which the reader thread and the waiting caller share;
        /// Monitor.Wait and PulseAll on this object wake TakeLine.
        /// </summary>
        private readonly object mQueueLock = new object();
        private readonly Queue<string> mLines = new Queue<string>();
        /// <summary>
        /// Set once, by the reader thread, when standard output reaches its end or reading fails;
        /// no line is queued after that.
        /// </summary>
        private bool mOutputEnded;

        /// <summary>
        /// Only one Call runs at a time, so WaitReply only ever waits for a single id.
        /// </summary>
        private readonly object mCallLock = new object();
        /// <summary>
        /// Kept separate from mCallLock because SendCancel must be able to write while Call holds
        /// mCallLock and waits for a reply.
        /// </summary>
        private readonly object mWriteLock = new object();
        /// <summary>
        /// Incremented under mCallLock, so the first request gets id 1; the exit message in Dispose
        /// uses id 0.
        /// </summary>
        private long mNextId;
        /// <summary>
        /// Volatile because OnCrashed and OnStalled set it, while SendCancel reads it on the
        /// token's callback thread.
        /// </summary>
        private volatile bool mBroken;
        private bool mDisposed;
        /// <summary>
        /// Cleared at the start of each Call and filled from an event's "temp" field; TempFileText
        /// reads it for error messages.
        /// </summary>
        private string mTempFile;

        /// <summary>
        /// 子プロセスごとに違う領域名を作るための番号。
        /// </summary>
        private static long sNextDomain;
        private readonly string mDomain;

        internal int ProcessId => mProcess.Id;

        internal bool HasExited => mProcess.HasExited;

        internal bool InJob => mJob != null;

        /// <summary>
        /// この子プロセスを動かす領域の名前。
        /// </summary>
        public string Domain => mDomain;

        private ChildProcessCore(PdfOptions options, Process process, string path)
        {
            // Gives "child|1", "child|2" and so on; Interlocked keeps the numbers unique when
            // cores start on several threads at once.
            mDomain = "child|" + Interlocked.Increment(ref sNextDomain);
            mOptions = options;
            mProcess = process;
            mPath = path;
            string note;
            // When assignment fails, the reason comes back in note and is only logged; the core
            // keeps working without a job.
            mJob = JobObject.TryAssign(process, out note);
            if (mJob == null)
            {
                options.WriteLog(note + "。");
            }

            // UTF-8 without a byte order mark and "\n" line ends, matching how the child reads
            // lines. AutoFlush is off because WriteLine flushes once after each whole line.
            mInput = new StreamWriter(
                process.StandardInput.BaseStream,
                new UTF8Encoding(false))
            {
                NewLine = "\n",
                AutoFlush = false,
            };

            // Standard error is read asynchronously and only logged, so its output never mixes
            // with the replies on standard output.
            process.ErrorDataReceived += OnErrorData;
            process.BeginErrorReadLine();

            // A background thread does not keep the host process alive, even if ReadLine is still
            // blocked.
            mReader = new Thread(ReadOutput)
            {
                IsBackground = true,
                Name = "BelvoRo.Pdf2 module reader",
            };
            mReader.Start();
        }

        /// <summary>
        /// 子プロセスを起動する。
        /// exe は、モジュールのフォルダにあるものを使う。
        /// </summary>
        public static ChildProcessCore Start(PdfOptions options)
        {
            // The exe path is made absolute; a missing file is reported as CoreMismatch, not as a
            // start failure.
            string exe = Path.GetFullPath(Path.Combine(options.ResolveModuleFolder(), ExeName));
            if (!File.Exists(exe))
            {
                throw PdfException.Create(PdfErrorCode.CoreMismatch,
                    string.Format("子プロセスの exe が見つかりません。指定された値 [{0}]", exe), exe);
            }

            // UseShellExecute must be false for the streams to be redirected.
            var startInfo = new ProcessStartInfo(exe)
            {
                UseShellExecute = false,
                CreateNoWindow = true,
                WorkingDirectory = Path.GetDirectoryName(exe),
                RedirectStandardInput = true,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
                StandardOutputEncoding = new UTF8Encoding(false),
                StandardErrorEncoding = new UTF8Encoding(false),
            };
            if (!string.IsNullOrEmpty(options.ModuleArguments))
            {
                startInfo.Arguments = options.ModuleArguments;
            }

            // Only a Win32Exception from Start is turned into ModuleStartFailed, and the Process
            // object is disposed first; other exceptions propagate unchanged.
            var process = new Process { StartInfo = startInfo };
            try
            {
                process.Start();
            }
            catch (System.ComponentModel.Win32Exception error)
            {
                process.Dispose();
                throw PdfException.Create(PdfErrorCode.ModuleStartFailed,
                    string.Format("（Windows のエラー {0}）指定された値 [{1}]",
                        error.NativeErrorCode, exe), exe, error);
            }

            options.WriteLog(string.Format("子プロセスを起動しました（プロセス {0}）。", process.Id));
            return new ChildProcessCore(options, process, exe);
        }

        public string GetVersion()
        {
            // No arguments and no cancellation; the reply must carry a string "version" field or
            // the call is treated as an internal error.
            var result = Call("version", null, null, CancellationToken.None);
            object version;
            if (!result.TryGetValue("version", out version) || !(version is string))
            {
                throw PdfException.Create(PdfErrorCode.Internal, "子プロセスの応答に版がありません。");
            }
            return (string)version;
        }

        public Dictionary<string, object> Call(string command, string arguments,
            IProgress<PdfProgress> progress, CancellationToken token)
        {
            lock (mCallLock)
            {
                ThrowIfUnusable();
                // A token cancelled before sending writes nothing and uses up no id.
                if (token.IsCancellationRequested)
                {
                    throw PdfException.Create(PdfErrorCode.Canceled, "取り消されました。");
                }

                long id = ++mNextId;
                // Clears the temp file left by an earlier call so it cannot show up in this call's
                // error text.
                mTempFile = null;
                try
                {
                    WriteLine(CoreReply.Request(id, command, arguments));
                }
                catch (IOException error)
                {
                    // A failed write means the pipe to the child is gone, so it is handled like a
                    // crash and the core becomes broken.
                    throw OnCrashed(error);
                }
                catch (ObjectDisposedException error)
                {
                    throw OnCrashed(error);
                }

                var registration = default(CancellationTokenRegistration);
                if (token.CanBeCanceled)
                {
                    // Cancelling only sends a cancel line for this id; WaitReply keeps waiting,
                    // and the child's final reply decides the result.
                    registration = token.Register(() => SendCancel(id));
                }
                try
                {
                    return WaitReply(id, progress);
                }
                finally
                {
                    // Disposing a default registration does nothing, so this is harmless when the
                    // token cannot be cancelled.
                    registration.Dispose();
                }
            }
        }

        /// <summary>
        /// この呼び出しへの応答が来るまで待つ。
        ///
        /// 無音の上限は、進み具合の知らせと保存中という知らせ（event）が届くたびに
        /// 測り直す。
        /// </summary>
        private Dictionary<string, object> WaitReply(long id, IProgress<PdfProgress> progress)
        {
            // The limit is at least one second; 0 or a negative setting becomes 1.
            int stallSeconds = Math.Max(1, mOptions.ModuleStallSeconds);
            var stallLimit = TimeSpan.FromSeconds(stallSeconds);
            var stall = Stopwatch.StartNew();

            TimeSpan remaining;
            string line;
            Dictionary<string, object> reply;
            while (true)
            {
                // Once the limit has passed, remaining is zero or negative; TakeLine then still
                // returns a line already queued but does not wait.
                remaining = stallLimit - stall.Elapsed;
                line = TakeLine(remaining);
                // A null line means either the output has ended with nothing left queued (a crash)
                // or the time ran out (a stall).
                if (line == null)
                {
                    if (IsOutputEnded())
                    {
                        throw OnCrashed(null);
                    }
                    throw OnStalled(stallSeconds);
                }

                try
                {
                    // Unreadable lines are logged and skipped without restarting the stall timer.
                    reply = MiniJson.Parse(line) as Dictionary<string, object>;
                }
                catch (FormatException error)
                {
                    mOptions.WriteLog("子プロセスの応答を読めないので捨てました：" + error.Message
                        + " [" + line + "]");
                    continue;
                }
                if (reply == null)
                {
                    mOptions.WriteLog("子プロセスの応答がオブジェクトではないので捨てました："
                        + "[" + line + "]");
                    continue;
                }

                object id_node;
                if (reply.TryGetValue("id", out id_node) && id_node == null)
                {
                    // どの呼び出しとも結び付かない失敗は、番号のない応答で返ってくる。
                    // 番号で捨てていると、子プロセスが生きている間は無音の上限まで
                    // 待つことになる。
                    return CoreReply.Result(reply);
                }
                // A reply with no id, a non-long id or another call's id is logged and skipped,
                // and the stall timer keeps running.
                if (!reply.TryGetValue("id", out id_node) || !(id_node is long) ||
                    (long)id_node != id)
                {
                    mOptions.WriteLog("番号の合わない応答を捨てました（待っている番号 "
                        + id + "）：[" + line + "]");
                    continue;
                }

                object evt;
                if (reply.TryGetValue("event", out evt))
                {
                    // 保存中もファイルへ書いている間は何も返せない。知らせが届けば
                    // このたびへの応答であり、無音の上限は起き直す。
                    stall.Restart();
                    // If several events carry "temp", the last one wins.
                    var eventData = evt as Dictionary<string, object>;
                    if (eventData != null)
                    {
                        object temp;
                        if (eventData.TryGetValue("temp", out temp))
                        {
                            mTempFile = temp as string;
                        }
                    }
                    continue;
                }

                object progress_node;
                // A line with the matching id and neither "event" nor "progress" is the final
                // reply.
                if (!reply.TryGetValue("progress", out progress_node))
                {
                    break;
                }

                stall.Restart();
                var progressData = progress_node as Dictionary<string, object>;
                // A done or total that is not a long is reported as 0. A handler that throws is
                // logged, so it cannot stop the call.
                if (progress != null && progressData != null)
                {
                    object done;
                    progressData.TryGetValue("done", out done);
                    object total;
                    progressData.TryGetValue("total", out total);
                    try
                    {
                        progress.Report(new PdfProgress(
                            done is long ? (long)done : 0L,
                            total is long ? (long)total : 0L));
                    }
                    catch (Exception error)
                    {
                        mOptions.WriteLog("進み具合の知らせ先で失敗しました：" + error.Message);
                    }
                }
            }
            // CoreReply.Result throws the error carried by the reply, or returns its result
            // object.
            return CoreReply.Result(reply);
        }

        public void Dispose()
        {
            // A second Dispose returns at once; mDisposed also makes Call and SendCancel refuse
            // further use.
            if (mDisposed)
            {
                return;
            }
            mDisposed = true;

            try
            {
                // Only a healthy, running child gets the polite exit message; a broken or finished
                // one is killed straight away.
                if (!mBroken && !mProcess.HasExited)
                {
                    try
                    {
                        WriteLine("{\"id\":0,\"cmd\":\"exit\"}");
                    }
                    catch (IOException)
                    {
                        // 終わらせようとしているだけなので、書けなくても構わない。
                    }
                    catch (ObjectDisposedException)
                    {
                    }

                    // The child gets ExitWaitMilliseconds (3000 ms) to finish after the exit
                    // message before it is killed.
                    if (!mProcess.WaitForExit(ExitWaitMilliseconds))
                    {
                        mOptions.WriteLog("子プロセスが終わらないので、強制終了します。");
                        KillQuietly();
                    }
                }
                else
                {
                    KillQuietly();
                }
            }
            catch (Exception error)
            {
                mOptions.WriteLog("子プロセスの後始末で失敗しました：" + error.Message);
            }
            finally
            {
                // The input stream, the job and the Process object are released even when the exit
                // steps above fail.
                try
                {
                    mInput.Dispose();
                }
                catch (Exception)
                {
                }
                if (mJob != null)
                {
                    mJob.Dispose();
                }
                mProcess.Dispose();
            }
        }

        /// <summary>
        /// When there is a job, only the job is disposed; without one, the process is killed if it
        /// is still running. Flags, streams and the Process object are left untouched, and every
        /// exception is swallowed.
        /// </summary>
        public void Abandon()
        {
            try
            {
                if (mJob != null)
                {
                    mJob.Dispose();
                }
                else if (!mProcess.HasExited)
                {
                    mProcess.Kill();
                }
            }
            catch
            {
            }
        }

        private void ThrowIfUnusable()
        {
            // Broken is checked first, so a core that crashed and was then disposed reports
            // ModuleCrashed.
            if (mBroken)
            {
                throw PdfException.Create(PdfErrorCode.ModuleCrashed, "子プロセスは終わっています。", mPath);
            }
            if (mDisposed)
            {
                throw PdfException.Create(PdfErrorCode.InvalidOperation, "子プロセスは終わらせました。");
            }
        }

        private void WriteLine(string line)
        {
            // 送信リクエストと取り消し要求は利用者スレッドと取り消し登録の
            // スレッドから同時に来る。バッファへの書き込みは一回の書き込みから
            // 何度も本体へ送るので、直列化しないと行が混じる。
            lock (mWriteLock)
            {
                mInput.Write(line);
                mInput.Write('\n');
                mInput.Flush();
            }
        }

        /// <summary>
        /// 取り消しは、子プロセスに頼む。
        /// </summary>
        private void SendCancel(long id)
        {
            try
            {
                // Any failure here is logged and never thrown, because this runs inside the
                // token's cancel callback.
                if (!mBroken && !mDisposed)
                {
                    WriteLine("{\"cmd\":\"cancel\",\"target\":" + id + "}");
                }
            }
            catch (Exception error)
            {
                mOptions.WriteLog("取り消しを送れませんでした：" + error.Message);
            }
        }

        /// <summary>
        /// 標準出力は読み切る。これをやめると、応答に大きなデータが乗ったときに
        /// パイプがあふれて子プロセスの方で止まってしまう。
        /// </summary>
        private void ReadOutput()
        {
            try
            {
                StreamReader reader = mProcess.StandardOutput;
                string line;
                // ReadLine returns null at end of stream. Each line is queued and every waiter is
                // woken.
                while ((line = reader.ReadLine()) != null)
                {
                    lock (mQueueLock)
                    {
                        mLines.Enqueue(line);
                        Monitor.PulseAll(mQueueLock);
                    }
                }
            }
            catch (Exception error)
            {
                mOptions.WriteLog("子プロセスの標準出力を読めなくなりました：" + error.Message);
            }
            finally
            {
                // Runs after a normal end and after a read error alike, so a caller blocked in
                // TakeLine always wakes up.
                lock (mQueueLock)
                {
                    mOutputEnded = true;
                    Monitor.PulseAll(mQueueLock);
                }
            }
        }

        /// <summary>
        /// 届いた行を一つ取り出す。上限までに届かないか、出力が終わっていれば <c>null</c>。
        /// </summary>
        private string TakeLine(TimeSpan timeout)
        {
            // The clock measures the whole wait, so each wake-up only waits for what is left. For
            // example, with a 30 s timeout and a wake-up at 10 s, the next wait is at most 20 s.
            var clock = Stopwatch.StartNew();
            lock (mQueueLock)
            {
                while (mLines.Count == 0 && !mOutputEnded)
                {
                    TimeSpan slept = clock.Elapsed;
                    TimeSpan rest = timeout - slept;
                    if (rest <= TimeSpan.Zero)
                    {
                        return null;
                    }
                    Monitor.Wait(mQueueLock, rest);
                }
                // A line still queued is returned even after the output has ended.
                return mLines.Count > 0 ? mLines.Dequeue() : null;
            }
        }

        private bool IsOutputEnded()
        {
            lock (mQueueLock)
            {
                // Counts as ended only once the queue is empty, so lines read before the end are
                // still handled before a crash is reported.
                return mOutputEnded && mLines.Count == 0;
            }
        }

        private void OnErrorData(object sender, DataReceivedEventArgs e)
        {
            // A null Data marks the end of standard error and is not logged.
            if (e.Data != null)
            {
                mOptions.WriteLog("[Module] " + e.Data);
            }
        }

        /// <summary>
        /// 子プロセスが黙って落ちたとき。
        /// </summary>
        private PdfException OnCrashed(Exception inner)
        {
            // この後の呼び出しは、もう使えないと分かるようにしておく。
            mBroken = true;

            // "不明" stays when the child does not exit within 3000 ms (it is then killed) or when
            // reading the code fails. Exit code 1 would show as "0x00000001".
            string exitCode = "不明";
            try
            {
                if (mProcess.WaitForExit(ExitWaitMilliseconds))
                {
                    exitCode = "0x" + mProcess.ExitCode.ToString("X8");
                }
                else
                {
                    KillQuietly();
                }
            }
            catch (Exception)
            {
            }

            // TempFileText is added to both the log line and the exception text.
            mOptions.WriteLog("子プロセスが異常終了しました（終了コード " + exitCode + "）。" + TempFileText());
            return PdfException.Create(PdfErrorCode.ModuleCrashed,
                "（終了コード " + exitCode + "）" + TempFileText(), mPath, inner);
        }

        /// <summary>
        /// 子プロセスが、決まった時間なにも返さなくなったとき。
        /// </summary>
        private PdfException OnStalled(int stallSeconds)
        {
            // A stall marks the core broken and kills the child before returning the ModuleStalled
            // exception, which the caller throws.
            mBroken = true;
            mOptions.WriteLog("子プロセスが " + stallSeconds
                + " 秒応答しないので、強制終了します。");
            KillQuietly();
            return PdfException.Create(PdfErrorCode.ModuleStalled,
                "（" + stallSeconds + " 秒、応答も進み具合も届きませんでした）" + TempFileText(), mPath);
        }

        /// <summary>
        /// 保存中に止まったとき、子プロセスが書いていた一時ファイルの名前を書き添える。
        /// </summary>
        private string TempFileText()
        {
            string temp = mTempFile;
            // Gives an empty string when no temp file was reported during this call.
            return temp == null ? "" : "保存の途中でした。一時ファイル [" + temp + "]";
        }

        private void KillQuietly()
        {
            try
            {
                // Kill is followed by a wait of up to 3000 ms; failures are only logged.
                if (!mProcess.HasExited)
                {
                    mProcess.Kill();
                    mProcess.WaitForExit(ExitWaitMilliseconds);
                }
            }
            catch (Exception error)
            {
                mOptions.WriteLog("子プロセスを強制終了できませんでした：" + error.Message);
            }
        }
    }
}
