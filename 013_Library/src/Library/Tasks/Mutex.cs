/*
 * Provides a named lock that counts as held only while both a same-named System.Threading.Mutex
 * and a one-byte lock on a file in the temp folder are taken. WaitOne takes the system mutex first
 * and then tries the file lock. If the file lock fails, it releases the mutex, waits 10 ms and
 * retries until the timeout runs out. ReleaseMutex closes the lock file before releasing the
 * mutex, and Dispose releases only while mOwned is set.
 */
using System;
using System.IO;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;

namespace Library.Tasks
{
    /// <summary>
    /// 名前付きミューテックス（プロセス間で排他する）<br/>
    /// 同じプロセス内はシステムのミューテックスで、プロセス間は一時フォルダーのロックファイルで排他します。
    /// </summary>
    public class Mutex : IDisposable
    {
        private const int POLLING_INTERVAL = 10;
        private readonly System.Threading.Mutex mMutex;
        private readonly string mLockFileName;
        private FileStream mLockFile;
        private bool mOwned;

        public Mutex(string name)
        {
            mMutex = new System.Threading.Mutex(false, name);
            // Characters that paths forbid become underscores, so a name such as a\b gives the
            // file a_b.mutex; the system mutex keeps the name unchanged.
            mLockFileName = Path.Combine(Path.GetTempPath(), Regex.Replace(name, @"[\\/:*?""<>|]", "_") + ".mutex");
        }

        /// <summary>待たずに所有を試みる</summary>
        public bool WaitOneNonBlocking() => WaitOne(0);

        /// <summary>所有できるまで待つ</summary>
        public bool WaitOneBlocking() => WaitOne(Timeout.Infinite);

        /// <summary>指定時間（ミリ秒、-1 は無制限）まで所有を試みる</summary>
        public bool WaitOne(int millisecondsTimeout)
        {
            var sw = System.Diagnostics.Stopwatch.StartNew();
            while (true)
            {
                // Remaining wait time: with a timeout of 100 and 30 ms gone, the wait is 70. Once
                // time is up it is clamped to 0, so the mutex is still tried once without
                // blocking. A negative timeout waits forever.
                int rest = millisecondsTimeout < 0 ? Timeout.Infinite : Math.Max(0, millisecondsTimeout - (int)sw.ElapsedMilliseconds);
                bool acquired;
                try
                {
                    acquired = mMutex.WaitOne(rest);
                }
                catch (AbandonedMutexException)
                {
                    // An abandoned mutex is still handed to this thread, so it counts as acquired.
                    acquired = true;
                }
                if (!acquired) return false;
                if (LockFile())
                {
                    mOwned = true;
                    return true;
                }
                mMutex.ReleaseMutex();
                if (0 <= millisecondsTimeout && millisecondsTimeout <= sw.ElapsedMilliseconds) return false;
                Task.Delay(POLLING_INTERVAL).Wait();
            }
        }

        public void ReleaseMutex()
        {
            mOwned = false;
            mLockFile?.Dispose();
            mLockFile = null;
            mMutex.ReleaseMutex();
        }

        private bool LockFile()
        {
            FileStream stream = null;
            try
            {
                // Sharing lets every process open the file, so only the byte lock decides
                // ownership. An IOException from either the open or the lock means another holder.
                stream = new FileStream(mLockFileName, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite | FileShare.Delete);
                stream.Lock(0, 1);
                mLockFile = stream;
                return true;
            }
            catch (IOException)
            {
                stream?.Dispose();
                return false;
            }
        }

        public void Dispose()
        {
            if (mOwned)
            {
                ReleaseMutex();
            }
            mMutex.Dispose();
        }
    }
}
