/*
 * Runs caller-supplied methods one at a time on behalf of a dedicated background thread, sends
 * each method's outcome back to the thread that asked for it, and builds two related helpers: a
 * per-name set of such runners, and throttled parallel loops. A caller's Invoke or InvokeAsync
 * puts a MethodEntry on a shared queue. The resident thread takes entries in order, decides from
 * the entry's Behavior whether to cancel, wait for or skip the current work, then starts the
 * method as a Task and posts a MethodResult into that entry's own reply queue. RunTaskCountControl
 * and the Parallel loops both cap the number of live Tasks by waiting for any one to finish once
 * the cap is reached.
 */
using System;
using System.Collections.Concurrent;
using System.Threading;
using System.Threading.Tasks;
namespace Library.Tasks
{
	public partial class RunTaskOneByOneResidentThread : System.IDisposable
	{
		//Dispose(bool disposing) executes in two distinct scenarios.
		//If disposing equals true, the method has been called directly or indirectly by a user's code. Managed and unmanaged resources can be disposed.
		//If disposing equals false, the method has been called by the runtime from inside the finalizer and you should not reference other objects. Only unmanaged resources can be disposed.
		private System.Threading.ApartmentState mApartmentState;
		/// <summary>
		/// Set to null by Dispose(bool); Invoke and InvokeAsync use that null to refuse new work.
		/// </summary>
		private System.Threading.Thread mResidentThread;
		/// <summary>
		/// Invoked on the resident thread as it exits, from the thread's finally block; any
		/// exception it throws is swallowed.
		/// </summary>
		private System.Action mFinalizer;
        /// <summary>
        /// Cancelled only in Dispose(bool); its token stops both the resident loop and any caller
        /// blocked waiting for a result.
        /// </summary>
        private CancellationTokenSource mResidentThreadCancelTokenSource;
        private CancellationToken mResidentThreadCancelToken;
		private bool disposed;
		/// <summary>
		/// The lock and the disposed flag make a second call a no-op, so the thread is cancelled
		/// and joined at most once through this path.
		/// </summary>
		public void Dispose()
		{
			lock (thisForLock) {
				if (this.disposed) {
					return;
				}
				this.Dispose(true);
				System.GC.SuppressFinalize(this);
				this.disposed = true;
			}
		}
		/// <summary>
		/// Does the same work whatever disposing is, so the finalizer path also cancels and joins
		/// the thread. Cancelling makes the loop's blocking TryTake throw, the loop ends, the
		/// finalizer action runs, and Join returns; a method already started as mTask is not waited
		/// for.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			if ((mResidentThread != null)) {
				mResidentThreadCancelTokenSource.Cancel();
				// Join comes after Cancel because the thread can only leave its loop once the
				// token is cancelled; in the other order this would block forever.
				mResidentThread.Join();
				mResidentThread = null;
				mFinalizer = null;
			}
		}
		/// <summary>
		/// Reaches Dispose(bool) with disposing false, which still cancels and joins the resident
		/// thread.
		/// </summary>
		~RunTaskOneByOneResidentThread()
		{
			this.Dispose(false);
		}
	}
}
namespace Library.Tasks
{
	public partial class RunTaskOneByOneResidentThread
	{
		/// <summary>
		/// Chosen per call and read by the resident thread when it takes the entry off the queue.
		/// </summary>
		public enum Behavior
		{
			/// <summary>
			/// Sets Request on the Cancel handed to the running method, then waits for it to return
			/// before starting the new one; the running method only stops early if it checks that
			/// flag.
			/// </summary>
			CancelRunningTask,
			/// <summary>
			/// Lets the running method finish undisturbed, then starts the new one.
			/// </summary>
			WaitRunningTask,
			/// <summary>
			/// If a method is in the Running state, the new method is dropped and its caller gets
			/// an empty result at once, with no exception.
			/// </summary>
			DoNothingWhileTaskIsRunning
		}
		/// <summary>
		/// One queued request: the method to run, how to treat work already running, and a private
		/// reply channel read by exactly one caller.
		/// </summary>
		private class MethodEntry : System.IDisposable
		{
			//Dispose(bool disposing) executes in two distinct scenarios.
			//If disposing equals true, the method has been called directly or indirectly by a user's code. Managed and unmanaged resources can be disposed.
			//If disposing equals false, the method has been called by the runtime from inside the finalizer and you should not reference other objects. Only unmanaged resources can be disposed.
			public System.Action<Cancel> Method { get; set; }
			public RunTaskOneByOneResidentThread.Behavior Behavior { get; set; }
			/// <summary>
			/// Gets a single MethodResult per entry from the resident side, either from the skip
			/// path or from the task that ran Method; the caller's using block disposes it.
			/// </summary>
			public System.Collections.Concurrent.BlockingCollection<MethodResult> ResultQueues { get; }
			private bool disposed;
			public void Dispose()
			{
				lock (thisForLock) {
					if (this.disposed) {
						return;
					}
					this.Dispose(true);
					System.GC.SuppressFinalize(this);
					this.disposed = true;
				}
			}
			protected virtual void Dispose(bool disposing)
			{
				// Only the managed reply queue is released, and only on the explicit Dispose path.
				if ((disposing)) {
					ResultQueues?.Dispose();
				}
			}
			~MethodEntry()
			{
				this.Dispose(false);
			}
			private readonly object thisForLock = new object();
			/// <summary>
			/// Both parameters have defaults, so an entry built with none has a null Method and
			/// CancelRunningTask behavior.
			/// </summary>
			public MethodEntry(System.Action<Cancel> method = null, RunTaskOneByOneResidentThread.Behavior behavior = RunTaskOneByOneResidentThread.Behavior.CancelRunningTask)
			{
				this.Method = method;
				this.Behavior = behavior;
				this.ResultQueues = new System.Collections.Concurrent.BlockingCollection<MethodResult>();
			}
		}
		/// <summary>
		/// Ex stays null when the method returned normally or was skipped; otherwise it holds what
		/// the method threw, for the caller to rethrow.
		/// </summary>
		private class MethodResult
		{
			public System.Exception Ex { get; set; }
			public MethodResult()
			{
			}
		}
	}
}
namespace Library.Tasks
{
	public partial class RunTaskOneByOneResidentThread : System.IDisposable
	{
		//Dispose(bool disposing) executes in two distinct scenarios.
		//If disposing equals true, the method has been called directly or indirectly by a user's code. Managed and unmanaged resources can be disposed.
		//If disposing equals false, the method has been called by the runtime from inside the finalizer and you should not reference other objects. Only unmanaged resources can be disposed.
		private BlockingCollection<MethodEntry> mMethodEntryQueues = new BlockingCollection<MethodEntry>();
		/// <summary>
		/// Starts as an already completed task, so the first mTask.Wait() returns immediately and
		/// TaskIsRunning starts out false.
		/// </summary>
		private Task mTask = Task.Delay(0);
		private readonly object thisForLock = new object();
		/// <summary>
		/// Creates the thread and starts it at once, so the queue is being served as soon as
		/// construction returns. Defaults are an STA apartment and no finalizer action.
		/// </summary>
		public RunTaskOneByOneResidentThread(System.Threading.ApartmentState apartmentState = System.Threading.ApartmentState.STA, System.Action finalizer = null)
		{
			mResidentThreadCancelTokenSource = new CancellationTokenSource();
			mResidentThreadCancelToken = mResidentThreadCancelTokenSource.Token;
			mApartmentState = apartmentState;
			mFinalizer = finalizer;
			mResidentThread = new System.Threading.Thread(() => {
				try {
					// The entry queue is disposed when the thread leaves the loop, whether by
					// cancellation or by an exception.
					using (mMethodEntryQueues) {
						// One variable shared by every iteration and captured by each started
						// task, so the CancelRunningTask branch reaches the Cancel of the method
						// that is currently running.
						Cancel cancel = new Cancel();
						while ((!mResidentThreadCancelToken.IsCancellationRequested)) {
							// Any exception in one pass, including the OperationCanceledException
							// thrown by TryTake on disposal, is swallowed here except
							// ThreadAbortException and PlatformNotSupportedException. After it,
							// the while condition ends the loop once the token has been cancelled.
							try {
								MethodEntry methodEntry;
								// A timeout of -1 blocks until an entry arrives or the token is
								// cancelled; on cancellation it throws rather than returning
								// false.
								if (mMethodEntryQueues.TryTake(out methodEntry, -1, mResidentThreadCancelToken)) {
									if ((methodEntry.Behavior == Behavior.CancelRunningTask)) {
										cancel.Request = true;
									} else if ((methodEntry.Behavior == Behavior.DoNothingWhileTaskIsRunning) && (mTask.Status == TaskStatus.Running)) {
										// Only the status Running counts here. A task that is
										// scheduled but not yet started does not, so the new entry
										// falls through and waits for it instead of being skipped.
										// The empty result unblocks the caller right away.
										MethodResult result = new MethodResult();
										methodEntry.ResultQueues.Add(result);
										continue;
									}
									// Entries with every Behavior end up here, so no two methods
									// ever run at once; for CancelRunningTask this wait lasts
									// until the old method notices Request or returns.
									mTask.Wait();
									// A fresh Cancel is made for each new method, so a Request set
									// for the previous method does not reach the next one.
									cancel = new Cancel();
									// methodEntry is declared inside the loop body, so each task
									// holds its own entry; the method's exception is captured into
									// the result instead of faulting mTask.
									mTask = Task.Run(() => {
										MethodResult result = new MethodResult();
										try {
											methodEntry.Method(cancel);
										} catch (System.Exception ex) {
											result.Ex = ex;
										}
										// The Add is guarded because, once Dispose has released
										// the waiting caller, the caller's using block may already
										// have disposed this queue.
										try {
											methodEntry.ResultQueues.Add(result);
										} catch {
										}
									});
								}
							} catch (System.Exception ex) when (!(ex is System.Threading.ThreadAbortException || ex is System.PlatformNotSupportedException)) {
							}
						}
					}
				} catch {
				} finally {
					try {
						// Runs here on the resident thread, after the entry queue has been
						// disposed.
						mFinalizer?.Invoke();
					} catch {
					}
				}
			});
			// The apartment can only be set before Start, which is why it happens here and not on
			// the running thread.
			mResidentThread.SetApartmentState(apartmentState);
			// As a background thread it does not keep the process alive when the process ends
			// without Dispose.
			mResidentThread.IsBackground = true;
			mResidentThread.Start();
		}
		public System.Threading.ApartmentState ApartmentState {
			get { return mApartmentState; }
		}
		/// <summary>
		/// Write-only; the value that counts is the one present when the resident thread exits.
		/// </summary>
		public System.Action Finalizer {
			set { mFinalizer = value; }
		}
		/// <summary>
		/// True only for the Running status, so it is false for a task that has been scheduled but
		/// not yet started.
		/// </summary>
		public bool TaskIsRunning {
			get { return (mTask.Status == TaskStatus.Running); }
		}
		/// <summary>
		/// Blocks the caller until its own entry gets a result. With CancelRunningTask that means
		/// first the old method must end and then the new one must finish. Throws System.Exception
		/// when the runner has been disposed or method is null.
		/// </summary>
		public void Invoke(System.Action<Cancel> method, Behavior behavior = Behavior.CancelRunningTask)
		{
			if ((mResidentThread == null)) {
				throw new System.Exception("メソッドを実行する常駐スレッドが存在しません。");
			}
			if ((method == null)) {
				throw new System.Exception("実行するメソッドを指定してください。");
			}
			// Disposing the entry releases its reply queue once the result has been read or the
			// wait has been abandoned.
			using (MethodEntry methodEntry = new MethodEntry(method, behavior)) {
				mMethodEntryQueues.Add(methodEntry);
				try {
					MethodResult result;
					// The method's exception object is thrown again on the caller's thread. When
					// Dispose cancels the token, the wait throws OperationCanceledException for
					// that token, which the filter below absorbs, so Invoke returns without error.
					if (methodEntry.ResultQueues.TryTake(out result, -1, mResidentThreadCancelToken) && (result.Ex != null)) {
						throw result.Ex;
					}
				} catch (System.OperationCanceledException ex) when (ex.CancellationToken == mResidentThreadCancelToken) {
				}
			}
		}
		/// <summary>
		/// Same contract as Invoke, but the wait happens on a thread-pool task; a method exception
		/// faults the returned Task instead of being thrown here.
		/// </summary>
		public System.Threading.Tasks.Task InvokeAsync(System.Action<Cancel> method, Behavior behavior = Behavior.CancelRunningTask)
		{
			if ((mResidentThread == null)) {
				throw new System.Exception("メソッドを実行する常駐スレッドが存在しません。");
			}
			if ((method == null)) {
				throw new System.Exception("実行するメソッドを指定してください。");
			}
			return System.Threading.Tasks.Task.Run(() => {
				using (MethodEntry methodEntry = new MethodEntry(method, behavior)) {
					// The entry is queued when the pool task runs, not when InvokeAsync is called,
					// so two quick InvokeAsync calls may reach the resident thread in either
					// order.
					mMethodEntryQueues.Add(methodEntry);
					try {
						MethodResult result;
						if (methodEntry.ResultQueues.TryTake(out result, -1, mResidentThreadCancelToken) && (result.Ex != null)) {
							throw result.Ex;
						}
					} catch (System.OperationCanceledException ex) when (ex.CancellationToken == mResidentThreadCancelToken) {
					}
				}
			});
		}
		/// <summary>
		/// Queues an empty method with CancelRunningTask. This sets Request on the running method,
		/// waits for it to return and then runs the empty method, so Cancel returns only after the
		/// running method has ended.
		/// </summary>
		public void Cancel()
		{
			Invoke((Cancel cancel) => {
			});
		}
		/// <summary>
		/// Asynchronous form of Cancel; the returned Task completes once the running method has
		/// ended and the empty method has run.
		/// </summary>
		public System.Threading.Tasks.Task CancelAsync()
		{
			return InvokeAsync((Cancel cancel) => {
			});
		}
	}
}
namespace Library.Tasks
{
	/// <summary>
	/// Keeps one RunTaskOneByOneResidentThread per name, so methods sharing a name run one at a
	/// time while different names run on separate resident threads.
	/// </summary>
	public class RunNamedTaskOneByOneResidentThread : System.IDisposable
	{
		//Dispose(bool disposing) executes in two distinct scenarios.
		//If disposing equals true, the method has been called directly or indirectly by a user's code. Managed and unmanaged resources can be disposed.
		//If disposing equals false, the method has been called by the runtime from inside the finalizer and you should not reference other objects. Only unmanaged resources can be disposed.
		private ConcurrentDictionary<string, RunTaskOneByOneResidentThread> mRunTaskOneByOne = new ConcurrentDictionary<string, RunTaskOneByOneResidentThread>();
		/// <summary>
		/// Serialises the check-and-create in createResidentThreadIfNotExists; without it two
		/// callers could each create a runner for the same name, and the one that is overwritten
		/// would keep its thread alive.
		/// </summary>
		private readonly object mLock = new object();
		private readonly object thisForLock = new object();
		private bool disposed;
		public void Dispose()
		{
			lock (thisForLock) {
				if (this.disposed) {
					return;
				}
				this.Dispose(true);
				System.GC.SuppressFinalize(this);
				this.disposed = true;
			}
		}
		/// <summary>
		/// Disposes every runner, which cancels and joins each resident thread. The dictionary
		/// itself keeps its entries, and the finalizer path does nothing here.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			if ((disposing)) {
				foreach (var v in mRunTaskOneByOne.Values) {
					v.Dispose();
				}
			}
		}
		~RunNamedTaskOneByOneResidentThread()
		{
			this.Dispose(false);
		}
		private bool existsResidentThread(string taskName)
		{
			return mRunTaskOneByOne.ContainsKey(taskName);
		}
		/// <summary>
		/// Every runner created here uses an STA thread and no finalizer action.
		/// </summary>
		private void createResidentThreadIfNotExists(string taskName)
		{
			lock (mLock) {
				if (!mRunTaskOneByOne.ContainsKey(taskName)) {
					mRunTaskOneByOne[taskName] = new RunTaskOneByOneResidentThread(apartmentState : System.Threading.ApartmentState.STA, finalizer : null);
				}
			}
		}
		/// <summary>
		/// Returns false for a name that has never been used, without creating a runner for it.
		/// </summary>
		public bool TaskIsRunning(string taskName)
		{
			if (!existsResidentThread(taskName)) {
				return false;
			}
			return mRunTaskOneByOne[taskName].TaskIsRunning;
		}
		/// <summary>
		/// The first call for a name creates that name's runner, then blocks as
		/// RunTaskOneByOneResidentThread.Invoke does.
		/// </summary>
		public void Invoke(string taskName, System.Action<Cancel> method, RunTaskOneByOneResidentThread.Behavior behavior = RunTaskOneByOneResidentThread.Behavior.CancelRunningTask)
		{
			createResidentThreadIfNotExists(taskName);
			mRunTaskOneByOne[taskName].Invoke(method, behavior);
		}
		public System.Threading.Tasks.Task InvokeAsync(string taskName, System.Action<Cancel> method, RunTaskOneByOneResidentThread.Behavior behavior = RunTaskOneByOneResidentThread.Behavior.CancelRunningTask)
		{
			createResidentThreadIfNotExists(taskName);
			return mRunTaskOneByOne[taskName].InvokeAsync(method, behavior);
		}
		/// <summary>
		/// A name with no runner has nothing running, so the call returns at once.
		/// </summary>
		public void Cancel(string taskName)
		{
			if (!existsResidentThread(taskName)) {
				return;
			}
			mRunTaskOneByOne[taskName].Cancel();
		}
		public System.Threading.Tasks.Task CancelAsync(string taskName)
		{
			if (!existsResidentThread(taskName)) {
				// Gives callers a Task to await even when the name is unknown; it completes as
				// soon as the empty action runs.
				return System.Threading.Tasks.Task.Run(() => {
				});
			}
			return mRunTaskOneByOne[taskName].CancelAsync();
		}
		public void CancelAll()
		{
			// Enumerates a snapshot of the keys, so a name added from another thread during this
			// loop is not cancelled.
			foreach (string v in mRunTaskOneByOne.Keys) {
				Cancel(v);
			}
		}
		/// <summary>
		/// Starts a cancel for every name at once and returns a Task that completes when all of
		/// them have; with no names, WhenAll of an empty list is already complete.
		/// </summary>
		public System.Threading.Tasks.Task CancelAllAsync()
		{
			System.Collections.Generic.List<System.Threading.Tasks.Task> taskList = new System.Collections.Generic.List<System.Threading.Tasks.Task>();
			foreach (string v in mRunTaskOneByOne.Keys) {
				taskList.Add(CancelAsync(v));
			}
			return System.Threading.Tasks.Task.WhenAll(taskList);
		}
		/// <summary>
		/// Cancelling first means each runner's current method has returned before its resident
		/// thread is cancelled and joined; after Clear, each name gets a new runner on its next
		/// use.
		/// </summary>
		public void Clear()
		{
			CancelAll();
			foreach (var v in mRunTaskOneByOne.Values) {
				v.Dispose();
			}
			mRunTaskOneByOne.Clear();
		}
		public System.Threading.Tasks.Task ClearAsync()
		{
			// Started before the pool task, so every cancel is queued right away; the disposal and
			// Clear wait for them on the pool thread.
			var taskCencelAll = CancelAllAsync();
			return System.Threading.Tasks.Task.Run(() => {
				taskCencelAll.Wait();
				foreach (var v in mRunTaskOneByOne.Values) {
					v.Dispose();
				}
				mRunTaskOneByOne.Clear();
			});
		}
	}
}
namespace Library.Tasks
{
	/// <summary>
	/// Limits how many actions passed to Run execute at once. mTasks is a plain List with no lock
	/// around it, so Run and WaitWhenAll must not be called from several threads at the same time.
	/// </summary>
	public class RunTaskCountControl : System.IDisposable
	{
		//Dispose(bool disposing) executes in two distinct scenarios.
		//If disposing equals true, the method has been called directly or indirectly by a user's code. Managed and unmanaged resources can be disposed.
		//If disposing equals false, the method has been called by the runtime from inside the finalizer and you should not reference other objects. Only unmanaged resources can be disposed.
		private System.Collections.Generic.List<System.Threading.Tasks.Task> mTasks = new System.Collections.Generic.List<System.Threading.Tasks.Task>();
		/// <summary>
		/// The cap on live tasks; always at least 1.
		/// </summary>
		private int mTaskCount;
		private readonly object thisForLock = new object();
		/// <summary>
		/// Defaults the cap to the processor count, for example 8 on an 8-core machine.
		/// </summary>
		public RunTaskCountControl()
		{
			mTaskCount = Environment.ProcessorCount;
		}
		/// <summary>
		/// Values below 1, such as 0 or -3, become 1, which makes Run start each action only after
		/// the previous one has finished.
		/// </summary>
		public RunTaskCountControl(int taskCount)
		{
			if ((taskCount < 1)) {
				taskCount = 1;
			}
			mTaskCount = taskCount;
		}
		public void Run(System.Action method)
		{
			// Only waits when the cap is reached. With a cap of 2 and tasks A running and B
			// finished, WhenAny returns because of B, B is pruned, and the new task joins A.
			if ((mTaskCount <= mTasks.Count)) {
				// WhenAny does not throw for a faulted task, so a failed action is pruned like any
				// other and its exception is only seen by WaitWhenAll.
				Task.WhenAny(mTasks).Wait();
				// The indices are walked from the end, so each RemoveAt leaves the indices still
				// to be visited unchanged.
				foreach (int index in Standard.ReversedRange(mTasks.Count)) {
					var task = mTasks[index];
					if ((task.IsCompleted || task.IsCanceled || task.IsFaulted)) {
						mTasks.RemoveAt(index);
					}
				}
			}
			mTasks.Add(Task.Run(method));
		}
		/// <summary>
		/// Finished tasks stay in mTasks until Run prunes them, so this also waits on them; any
		/// that faulted make Wait throw an AggregateException.
		/// </summary>
		public void WaitWhenAll()
		{
			Task.WhenAll(mTasks).Wait();
		}
		private bool disposed;
		public void Dispose()
		{
			lock (thisForLock) {
				if (this.disposed) {
					return;
				}
				this.Dispose(true);
				System.GC.SuppressFinalize(this);
				this.disposed = true;
			}
		}
		/// <summary>
		/// On the explicit path, disposal blocks until every started action has finished; the
		/// finalizer path waits for nothing.
		/// </summary>
		protected virtual void Dispose(bool disposing)
		{
			if ((disposing)) {
				WaitWhenAll();
			}
		}
		~RunTaskCountControl()
		{
			this.Dispose(false);
		}
	}
}
namespace Library.Tasks
{
	/// <summary>
	/// Bounded parallel loops over a sequence or a range of integers. Every public overload fills
	/// in defaults and ends in EnumerateCore or RangeCore, which block until all started bodies
	/// finish.
	/// </summary>
	public static class Parallel
	{
		public static void ForEach<T>(System.Collections.Generic.IEnumerable<T> elements, System.Action<T, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			ForEach(elements, preTaskStart : null, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void ForEach<T>(System.Collections.Generic.IEnumerable<T> elements, System.Action<T> preTaskStart, System.Action<T, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			ForEach(elements, preTaskStart : preTaskStart, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void ForEach<T>(System.Collections.Generic.IEnumerable<T> elements, System.Action<T, Cancel> body, System.Action<T> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			ForEach(elements, preTaskStart : null, body : body, postTaskStart : postTaskStart, taskCount : taskCount, cancel : cancel);
		}
		/// <summary>
		/// Adapts index-free callbacks to the indexed Enumerate form by dropping the index. A null
		/// pre or post callback stays null rather than being wrapped, so the core skips it instead
		/// of calling a wrapper around null.
		/// </summary>
		public static void ForEach<T>(System.Collections.Generic.IEnumerable<T> elements, System.Action<T> preTaskStart, System.Action<T, Cancel> body, System.Action<T> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			Enumerate(elements, preTaskStart : (preTaskStart == null) ? null : new System.Action<int, T>((int i, T element) => {
				preTaskStart(element);
			}),body : (int i, T element, Cancel cancel_) => {
				body(element, cancel_);
			},postTaskStart : (postTaskStart == null) ? null : new System.Action<int, T>((int i, T element) => {
				postTaskStart(element);
			}),taskCount : taskCount,cancel : cancel);
		}
		/// <summary>
		/// The overloads without start pass 0 as the start used by Standard.Enumerate for the index
		/// i.
		/// </summary>
		public static void Enumerate<T>(System.Collections.Generic.IEnumerable<T> elements, System.Action<int, T, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			Enumerate(elements, start : 0, preTaskStart : null, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void Enumerate<T>(System.Collections.Generic.IEnumerable<T> elements, System.Action<int, T> preTaskStart, System.Action<int, T, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			Enumerate(elements, start : 0, preTaskStart : preTaskStart, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void Enumerate<T>(System.Collections.Generic.IEnumerable<T> elements, System.Action<int, T, Cancel> body, System.Action<int, T> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			Enumerate(elements, start : 0, preTaskStart : null, body : body, postTaskStart : postTaskStart, taskCount : taskCount, cancel : cancel);
		}
		public static void Enumerate<T>(System.Collections.Generic.IEnumerable<T> elements, System.Action<int, T> preTaskStart, System.Action<int, T, Cancel> body, System.Action<int, T> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			Enumerate(elements, start : 0, preTaskStart : preTaskStart, body : body, postTaskStart : postTaskStart, taskCount : taskCount, cancel : cancel);
		}
		public static void Enumerate<T>(System.Collections.Generic.IEnumerable<T> elements, int start, System.Action<int, T, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			Enumerate(elements, start : start, preTaskStart : null, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void Enumerate<T>(System.Collections.Generic.IEnumerable<T> elements, int start, System.Action<int, T> preTaskStart, System.Action<int, T, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			Enumerate(elements, start : start, preTaskStart : preTaskStart, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void Enumerate<T>(System.Collections.Generic.IEnumerable<T> elements, int start, System.Action<int, T, Cancel> body, System.Action<int, T> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			Enumerate(elements, start : start, preTaskStart : null, body : body, postTaskStart : postTaskStart, taskCount : taskCount, cancel : cancel);
		}
		public static void Enumerate<T>(System.Collections.Generic.IEnumerable<T> elements, int start, System.Action<int, T> preTaskStart, System.Action<int, T, Cancel> body, System.Action<int, T> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			EnumerateCore(elements, start : start, preTaskStart : preTaskStart, body : body, postTaskStart : postTaskStart, taskCount : taskCount, cancel : cancel);
		}
		/// <summary>
		/// preTaskStart and postTaskStart run on the calling thread, one element at a time, just
		/// before and just after that element's task is started; body runs on pool threads. A
		/// taskCount of 0 means the processor count, and a negative value means 1.
		/// </summary>
		private static void EnumerateCore<T>(System.Collections.Generic.IEnumerable<T> elements, int start, System.Action<int, T> preTaskStart, System.Action<int, T, Cancel> body, System.Action<int, T> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			if ((taskCount == 0)) {
				taskCount = Environment.ProcessorCount;
			}
			if ((taskCount < 1)) {
				taskCount = 1;
			}
			var taskList = new System.Collections.Generic.List<System.Threading.Tasks.Task>();
			// A Cancel made here is still passed to every body, so any body can set Request to
			// stop new elements from being started.
			if ((cancel == null)) {
				cancel = new Cancel();
			}
			// i and element are fresh for each iteration, so each task's lambda sees its own pair.
			foreach (var tpl in Standard.Enumerate(elements, start)) {
				(int i, T element) = tpl;
				// Request is checked before waiting for a slot, after the wait, and after starting
				// a task, so a cancel set during any of these steps stops the next start as soon
				// as possible.
				if ((cancel.Request)) {
					break;
				}
				// For example, with taskCount 2 and five elements, the first two start at once and
				// the third waits here until either of them ends.
				if ((taskCount <= taskList.Count)) {
					// A faulted body does not throw here; faults only come out at the final
					// WhenAll.
					Task.WhenAny(taskList).Wait();
					foreach (int index in Standard.ReversedRange(taskList.Count)) {
						var task = taskList[index];
						if ((task.IsCompleted || task.IsCanceled || task.IsFaulted)) {
							taskList.RemoveAt(index);
						}
					}
				}
				if ((cancel.Request)) {
					break;
				}
                if ((preTaskStart != null)) {
                    preTaskStart(i, element);
                }
                // The same Cancel instance goes to every body, so a Request set by one is seen by
                // the others and by this loop.
                taskList.Add(Task.Run(() => {
					body(i, element, cancel);
				}));
                // Runs after Task.Run returns, when the body may already be running or even
                // finished.
                if ((postTaskStart != null)) {
                    postTaskStart(i, element);
                }
                if ((cancel.Request)) {
					break;
				}
			}
			// Waits for every started body even after a cancel; if any body threw, Wait throws an
			// AggregateException.
			Task.WhenAll(taskList).Wait();
		}
		/// <summary>
		/// Overloads that take only stop use 0 as start.
		/// </summary>
		public static void Range(int stop, System.Action<int, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			Range(stop, preTaskStart : null, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void Range(int stop, System.Action<int> preTaskStart, System.Action<int, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			Range(stop, preTaskStart : preTaskStart, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void Range(int stop, System.Action<int, Cancel> body, System.Action<int> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			Range(stop, preTaskStart : null, body : body, postTaskStart : postTaskStart, taskCount : taskCount, cancel : cancel);
		}
		public static void Range(int stop, System.Action<int> preTaskStart, System.Action<int, Cancel> body, System.Action<int> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			Range(start : 0, stop : stop, preTaskStart : preTaskStart, body : body, postTaskStart : postTaskStart, taskCount : taskCount, cancel : cancel);
		}
		public static void Range(int start, int stop, System.Action<int, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			Range(start : start, stop : stop, preTaskStart : null, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void Range(int start, int stop, System.Action<int> preTaskStart, System.Action<int, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			Range(start : start, stop : stop, preTaskStart : preTaskStart, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void Range(int start, int stop, System.Action<int, Cancel> body, System.Action<int> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			Range(start : start, stop : stop, preTaskStart : null, body : body, postTaskStart : postTaskStart, taskCount : taskCount, cancel : cancel);
		}
		/// <summary>
		/// Picks the step from the direction: start 0 and stop 5 give 1, start 5 and stop 0 give
		/// -1, and equal values also give -1.
		/// </summary>
		public static void Range(int start, int stop, System.Action<int> preTaskStart, System.Action<int, Cancel> body, System.Action<int> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			Range(start, stop, step : (start < stop) ? 1 : -1, preTaskStart : preTaskStart, body : body, postTaskStart : postTaskStart, taskCount : taskCount, cancel : cancel);
		}
		public static void Range(int start, int stop, int step, System.Action<int, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			Range(start : start, stop : stop, step : step, preTaskStart : null, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void Range(int start, int stop, int step, System.Action<int> preTaskStart, System.Action<int, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			Range(start : start, stop : stop, step : step, preTaskStart : preTaskStart, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void Range(int start, int stop, int step, System.Action<int, Cancel> body, System.Action<int> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			Range(start : start, stop : stop, step : step, preTaskStart : null, body : body, postTaskStart : postTaskStart, taskCount : taskCount, cancel : cancel);
		}
		public static void Range(int start, int stop, int step, System.Action<int> preTaskStart, System.Action<int, Cancel> body, System.Action<int> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			RangeCore(start : start, stop : stop, step : step, preTaskStart : preTaskStart, body : body, postTaskStart : postTaskStart, taskCount : taskCount, cancel : cancel, reversed:false);
		}
		/// <summary>
		/// Same as the Range overloads, except that the sequence comes from Standard.ReversedRange
		/// instead of Standard.Range.
		/// </summary>
		public static void ReversedRange(int stop, System.Action<int, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			ReversedRange(stop, preTaskStart : null, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void ReversedRange(int stop, System.Action<int> preTaskStart, System.Action<int, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			ReversedRange(stop, preTaskStart : preTaskStart, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void ReversedRange(int stop, System.Action<int, Cancel> body, System.Action<int> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			ReversedRange(stop, preTaskStart : null, body : body, postTaskStart : postTaskStart, taskCount : taskCount, cancel : cancel);
		}
		public static void ReversedRange(int stop, System.Action<int> preTaskStart, System.Action<int, Cancel> body, System.Action<int> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			ReversedRange(start : 0, stop : stop, preTaskStart : preTaskStart, body : body, postTaskStart : postTaskStart, taskCount : taskCount, cancel : cancel);
		}
		public static void ReversedRange(int start, int stop, System.Action<int, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			ReversedRange(start : start, stop : stop, preTaskStart : null, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void ReversedRange(int start, int stop, System.Action<int> preTaskStart, System.Action<int, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			ReversedRange(start : start, stop : stop, preTaskStart : preTaskStart, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void ReversedRange(int start, int stop, System.Action<int, Cancel> body, System.Action<int> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			ReversedRange(start : start, stop : stop, preTaskStart : null, body : body, postTaskStart : postTaskStart, taskCount : taskCount, cancel : cancel);
		}
		/// <summary>
		/// Chooses the step by the same rule as Range: 1 when start is below stop, otherwise -1.
		/// </summary>
		public static void ReversedRange(int start, int stop, System.Action<int> preTaskStart, System.Action<int, Cancel> body, System.Action<int> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			ReversedRange(start : start, stop : stop, step : (start < stop) ? 1 : -1, preTaskStart : preTaskStart, body : body, postTaskStart : postTaskStart, taskCount : taskCount, cancel : cancel);
		}
		public static void ReversedRange(int start, int stop, int step, System.Action<int, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			ReversedRange(start : start, stop : stop, step : step, preTaskStart : null, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void ReversedRange(int start, int stop, int step, System.Action<int> preTaskStart, System.Action<int, Cancel> body, int taskCount = 0, Cancel cancel = null)
		{
			ReversedRange(start : start, stop : stop, step : step, preTaskStart : preTaskStart, body : body, postTaskStart : null, taskCount : taskCount, cancel : cancel);
		}
		public static void ReversedRange(int start, int stop, int step, System.Action<int, Cancel> body, System.Action<int> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			ReversedRange(start : start, stop : stop, step : step, preTaskStart : null, body : body, postTaskStart : postTaskStart, taskCount : taskCount, cancel : cancel);
		}
		public static void ReversedRange(int start, int stop, int step, System.Action<int> preTaskStart, System.Action<int, Cancel> body, System.Action<int> postTaskStart, int taskCount = 0, Cancel cancel = null)
		{
			RangeCore(start : start, stop : stop, step : step, preTaskStart : preTaskStart, body : body, postTaskStart : postTaskStart, taskCount : taskCount, cancel : cancel, reversed:true);
		}
		/// <summary>
		/// Shares the throttling and cancel-checking loop of EnumerateCore; only the source of the
		/// integers differs, and that source is chosen by reversed.
		/// </summary>
		private static void RangeCore(int start, int stop, int step, System.Action<int> preTaskStart, System.Action<int, Cancel> body, System.Action<int> postTaskStart, int taskCount = 0, Cancel cancel = null, bool reversed = false)
		{
			// The range function is chosen once, so the loop below does not depend on direction.
			System.Func<int, int, int, System.Collections.Generic.IEnumerable<int>> rangeFunc = (!reversed) ? new System.Func<int, int, int, System.Collections.Generic.IEnumerable<int>>(Standard.Range) : new System.Func<int, int, int, System.Collections.Generic.IEnumerable<int>>(Standard.ReversedRange);
			if ((taskCount == 0)) {
				taskCount = Environment.ProcessorCount;
			}
			if ((taskCount < 1)) {
				taskCount = 1;
			}
			var taskList = new System.Collections.Generic.List<System.Threading.Tasks.Task>();
			if ((cancel == null)) {
				cancel = new Cancel();
			}
			// n is fresh for each iteration, so each started body gets its own value.
			foreach (var n in rangeFunc(start, stop, step)) {
				if ((cancel.Request)) {
					break;
				}
				if ((taskCount <= taskList.Count)) {
					Task.WhenAny(taskList).Wait();
					foreach (int index in Standard.ReversedRange(taskList.Count)) {
						var task = taskList[index];
						if ((task.IsCompleted || task.IsCanceled || task.IsFaulted)) {
							taskList.RemoveAt(index);
						}
					}
				}
				if ((cancel.Request)) {
					break;
				}
                if ((preTaskStart != null)) {
                    preTaskStart(n);
                }
                // Every body shares the single cancel; setting Request in one stops new values
                // from being started.
                taskList.Add(Task.Run(() => {
					body(n, cancel);
				}));
                if ((postTaskStart != null)) {
                    postTaskStart(n);
                }
                if ((cancel.Request)) {
					break;
				}
			}
			// Blocks until every started body has ended; an exception from any of them comes out
			// here wrapped in an AggregateException.
			Task.WhenAll(taskList).Wait();
		}
	}
}
