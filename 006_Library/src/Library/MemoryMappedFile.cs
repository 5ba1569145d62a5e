/*
 * Lets several processes exchange UTF-8 string messages through one named 8 MiB shared-memory
 * block, with every access made under a named mutex derived from the block's name. The block
 * starts with the 16-byte GUID of the instance that wrote last, then an int32 write offset at byte
 * 16, then length-prefixed messages from byte 20. Write appends and stamps the caller's GUID; Read
 * returns nothing while that stamp is the caller's own. WriteAndRead and ReadAndWrite build a
 * request/reply exchange on this, and every failed mutex attempt retries after a 7–26 ms random
 * delay until an optional timeout.
 */
using System;
using System.Collections.Generic;
using System.IO.MemoryMappedFiles;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using Library.Tasks;
using System.Diagnostics;
using System.Linq;
using MutexN = Library.Tasks.Mutex;
using static Library.Standard;

namespace Library
{
	namespace IPC
	{
		/// <summary>
		/// 共有メモリの容量不足を表す例外です。
		/// </summary>
		public class OutOfMemoryException : Exception
		{
			/// <summary>
			/// Thrown by Write when a message's length prefix and bytes would reach the end of the
			/// 8 MiB block; inside Library.IPC this name hides System.OutOfMemoryException.
			/// </summary>
			public OutOfMemoryException(string message) : base(message) { }
		}

		/// <summary>
		/// タイムアウトを表す例外です。
		/// </summary>
		public class TimeoutException : Exception
		{
			/// <summary>
			/// Thrown when repeated mutex attempts or reply polling run past the timeout; inside
			/// Library.IPC this name hides System.TimeoutException.
			/// </summary>
			public TimeoutException(string message) : base(message) { }
		}

		/// <summary>
		/// キャンセルを表す例外です。
		/// </summary>
		public class CanceledException : Exception
		{
			/// <summary>
			/// Thrown only by ReadAndWrite, when its cancel callback returns true.
			/// </summary>
			public CanceledException(string message) : base(message) { }
		}

		/// <summary>
		/// メモリを複数プロセスで共有するクラスです。
		/// </summary>
		public class MemoryMappedFile : IDisposable
		{
			/// <summary>
			/// モジュール名です。
			/// </summary>
			private static readonly string ModuleName = "Library.IPC.MemoryMappedFile";
			/// <summary>
			/// ミューテックスのビジィ時に再取得を待機するミリ秒です。
			/// </summary>
			private static readonly int WaitRetryMutexMillisecond = 17;
			/// <summary>
			/// ミューテックスのビジィ時に再取得を待機するミリ秒のゆらぎ幅です。
			/// </summary>
			private static readonly int WaitRetryMutexFluctuatingRangeMillisecond = 10;
			/// <summary>
			/// 共有メモリのサイズ（バイト数）です。
			/// </summary>
			private static readonly int SharedMemoryBufferSize = 1024 * 1024 * 8;

			/// <summary>
			/// Bytes 0–15 hold the 16-byte GUID of the last writer, so the int32 write offset
			/// occupies bytes 16–19.
			/// </summary>
			private const int PositionOfWritePosition = 16;
			/// <summary>
			/// First message byte: 16 GUID bytes plus the 4-byte offset. A stored offset below
			/// this, such as 0 in a fresh block, is treated as this value by every reader and
			/// writer.
			/// </summary>
			private const int WritePositionInitialValue = 20;
			/// <summary>
			/// Ten seconds, used by the constructor and as every method's default timeout.
			/// </summary>
			private const int TimeoutMillisecond = 10000;

			/// <summary>
			/// ミューテックス名です。
			/// </summary>
			private readonly string mMutexName = ModuleName;
			/// <summary>
			/// 共有メモリ名です。
			/// </summary>
			private readonly string mSharedMemoryName = ModuleName;

			/// <summary>
			/// ミューテックスのビジィ時に再取得を待機するミリ秒のゆらぎを生成する乱数です。
			/// </summary>
			private readonly Random mRandom = new Random();

			/// <summary>
			/// GUIDです。
			/// </summary>
			private readonly Guid mGuid;
			/// <summary>
			/// GUIDのバイト配列です。
			/// </summary>
			private readonly byte[] mGuidBytes;

			/// <summary>
			/// 共有メモリです。
			/// </summary>
			private readonly global::System.IO.MemoryMappedFiles.MemoryMappedFile mSharedMemory = null;
			/// <summary>
			/// メモリアクセッサです。
			/// </summary>
			private readonly MemoryMappedViewAccessor mAccessor = null;

			/// <summary>
			/// 書き込み位置です。
			/// </summary>
			private int mWritePosition = -1;
			/// <summary>
			/// 読み込み位置です。
			/// </summary>
			private int mReadPosition = -1;

			/// <summary>
			/// Serializes use of mRandom, which System.Random does not make thread-safe by itself.
			/// </summary>
			private object mLock = new object();

			/// <summary>
			/// コンストラクタです。
			/// </summary>
			/// <param name="sharedMemoryName">共有メモリ名です。nullの場合は共有メモリ名はモジュール名を採用します。</param>
			/// <param name="id">ユニークな識別子です。nullまたは空白文字列の場合はIDの補完は出来ません。</param>
			public MemoryMappedFile(string sharedMemoryName = null, string id = null)
			{
				// A new GUID per instance rather than per process, so two instances in the same
				// process still see each other's messages as foreign.
				mGuid = Guid.NewGuid();
				mGuidBytes = mGuid.ToByteArray();

				// Whitespace-only names count as absent. Example: sharedMemoryName "App" and id
				// "7" give block "App.7" and mutex "App.7.mutex"; with both null they are the
				// module name and the module name plus ".mutex".
				if (!string.IsNullOrWhiteSpace(sharedMemoryName))
					mSharedMemoryName = sharedMemoryName;

				if (!string.IsNullOrWhiteSpace(id))
					mSharedMemoryName += "." + id;

				mMutexName = mSharedMemoryName + ".mutex";

				// The first process creates the 8 MiB mapping and later ones open the same one. A
				// new mapping is zero-filled, so its stored write position reads 0.
				// Named maps do not cross processes on Mono, so there the map lives in a file of the same name in the
				// temp folder, which every process opens alike.
				if (Environment.OSVersion.Platform == PlatformID.Win32NT)
					mSharedMemory = global::System.IO.MemoryMappedFiles.MemoryMappedFile.CreateOrOpen(mSharedMemoryName, SharedMemoryBufferSize);
				else
					mSharedMemory = global::System.IO.MemoryMappedFiles.MemoryMappedFile.CreateFromFile(global::System.IO.Path.Combine(global::System.IO.Path.GetTempPath(), mSharedMemoryName + ".map"), global::System.IO.FileMode.OpenOrCreate, null, SharedMemoryBufferSize);

				// One view over the whole block; every offset used below is relative to its start.
				mAccessor = mSharedMemory.CreateViewAccessor();

				// Initialize contends for the mutex, so the constructor itself can throw
				// TimeoutException after 10 s.
				Initialize(TimeoutMillisecond);
			}

			/// <summary>
			/// 書き込み位置を返します。
			/// </summary>
			public int WritePosition { get => mWritePosition; }

			/// <summary>
			/// 読み込み位置を返します。
			/// </summary>
			public int ReadPosition { get => mReadPosition; }

			/// <summary>
			/// ミューテックスのビジィ時に再取得をゆらぎのある待ち時間だけ遅延します。
			/// </summary>
			private void FluctuatingDelayForMutex()
			{
				// Random.Next excludes its upper bound, so this draws from 7 to 26 ms; the spread
				// keeps competing instances from retrying at the same moments.
				var milliseconds = LockExecute(mLock, () =>
				{
					return mRandom.Next(WaitRetryMutexMillisecond - WaitRetryMutexFluctuatingRangeMillisecond, WaitRetryMutexMillisecond + WaitRetryMutexFluctuatingRangeMillisecond);
				});

				// Blocks the calling thread, since every caller is a synchronous retry loop.
				Task.Delay(milliseconds).Wait();
			}

			/// <summary>
			/// 共有メモリのアクセスを初期化します。
			/// </summary>
			/// <param name="timeout">タイムアウトのミリ秒です。0以下を指定した場合はタイムアウトを無効化します。</param>
			/// <exception cref="TimeoutException">タイムアウトが発生しました。</exception>
			public void Initialize(int timeout = TimeoutMillisecond)
			{
				// The stopwatch is checked only after a failed mutex attempt, so a successful
				// attempt never times out, and a timeout of 0 or less retries forever.
				var sw = Stopwatch.StartNew();
				while (true)
				{
					// A new mutex object is made on each attempt. When WaitOneNonBlocking reports
					// failure, the using block ends and the loop delays and tries again.
					using (var mutex = new MutexN(mMutexName))
					{
						if (mutex.WaitOneNonBlocking())
						{
							// Only a stored offset below 20 is reset, so a block that already
							// holds messages is left intact. In that case mWritePosition keeps its
							// previous value, which is -1 for a new instance.
							if (WritePositionInitialValue > mAccessor.ReadInt32(PositionOfWritePosition))
							{
								mAccessor.Write(PositionOfWritePosition, WritePositionInitialValue);
								mWritePosition = WritePositionInitialValue;
							}
							break;
						}
					}

					if (0 < timeout && timeout < sw.ElapsedMilliseconds)
						throw new TimeoutException("タイムアウトが発生しました。");

					FluctuatingDelayForMutex();
				}
			}

			/// <summary>
			/// 共有メモリのアクセスを強制的に初期化します。
			/// </summary>
			/// <param name="timeout">タイムアウトのミリ秒です。0以下を指定した場合はタイムアウトを無効化します。</param>
			/// <exception cref="TimeoutException">タイムアウトが発生しました。</exception>
			public void ForceInitialization(int timeout = TimeoutMillisecond)
			{
				var sw = Stopwatch.StartNew();
				while (true)
				{
					using (var mutex = new MutexN(mMutexName))
					{
						if (mutex.WaitOneNonBlocking())
						{
							// Unlike Initialize, this resets the offset unconditionally and so
							// discards every message. The GUID stamp at bytes 0–15 is left as it
							// was.
							mAccessor.Write(PositionOfWritePosition, WritePositionInitialValue);
							mWritePosition = WritePositionInitialValue;
							break;
						}
					}

					if (0 < timeout && timeout < sw.ElapsedMilliseconds)
						throw new TimeoutException("タイムアウトが発生しました。");

					FluctuatingDelayForMutex();
				}
			}

			/// <summary>
			/// メッセージを書き込みます。
			/// </summary>
			/// <param name="messages">書き込むメッセージのシーケンスです。</param>
			/// <param name="timeout">タイムアウトのミリ秒です。0以下を指定した場合はタイムアウトを無効化します。</param>
			/// <returns>書き込み位置を取得します。</returns>
			/// <exception cref="OutOfMemoryException">メッセージの書き込みに失敗しました。</exception>
			/// <exception cref="TimeoutException">タイムアウトが発生しました。</exception>
			public int Write(IEnumerable<string> messages, int timeout = TimeoutMillisecond)
			{
				// Stays 0 when messages is empty, in which case Write returns 0 and changes
				// nothing.
				var writePosition = 0;

				var sw = Stopwatch.StartNew();
				while (true)
				{
					using (var mutex = new MutexN(mMutexName))
					{
						if (mutex.WaitOneNonBlocking())
						{
							// The sequence is enumerated while the mutex is held, so a lazy
							// sequence runs inside the lock and all of its messages land
							// contiguously.
							foreach (var message in messages)
							{
								// Re-read for each message so that the offset stored by the
								// previous iteration becomes the base for the next.
								writePosition = mAccessor.ReadInt32(PositionOfWritePosition);
								if (writePosition < WritePositionInitialValue)
									writePosition = WritePositionInitialValue;

								var bytes = Encoding.UTF8.GetBytes(message);

								// The 4-byte prefix plus the payload must end before 8 MiB.
								// Example: "hello" at offset 20 needs 20 + 4 + 5 = 29 < 8,388,608,
								// so length 5 goes at bytes 20–23, the text at 24–28, and the
								// offset becomes 29. When this check throws, the messages this
								// call already wrote stay written.
								if (SharedMemoryBufferSize <= writePosition + 4 + bytes.Length)
									throw new OutOfMemoryException("メッセージの書き込みに失敗しました。");

								mAccessor.Write(writePosition, bytes.Length);
								writePosition += 4;
								mAccessor.WriteArray(writePosition, bytes, 0, bytes.Length);
								writePosition += bytes.Length;

								// Stamping after each message marks this instance as the last
								// writer, so its own Read calls return nothing until another
								// instance writes.
								mAccessor.WriteArray(0, mGuidBytes, 0, mGuidBytes.Length);
								// Storing the new offset publishes the message, because readers
								// only look below this offset.
								mAccessor.Write(PositionOfWritePosition, writePosition);

								mWritePosition = writePosition;
							}
							break;
						}
					}

					if (0 < timeout && timeout < sw.ElapsedMilliseconds)
						throw new TimeoutException("タイムアウトが発生しました。");

					FluctuatingDelayForMutex();
				}

				return writePosition;
			}

			/// <summary>
			/// メッセージを書き込みます。
			/// </summary>
			/// <param name="message">書き込むメッセージです。</param>
			/// <returns>書き込み位置を取得します。</returns>
			/// <exception cref="OutOfMemoryException">メッセージの書き込みに失敗しました。</exception>
			/// <exception cref="TimeoutException">タイムアウトが発生しました。</exception>
			public int Write(string message)
			{
				// Uses the default timeout.
				return Write(new string[] { message });
			}

			/// <summary>
			/// 全てのメッセージを読み込みます。
			/// </summary>
			/// <param name="position">読み込みを開始する位置です。</param>
			/// <param name="clearAfterReadingAll">全てのメッセージを読み込んだ後に内容を消去します。</param>
			/// <param name="timeout">タイムアウトのミリ秒です。0以下を指定した場合はタイムアウトを無効化します。</param>
			/// <returns>メッセージのシーケンスを取得します。</returns>
			/// <exception cref="TimeoutException">タイムアウトが発生しました。</exception>
			public IEnumerable<string> Read(int position = WritePositionInitialValue, bool clearAfterReadingAll = true, int timeout = TimeoutMillisecond)
			{
				// Read is an iterator, so none of the body below, including the mutex and the
				// optional clear, runs until the result is enumerated; callers in this class force
				// that with ToArray.
				var values = new List<string>();

				var sw = Stopwatch.StartNew();
				while (true)
				{
					using (var mutex = new MutexN(mMutexName))
					{
						if (mutex.WaitOneNonBlocking())
						{
							var guidBytes = new byte[mGuidBytes.Length];
							mAccessor.ReadArray(0, guidBytes, 0, guidBytes.Length);

							// If this instance wrote last, the result is empty and nothing is read
							// or cleared.
							if (mGuidBytes.SequenceEqual(guidBytes))
								break;

							var writePosition = mAccessor.ReadInt32(PositionOfWritePosition);
							if (writePosition < WritePositionInitialValue)
								writePosition = WritePositionInitialValue;

							// position must be the start of a length prefix, normally 20 or an
							// offset returned by Write. Reading stops once it reaches the stored
							// write offset.
							var readPosition = position;
							while (readPosition < writePosition)
							{
								var size = mAccessor.ReadInt32(readPosition);

								var bytes = new byte[size];
								readPosition += 4;
								mAccessor.ReadArray(readPosition, bytes, 0, size);

								var message = Encoding.UTF8.GetString(bytes);

								readPosition += size;
								// Advanced per message, so after the walk it points just past the
								// last message read.
								mReadPosition = readPosition;

								values.Add(message);
							}

							// Only the write offset goes back to 20; the message bytes and the
							// GUID stamp stay, and the next Write overwrites them from byte 20.
							if (clearAfterReadingAll)
							{
								mAccessor.Write(PositionOfWritePosition, WritePositionInitialValue);
								mWritePosition = WritePositionInitialValue;
							}
							break;
						}
					}

					if (0 < timeout && timeout < sw.ElapsedMilliseconds)
						throw new TimeoutException("タイムアウトが発生しました。");

					FluctuatingDelayForMutex();
				}

				foreach (var value in values)
					yield return value;
			}

			/// <summary>
			/// メッセージを書き込んで読み込みます。
			/// </summary>
			/// <param name="message">書き込むメッセージです。</param>
			/// <param name="timeout">タイムアウトのミリ秒です。0以下を指定した場合はタイムアウトを無効化します。</param>
			/// <returns>メッセージを取得します。</returns>
			/// <exception cref="OutOfMemoryException">メッセージの書き込みに失敗しました。</exception>
			/// <exception cref="TimeoutException">タイムアウトが発生しました。</exception>
			public string WriteAndRead(string message, int timeout = TimeoutMillisecond)
			{
				// Write returns the offset just past this request, so the reads below only see
				// messages appended after it.
				var writePosition = Write(new string[] { message }, timeout);

				var sw = Stopwatch.StartNew();
				// Right after writing, the stamp is this instance's GUID, so Read stays empty
				// until another instance appends a reply and stamps its own GUID. The stopwatch
				// restarts here, so the whole call can take the Write timeout plus this loop's
				// timeout.
				var result = Read(writePosition, false, timeout).ToArray();
				while (0 == result.Length)
				{
					if (0 < timeout && timeout < sw.ElapsedMilliseconds)
						throw new TimeoutException("タイムアウトが発生しました。");

					FluctuatingDelayForMutex();
					result = Read(writePosition, false, timeout).ToArray();
				}

				// Once the reply arrives, the block is emptied of both the request and the reply.
				ForceInitialization(timeout);

				// Only the first message after the request is returned; any later ones are dropped
				// by the reset.
				return result[0];
			}

			/// <summary>
			/// メッセージを受信して送信するメソッドを実行して送信します。
			/// </summary>
			/// <param name="readAndWriteMethod">メッセージを受信して送信するメソッドです。</param>
			/// <param name="cancelMethod">処理をキャンセル可能なメソッドです。nullを指定した場合はキャンセルできません。</param>
			/// <param name="timeout">タイムアウトのミリ秒です。0以下を指定した場合はタイムアウトを無効化します。</param>
			/// <returns>書き込み位置を取得します。</returns>
			/// <exception cref="CanceledException">キャンセルされました。</exception>
			/// <exception cref="OutOfMemoryException">メッセージの書き込みに失敗しました。</exception>
			/// <exception cref="TimeoutException">タイムアウトが発生しました。</exception>
			public int ReadAndWrite(Func<string, string> readAndWriteMethod, Func<bool> cancelMethod = null, int timeout = TimeoutMillisecond)
			{
				// A null callback becomes one that never cancels.
				if (cancelMethod == null)
					cancelMethod = () => false;

				var sw = Stopwatch.StartNew();
				// Cancellation is checked before the first read and after each delay, not while a
				// Read is waiting for the mutex.
				if (cancelMethod())
					throw new CanceledException("キャンセルされました。");

				// Reads from byte 20 without clearing, so result[0] is the oldest message in the
				// block. The result is empty while this instance is the last writer.
				var result = Read(WritePositionInitialValue, false, timeout).ToArray();
				while (0 == result.Length)
				{
					if (0 < timeout && timeout < sw.ElapsedMilliseconds)
						throw new TimeoutException("タイムアウトが発生しました。");

					FluctuatingDelayForMutex();

					if (cancelMethod())
						throw new CanceledException("キャンセルされました。");

					result = Read(WritePositionInitialValue, false, timeout).ToArray();
				}

				// The reply is appended after the existing messages and stamped with this
				// instance's GUID, which is what a WriteAndRead caller polling past its request
				// picks up.
				var message = readAndWriteMethod(result[0]);

				// Returns the offset just past the reply.
				return Write(new string[] { message }, timeout);
			}

			#region IDisposable Support

			/// <summary>
			/// 破棄済みフラグです。
			/// </summary> 
			private bool disposed = false;

			/// <summary>
			/// 破棄処理の排他用オブジェクトです。
			/// </summary>
			private readonly object thisForLock = new object();

			/// <summary>
			/// オブジェクトを破棄し、確保中にロックされたリソースを解除します。
			/// </summary>
			public void Dispose()
			{
				// 同時に呼ばれた場合はロックして交互に実行する。
				lock (thisForLock)
				{
					// 二重に実行しない。
					if (disposed)
						return;

					// 非独立リソースと独立リソースの破棄処理メソッドを実行する。
					Dispose(true);
					// The finalizer is skipped because Dispose(true) has already released the view
					// and the mapping.
					GC.SuppressFinalize(this);

					// 破棄済みフラグを立てる。
					disposed = true;
				}
			}

			/// <summary>
			/// メモリアクセッサと共有メモリを破棄します。
			/// </summary>
			/// <param name="disposing">マネージ リソースを破棄する場合はtrueです。</param>
			protected virtual void Dispose(bool disposing)
			{
				// With disposing false, as from the finalizer, nothing is released here.
				if (disposing)
				{
					try
					{
						// The view is disposed before the mapping it was created from. Exceptions
						// are swallowed so that both disposals are attempted.
						mAccessor?.Dispose();
					}
					catch
					{
					}

					try
					{
						mSharedMemory?.Dispose();
					}
					catch
					{
					}
				}
			}

			/// <summary>
			/// デストラクタです。（C#のコンストラクタの逆で、インスタンス破棄)直前に実行 ⇒ ガベージコレクタが行う。　手動不可）
			/// 明示的に破棄処理(Dispose)を呼び出していない場合に、インスタンスが破棄される時に呼び出される。
			/// マネージ リソースの破棄処理は行わない。
			/// アンマネージ リソース破棄処理を記述する。
			/// このクラスに、アンマネージ リソースを解放する処理が無い場合は、
			/// 引数付き Dispose メソッドに、アンマネージ リソースを破棄する処理を実装している
			/// このデストラクタも実装する必要は無い。
			/// </summary>
			/// <remarks>
			/// ・デストラクタ（できれば実装したくない → GCが的確に行ってくれないときのため実装する。）
			///   ファイナライザというのは内部的な用語で、通称デストラクタと呼ばれているものです。
			///   まとめ：その1（ファイナライザ自動呼出し）
			///         アンマネージドリソースに対するクリーンアップ処理実装、時はファイナライザが必要です。
			///         ただし、ファイナライザの実装が必要ない場合は実装しないでください。
			///   まとめ：その2（ファイナライザ手動呼出し：本当にやっているかどうかチェック）
			///         ファイナライザは内部的に呼び出されるため、動作確認には別途手段が必要です。
			///         呼ばれていないと思って、高速処理のために、このメソッド内の処理を省略しても、
			///         実行時エンジンが、タイミングを見計らって、ファイナライザを実行している可能性があります。
			///         必ずファイナライザが実行されているかどうかはログ書いて確認してください。
			///         現時点では（.NET Framework 2.0, 3.0, 3.5, 4.5)、ファイナライザは非同期呼出になっています。
			///             とは言え、インスタンス開放（メモリ解放が目的）をしてもすぐには解放されるわけではなく、      
			///             ガベージ コレクションが行われたときにメモリが解放される以上は、たとえ、
			///             処理を省略しても、ファイナライザの実行 → メモリ領域解放は行われます。         
			///   ファイナライザの様なもの（注意点）：
			///         ・処理のタイミングが運任せ（ファイナライザは非同期呼出）
			///           スレッドでファイナライザの非同期呼び出し 
			///         ・ .NET Frameworkの本質：マネージドコードなり(C#, VB.NET, F#など)のメモリ管理を自動でしてくれる
			///                                  統合開発環境(内部でJITコンパイラとガベージコレクションが実装されている)。
			///         ・一瞬で抜けてしまい、GC回収対象から漏れて、そのメモリは放置され、その後二度と戻ってこない。
			///        ====> プログラム設計ミス、プログラムミス
			/// </remarks>
			~MemoryMappedFile()
			{
				// 開放されていない場合は破棄処理(Dispose:アンマネージ作成したメモリ領域の開放)を実行する。
				Dispose(false);
			}

			#endregion
		} // end class MemoryMappedFile
	} // end namespace IPC
} // end namespace Library
