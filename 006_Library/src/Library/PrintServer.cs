/*
 * Wraps the local print server and one print queue, chosen by exact full name, in order to list
 * that queue's print jobs. The constructor locates the queue at once and connects to the server
 * first when none is held. GetPrintJobInfos refreshes the queue and, in retry mode, rebuilds both
 * server and queue when the refresh throws. Lambdas given to Retry report failure by returning
 * false and keep the exception in retryEx. Each failure is then wrapped in a PrintException,
 * stored in LastException and thrown.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Printing;
using Library.Tasks;
using static Library.Standard;
using Mutex = Library.Tasks.Mutex;

namespace Library
{
	namespace Printing
	{
		public class PrintServer : IDisposable
		{
			public PrintServer(string printerName)
			{
				mPrinterName = printerName;

				// Throws PrintException when the server or the named queue cannot be obtained, so
				// a constructed instance holds a queue.
				GetPrintQueue();
			}

			/// <summary>
			/// Set just before each PrintException is thrown and never cleared, so it holds the
			/// most recent failure.
			/// </summary>
			public PrintException LastException { get; private set; } = null;

			private LocalPrintServer mLocalPrintServer = null;
			private PrintQueue mPrintQueue = null;
			private string mPrinterName = null;

			private void GetPrintServer()
			{
				Exception retryEx = null;

				// Cleared first, so a failed attempt leaves no stale server behind.
				mLocalPrintServer = null;

				if (!Retry(() =>
				{
					try
					{
						mLocalPrintServer = new LocalPrintServer();
					}
					catch (Exception ex)
					{
						// Kept so that the thrown PrintException carries the last underlying error
						// as its inner exception.
						retryEx = ex;
						return false;
					}

					return true;
				}))
				{
					LastException = new PrintException("プリントサーバーの取得に失敗しました。", retryEx);
					throw LastException;
				}
			}

			private void GetPrintQueue()
			{
				Exception retryEx = null;

				if (mLocalPrintServer == null)
				{
					GetPrintServer();
				}

				mPrintQueue = null;

				if (!Retry(() =>
				{
					try
					{
						var pqFound = false;

						// Each enumeration opens every queue on the server. The first one whose
						// FullName equals the name exactly is kept, and all the others are
						// disposed.
						foreach (var pq in mLocalPrintServer.GetPrintQueues())
						{
							if (!pqFound && mPrinterName == pq.FullName)
							{
								mPrintQueue = pq;
								pqFound = true;
							}
							else
							{
								pq.Dispose();
							}
						}
					}
					catch (Exception ex)
					{
						retryEx = ex;
						return false;
					}

					return true;
				}))
				{
					LastException = new PrintException("指定されたプリンターの取得に失敗しました。", retryEx);
					throw LastException;
				}

				// Enumeration succeeded but no queue matched, so the server is released as well
				// and the next GetPrintQueue call connects afresh.
				if (mPrintQueue == null)
				{
					mLocalPrintServer?.Dispose();
					mLocalPrintServer = null;

					LastException = new PrintException("指定されたプリンターが見つかりません。 '" + mPrinterName + "'");
					throw LastException;
				}
			}

			public IEnumerable<PrintSystemJobInfo> GetPrintJobInfos(bool retry = true)
			{
				Exception retryEx = null;

				var printJobInfos = new List<PrintSystemJobInfo>();

				var ManagementMethod = new Func<bool>(() =>
				{
					try
					{
						// Cleared at the start of each attempt, so a retried enumeration does not
						// repeat entries from a failed one.
						printJobInfos.Clear();

						foreach (var pj in mPrintQueue.GetPrintJobInfoCollection())
						{
							printJobInfos.Add(pj);
						}
					}
					catch (Exception ex)
					{
						retryEx = ex;
						return false;
					}

					return true;
				});

				var result = false;
				if (retry)
				{
					try
					{
						// A refresh failure is treated as a stale connection: the queue and server
						// are disposed and reacquired, and GetPrintQueue throws if that fails.
						mPrintQueue.Refresh();
					}
					catch
					{
						try
						{
							mPrintQueue?.Dispose();
						}
						catch
						{
						}

						try
						{
							mLocalPrintServer?.Dispose();
						}
						catch
						{
						}

						mLocalPrintServer = null;

						GetPrintQueue();
					}

					result = Retry(ManagementMethod);
				}
				else
				{
					try
					{
						// Without retry, a refresh failure is thrown at once and the job list is
						// read in a single attempt.
						mPrintQueue.Refresh();
					}
					catch (Exception ex)
					{
						LastException = new PrintException("印刷キューの更新に失敗しました。", ex);
						throw LastException;
					}

					result = ManagementMethod();
				}

				if (!result)
				{
					LastException = new PrintException("印刷ジョブ情報リストの取得に失敗しました。", retryEx);
					throw LastException;
				}

				// The job info objects are handed to the caller as they are; this class does not
				// dispose them.
				return printJobInfos;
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
					GC.SuppressFinalize(this);

					// 破棄済みフラグを立てる。
					disposed = true;
				}
			}

			/// <summary>
			/// 印刷キューとプリントサーバーを破棄します。
			/// </summary>
			/// <param name="disposing">マネージ リソースを破棄する場合はtrueです。</param>
			protected virtual void Dispose(bool disposing)
			{
				if (disposing)
				{
					try
					{
						// The queue is disposed first, then the server it came from. Exceptions
						// are swallowed so that both disposals are attempted.
						mPrintQueue?.Dispose();
					}
					catch
					{
					}

					try
					{
						mLocalPrintServer?.Dispose();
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
			~PrintServer()
			{
				// 開放されていない場合は破棄処理(Dispose:アンマネージ作成したメモリ領域の開放)を実行する。
				Dispose(false);
			}

			#endregion
		} // end class PrintServer

		/// <summary>
		/// Carries the failing step's message and, when known, the underlying exception.
		/// </summary>
		public class PrintException : Exception
		{
			public PrintException(string message) : base(message) { }
			public PrintException(string message, Exception ex) : base(message, ex) { }
		} // end class PrintException
	} // end namespace Printing
} // end namespace Library
