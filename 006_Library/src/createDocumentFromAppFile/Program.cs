/*
 * Converts one application file into a DocuWorks document by printing it through the API, using
 * three kinds of process started from the same executable. An entry process (Sync or Async mode)
 * checks the switches and makes sure a worker process is running; it judges this by whether it can
 * take the worker mutex. It then writes its job arguments into a shared memory-mapped file and
 * either exits (Async) or waits for a runnerFinished message on a mapped file named after its own
 * process id (Sync). The worker turns each received message into a timestamped job folder under
 * the work folder, launches one runner process per queued folder, relays alive and finish
 * messages, and exits after a quiet period. The runner converts a copy of the input under a
 * conversion mutex with a timeout, checks that the output opens, and then places the document and
 * the input file. All modes share the static mAppInfo and report through Result (result file plus
 * exit code) and WriteLog (log files plus console).
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;
using Library;
using Library.Extensions;
using BelvoRo;
using BelvoRo.DocuWorksAPI;
using BelvoRo.DocuWorksIO;

namespace createDocumentFromAppFile
{
	/// <summary>
	/// Holds only static members; every mode runs through Main and keeps its process-wide state in
	/// mAppInfo, which is declared at the end of the class.
	/// </summary>
	internal class Program
	{
		/// <summary>
		/// Job layout under the work folder is job~&lt;machine&gt;\queue\&lt;job
		/// folder&gt;\arguments.txt plus an in subfolder for a moved input file, and
		/// job~&lt;machine&gt;\work for runner work folders.
		/// </summary>
		private static readonly string JOB_QUEUE_FOLDER_NAME = @"queue";
		private static readonly string JOB_WORK_FOLDER_NAME = @"work";
		private static readonly string JOB_ARGUMENTS_FILE_NAME = @"arguments.txt";
		private static readonly string JOB_INPUT_FILE_FOLDER_NAME = @"in";
		/// <summary>
		/// Milliseconds; used as the poll interval when waiting for the worker mutex and as the
		/// pause between worker launch attempts and before a job is sent.
		/// </summary>
		private static readonly int JOB_SEND_INTERVAL = 100;
		private static readonly int MESSAGE_LOOP_INTERVAL = 100;
		private static readonly int WORKER_LOOP_INTERVAL = 100;
		/// <summary>
		/// The worker exits once the queue has been empty, with no Sync entry process waiting, for
		/// longer than this many milliseconds.
		/// </summary>
		private static readonly int WORKER_TIME_TO_FINISH = 15000;
		/// <summary>
		/// Upper bound in milliseconds for both the worker's own attempt to take the worker mutex
		/// and the entry process's check that a launched worker holds it.
		/// </summary>
		private static readonly int WORKER_LAUNCH_TIME_TO_FINISH = 1000;
		/// <summary>
		/// A Sync entry process gives up with exit code 25 when no message has arrived from the
		/// worker for longer than this; the worker sends alive messages every
		/// ALIVE_NOTIFICATION_INTERVAL, so roughly ten of them can be missed first.
		/// </summary>
		private static readonly int SYNC_TIME_TO_FINISH = 10000;
		private static readonly int ALIVE_NOTIFICATION_INTERVAL = 1000;
		/// <summary>
		/// Together with the timeout below, this bounds the Async entry's wait for the worker to
		/// move the input file away when -matw is given: it polls every 100 ms for up to 10 s.
		/// </summary>
		private static readonly int INPUT_FILE_EXISTS_CHECK_INTERVAL = 100;
		private static readonly int INPUT_FILE_EXISTS_CHECK_TIMEOUT = 10000;

		//--------------------------------------------------------------------------------
		// スイッチ
		//--------------------------------------------------------------------------------

		// SWITCH_FILE
		private const string SWITCH_FILE = @"";

		// SWITCH_INPUT_APP_FILENAME
		private const string SWITCH_INPUT_APP_FILENAME = @"i";

		// SWITCH_OUTPUT_DOCUMENT_FILENAME
		private const string SWITCH_OUTPUT_DOCUMENT_FILENAME = @"o";

		// SWITCH_WRITE_ORIGINAL_FILE
		private const string SWITCH_WRITE_ORIGINAL_FILE = @"wo";

		// SWITCH_NOT_USE_SPECIFIED_APP
		private const string SWITCH_NOT_USE_SPECIFIED_APP = @"nusa";

		// SWITCH_MOVE_APP_FILE_TO_WORK_FOLDER
		private const string SWITCH_MOVE_APP_FILE_TO_WORK_FOLDER = @"matw";

		// SWITCH_WORK_FOLDERNAME
		private const string SWITCH_WORK_FOLDERNAME = @"wf";

		// SWITCH_SUCCESS_APP_FOLDERNAME
		private const string SWITCH_SUCCESS_APP_FOLDERNAME = @"saf";

		// SWITCH_FAILURE_APP_FOLDERNAME
		private const string SWITCH_FAILURE_APP_FOLDERNAME = @"faf";

		// SWITCH_SUCCESS_REMOVE_APP_FILE
		private const string SWITCH_SUCCESS_REMOVE_APP_FILE = @"sraf";

		// SWITCH_ASYNCHRONOUS
		private const string SWITCH_ASYNCHRONOUS = @"async";

		// SWITCH_PROCESS_TIME_OUT
		private const string SWITCH_PROCESS_TIME_OUT = @"pto";

		// SWITCH_SUCCESS_LOG_FILENAME
		private const string SWITCH_SUCCESS_LOG_FILENAME = @"slf";

		// SWITCH_FAILURE_LOG_FILENAME
		private const string SWITCH_FAILURE_LOG_FILENAME = @"flf";

		// SWITCH_RESULT_FILENAME
		private const string SWITCH_RESULT_FILENAME = @"z";

		// SWITCH_EXIT_CODE
		private const string SWITCH_EXIT_CODE = @"ec";

		// SWITCH_HELP
		private const string SWITCH_HELP = @"?";

		// SWITCH_WORKER
		private const string SWITCH_WORKER = @"worker";

		// SWITCH_RUNNER
		private const string SWITCH_RUNNER = @"runner";

		// SWITCH_JOB_ENTRY_PROCESS_ID
		private const string SWITCH_JOB_ENTRY_PROCESS_ID = @"jepid";

		// SWITCH_START_DATETIME
		private const string SWITCH_START_DATETIME = @"sdt";

		// SWITCH_DEBUG
		private const string SWITCH_DEBUG = @"debug";

		//--------------------------------------------------------------------------------
		// XDWAPI関連
		//--------------------------------------------------------------------------------

		// XDWAPI の状態確認を待つ最大秒数
		private const int XDWAPI_MAX_TIMEOUT = 8;

		//--------------------------------------------------------------------------------
		// 文書変換タイムアウト
		//--------------------------------------------------------------------------------

		// PROCESS_MIN_TIMEOUT
		private const int PROCESS_MIN_TIMEOUT = 10;

		// PROCESS_MAX_TIMEOUT
		private const int PROCESS_MAX_TIMEOUT = 180;

		// PROCESS_BASE_TIMEOUT
		private const int PROCESS_BASE_TIMEOUT = 60;

		// PROCESS_UNIT_PAGE_TIMEOUT
		private const double PROCESS_UNIT_PAGE_TIMEOUT = 1.8;

		//--------------------------------------------------------------------------------
		// メイン
		//--------------------------------------------------------------------------------
		private static void Main(string[] args)
		{
			// Main parses and checks switches in a fixed order: help, exit-code table, mode,
			// result file, log files, unknown switches, work folder, then job switches. Each later
			// step can therefore report to every sink set up before it. After that it branches to
			// Runner, Worker, or the entry logic that launches a worker and hands the job over.
			try
			{
				// Start from success; every Result call below overwrites ExitCode, so the last one
				// reported is what the process returns.
				Environment.ExitCode = 0;
				var version = Assembly.GetExecutingAssembly().GetName().Version;
				// Switches that take a value (-i, -o, -wf, -saf, -faf, -pto, -slf, -flf, -z,
				// -jepid, -sdt) are declared with 1 and flag switches with 0, matching the usage
				// text; -debug is declared with int.MaxValue.
				var switches = new Dictionary<string, int>()
				{
					{ SWITCH_INPUT_APP_FILENAME, 1 },
					{ SWITCH_OUTPUT_DOCUMENT_FILENAME, 1 },
					{ SWITCH_WRITE_ORIGINAL_FILE, 0 },
					{ SWITCH_NOT_USE_SPECIFIED_APP, 0 },
					{ SWITCH_MOVE_APP_FILE_TO_WORK_FOLDER, 0 },
					{ SWITCH_WORK_FOLDERNAME, 1 },
					{ SWITCH_SUCCESS_APP_FOLDERNAME, 1 },
					{ SWITCH_FAILURE_APP_FOLDERNAME, 1 },
					{ SWITCH_SUCCESS_REMOVE_APP_FILE, 0 },
					{ SWITCH_ASYNCHRONOUS, 0 },
					{ SWITCH_PROCESS_TIME_OUT, 1 },
					{ SWITCH_SUCCESS_LOG_FILENAME, 1 },
					{ SWITCH_FAILURE_LOG_FILENAME, 1 },
					{ SWITCH_RESULT_FILENAME, 1 },
					{ SWITCH_HELP, 0 },
					{ SWITCH_EXIT_CODE, 0 },
					{ SWITCH_WORKER, 0 },
					{ SWITCH_RUNNER, 0 },
					{ SWITCH_JOB_ENTRY_PROCESS_ID, 1 },
					{ SWITCH_START_DATETIME, 1 },
					{ SWITCH_DEBUG, int.MaxValue },
				};

				// 対象外のスイッチ
				var otherSwitches = new List<string>()
				{
				};

				// 解析する
				var reclaimedArgs = Library.Standard.ParseArgs(args, switches, otherSwitches, false);
				// Receives the checked switch values; every field not set below keeps the default
				// from ApplicationParameter, such as a 180 s timeout.
				ApplicationParameter appParam = new ApplicationParameter();

				// デバッグ情報
				mAppInfo.Debug = reclaimedArgs.ContainsKey(SWITCH_DEBUG);

				// With no switches at all, or with -?, only the usage text is printed and the
				// process returns with exit code 0 without touching any file.
				if (reclaimedArgs.Keys.Count == 0 || reclaimedArgs.ContainsKey(SWITCH_HELP))
				{
					Console.WriteLine("============================================================================");
					Console.WriteLine("アプリケーションファイルをDocuWorks文書に変換                   {0}", version.ToString());
					Console.WriteLine("============================================================================");
					Console.WriteLine();
					Console.WriteLine("アプリケーションファイルをDocuWorks文書に変換します。");
					Console.WriteLine("※ 拡張子に関連付けられたアプリケーションの印刷機能から DocuWorks Printer に出力");
					Console.WriteLine();
					Console.WriteLine("----------------------------------------------------------------------------");
					Console.WriteLine("使い方");
					Console.WriteLine("----------------------------------------------------------------------------");
					Console.WriteLine();
					Console.WriteLine("{0}", @"createDocumentFromAppFile.exe -i 入力アプリケーションファイル名 -o 出力文書ファイル名 [-wo] [-nusa] [-matw] [-wf 作業フォルダー名] [-saf 文書変換成功時のアプリケーションファイル移動フォルダー名] [-faf 文書変換失敗時のアプリケーションファイル移動フォルダー名] [-sraf] [-async] [-pto 文書変換タイムアウト] [-slf ログファイル名] [-flf エラーログファイル名] [-z 結果ファイル名] [-ec]");
					Console.WriteLine();
					Console.WriteLine("----------------------------------------------------------------------------");
					Console.WriteLine("スイッチ");
					Console.WriteLine("----------------------------------------------------------------------------");
					Console.WriteLine();
					Console.WriteLine("{0}", @"-i 入力アプリケーションファイル名");
					Console.WriteLine("{0}", @"  変換元のアプリケーションファイル名を指定します。");
					Console.WriteLine();
					Console.WriteLine("{0}", @"-o 出力文書ファイル名");
					Console.WriteLine("{0}", @"  出力する文書ファイル名を指定します。");
					Console.WriteLine("{0}", @"  出力先フォルダーに同一ファイル名のファイルが存在する時は、ファイル名に連番を付与して重複しないファイル名で出力します。");
					Console.WriteLine("{0}", @"  出力先フォルダーが存在しない時はフォルダーを作成します。");
					Console.WriteLine();
					Console.WriteLine("{0}", @"-wo");
					Console.WriteLine("{0}", @"  入力アプリケーションファイルをオリジナルデータとして出力文書ファイルに含めます。");
					Console.WriteLine();
					Console.WriteLine("{0}", @"-nusa");
					Console.WriteLine("{0}", @"  対象のアプリケーションを利用せずに文書変換を行います。");
					Console.WriteLine("{0}", @"  入力アプリケーションファイルがPDFファイルの時のみ有効です。");
					Console.WriteLine();
					Console.WriteLine("{0}", @"-matw");
					Console.WriteLine("{0}", @"  文書変換前にアプリケーションファイルを作業フォルダーに移動します。");
					Console.WriteLine("{0}", @"  -matw スイッチを指定する時は、-saf スイッチ、-sraf スイッチの何れかと -faf スイッチで変換処理後のアプリケーションファイル移動フォルダーなどを指定してください。");
					Console.WriteLine();
					Console.WriteLine("{0}", @"-wf 作業フォルダー名");
					Console.WriteLine("{0}", @"  文書変換で使用する作業フォルダーを指定します。書き込めるフォルダーを指定してください。");
					Console.WriteLine("{0}", @"  省略した時は exe のフォルダーを使用します。exe のフォルダーに書き込めない時は %LOCALAPPDATA%\BelvoRo\createDocumentFromAppFile を使用します。");
					// The printed note about the single worker reflects the code below: an entry
					// process reuses the running worker, and Worker replaces each job's -wf with
					// its own work folder.
					Console.WriteLine("{0}", @"  文書変換は PC で 1 つのワーカープロセスが順に行います。ワーカープロセスが動いている時は、そのワーカープロセスの作業フォルダーを使用します。");
					Console.WriteLine();
					Console.WriteLine("{0}", @"-saf 文書変換成功時の入力アプリケーションファイル移動フォルダー名");
					Console.WriteLine("{0}", @"  文書変換成功時のアプリケーションファイル移動フォルダーを指定します。");
					Console.WriteLine("{0}", @"  移動先フォルダーに同一ファイル名のファイルが存在する時は、ファイル名に連番を付与して重複しないファイル名で移動します。");
					Console.WriteLine("{0}", @"  移動先フォルダーが存在しない時はフォルダーを作成します。");
					Console.WriteLine("{0}", @"  -matw スイッチを指定した時のみ有効です。");
					Console.WriteLine();
					Console.WriteLine("{0}", @"-faf 文書変換失敗時の入力アプリケーションファイル移動フォルダー名");
					Console.WriteLine("{0}", @"  文書変換失敗時のアプリケーションファイル移動フォルダーを指定します。");
					Console.WriteLine("{0}", @"  移動先フォルダーに同一ファイル名のファイルが存在する時は、ファイル名に連番を付与して重複しないファイル名で移動します。");
					Console.WriteLine("{0}", @"  移動先フォルダーが存在しない時はフォルダーを作成します。");
					Console.WriteLine("{0}", @"  -matw スイッチを指定した時のみ有効です。");
					Console.WriteLine();
					Console.WriteLine("{0}", @"-sraf");
					Console.WriteLine("{0}", @"  文書変換成功時にアプリケーションファイルを削除します。");
					Console.WriteLine("{0}", @"  -matw スイッチを指定した時のみ有効です。");
					Console.WriteLine("{0}", @"  -saf スイッチが指定されていた時は無視されます。");
					Console.WriteLine();
					Console.WriteLine("{0}", @"-async");
					Console.WriteLine("{0}", @"  文書変換を非同期実行します。");
					Console.WriteLine("{0}", @"  文書変換を実行する別プロセスを起動後、自プロセスはすぐに終了します。");
					Console.WriteLine();
					Console.WriteLine("{0}", @"-pto 文書変換タイムアウト");
					Console.WriteLine("{0}", @"  文書変換のタイムアウト値を秒で指定します。");
					// The default shown comes from PROCESS_MAX_TIMEOUT, which is also the initial
					// value of ApplicationParameter.ProcessTimeout.
					Console.WriteLine("{0}", $@"  省略した際のデフォルト値は {PROCESS_MAX_TIMEOUT} です。");
					Console.WriteLine();
					Console.WriteLine("{0}", @"-slf ログファイル名");
					Console.WriteLine("{0}", @"  ログを出力するファイル名を指定します。");
					Console.WriteLine("{0}", @"  ログファイルが存在していた時は追加書き込みします。");
					Console.WriteLine("{0}", @"  ログファイルを出力するフォルダーが存在しない時はフォルダーを作成します。");
					Console.WriteLine();
					Console.WriteLine("{0}", @"-flf エラーログファイル名");
					Console.WriteLine("{0}", @"  エラーログを出力するファイル名を指定します。");
					Console.WriteLine("{0}", @"  エラーログファイルが存在していた時は追加書き込みします。");
					Console.WriteLine("{0}", @"  エラーログファイルを出力するフォルダーが存在しない時はフォルダーを作成します。");
					Console.WriteLine();
					Console.WriteLine("{0}", @"-z 結果ファイル名");
					Console.WriteLine("{0}", @"  処理結果を出力します。");
					Console.WriteLine("{0}", @"  結果ファイルが存在していた時は上書きします。");
					Console.WriteLine("{0}", @"  処理結果を出力するフォルダーが存在しない時はフォルダーを作成します。");
					Console.WriteLine();
					Console.WriteLine("{0}", @"-ec");
					Console.WriteLine("{0}", @"  終了コードと結果ファイルに出力されるエラーメッセージの一覧を出力します。");
					Console.WriteLine();
					return;
				}

				// The codes listed here are the same numbers passed to Result and
				// ResultWithWriteLog in this file, so a change to one should be mirrored in the
				// other.
				if (reclaimedArgs.ContainsKey(SWITCH_EXIT_CODE))
				{
					Console.WriteLine("============================================================================");
					Console.WriteLine("アプリケーションファイルをDocuWorks文書に変換                   {0}", version.ToString());
					Console.WriteLine("============================================================================");
					Console.WriteLine();
					Console.WriteLine("終了コードと結果ファイルに出力されるエラーメッセージ");
					Console.WriteLine();
					Console.WriteLine("※ 結果ファイルに出力されるメッセージの内容はオプションスイッチの指定によって変化します。以下は代表的なメッセージの例です。");
					Console.WriteLine();
					Console.WriteLine($@" 0");
					Console.WriteLine($@"正常終了");
					Console.WriteLine();
					Console.WriteLine($@" 1");
					Console.WriteLine($@"対象外のスイッチが指定されています。 'スイッチ'");
					Console.WriteLine();
					Console.WriteLine($@" 2");
					Console.WriteLine($@"入力アプリケーションファイルが指定されていません。");
					Console.WriteLine();
					Console.WriteLine($@" 3");
					Console.WriteLine($@"出力文書ファイルが指定されていません。");
					Console.WriteLine();
					Console.WriteLine($@" 4");
					Console.WriteLine($@"結果ファイルが指定されていません。");
					Console.WriteLine();
					Console.WriteLine($@" 5");
					Console.WriteLine($@"結果ファイルの書き込みに失敗しました。");
					Console.WriteLine();
					Console.WriteLine($@" 6");
					Console.WriteLine($@"入力アプリケーションファイルが存在しません。 '入力アプリケーションファイル名'");
					Console.WriteLine();
					Console.WriteLine($@" 7");
					Console.WriteLine($@"ログファイルが指定されていません。");
					Console.WriteLine();
					Console.WriteLine($@" 8");
					Console.WriteLine($@"エラーログファイルが指定されていません。");
					Console.WriteLine();
					Console.WriteLine($@" 9");
					Console.WriteLine($@"作業フォルダーが指定されていません。");
					Console.WriteLine();
					Console.WriteLine($@"10");
					Console.WriteLine($@"作業フォルダーの作成に失敗しました。 '作業フォルダー'");
					Console.WriteLine();
					Console.WriteLine($@"11");
					Console.WriteLine($@"文書変換成功時のアプリケーションファイル移動フォルダー、文書変換成功時にアプリケーションファイルを削除、何れも指定されていません。");
					Console.WriteLine();
					Console.WriteLine($@"12");
					Console.WriteLine($@"文書変換成功時のアプリケーションファイル移動フォルダーの作成に失敗しました。 '文書変換成功時のアプリケーションファイル移動フォルダー'");
					Console.WriteLine();
					Console.WriteLine($@"13");
					Console.WriteLine($@"文書変換失敗時のアプリケーションファイル移動フォルダーが指定されていません。");
					Console.WriteLine();
					Console.WriteLine($@"14");
					Console.WriteLine($@"文書変換失敗時のアプリケーションファイル移動フォルダーの作成に失敗しました。 '文書変換失敗時のアプリケーションファイル移動フォルダー'");
					Console.WriteLine();
					Console.WriteLine($@"15");
					Console.WriteLine($@"文書変換タイムアウトは{PROCESS_MIN_TIMEOUT}以上の整数を指定してください。 '文書変換タイムアウト'");
					Console.WriteLine();
					Console.WriteLine($@"16");
					Console.WriteLine($@"入力アプリケーションファイルを作業フォルダーへ移動する際にエラーが発生しました。");
					Console.WriteLine();
					Console.WriteLine($@"17");
					Console.WriteLine($@"入力アプリケーションファイルを作業フォルダーへコピーする際にエラーが発生しました。");
					Console.WriteLine();
					Console.WriteLine($@"18");
					Console.WriteLine($@"作業フォルダーのアプリケーションファイルを変換成功時のフォルダーへコピーする際にエラーが発生しました。");
					Console.WriteLine();
					Console.WriteLine($@"19");
					Console.WriteLine($@"作業フォルダーのアプリケーションファイルを変換失敗時のフォルダーへコピーする際にエラーが発生しました。");
					Console.WriteLine();
					Console.WriteLine($@"20");
					Console.WriteLine($@"作業フォルダーのアプリケーションファイルをアプリケーションファイル退避フォルダーへコピーする際にエラーが発生しました。");
					Console.WriteLine();
					Console.WriteLine($@"21");
					Console.WriteLine($@"作業フォルダーの文書ファイルを出力文書フォルダーへコピーする際にエラーが発生しました。");
					Console.WriteLine();
					Console.WriteLine($@"22");
					Console.WriteLine($@"文書変換タイムアウトが発生しました。 '入力アプリケーションファイル名'");
					Console.WriteLine();
					Console.WriteLine($@"23");
					Console.WriteLine($@"文書変換に失敗しました。 '入力アプリケーションファイル名'");
					Console.WriteLine();
					Console.WriteLine($@"24");
					Console.WriteLine($@"ジョブフォルダーの作成に失敗しました。 'ジョブフォルダー名'");
					Console.WriteLine();
					Console.WriteLine($@"25");
					Console.WriteLine($@"ワーカープロセス関連のエラーが発生しました。");
					Console.WriteLine();
					Console.WriteLine($@"99");
					Console.WriteLine($@"例外が発生しました。 'エラーメッセージ'");
					Console.WriteLine();
					return;
				}

				// Mode precedence is -async, then -worker, then -runner; with none of them the
				// process is a Sync entry process, so a job passed to a runner must not still
				// carry -async.
				mAppInfo.ApplicationType = ApplicationType.Sync;
				if (reclaimedArgs.ContainsKey(SWITCH_ASYNCHRONOUS))
				{
					mAppInfo.ApplicationType = ApplicationType.Async;
				}
				else if (reclaimedArgs.ContainsKey(SWITCH_WORKER))
				{
					mAppInfo.ApplicationType = ApplicationType.Worker;
				}
				else if (reclaimedArgs.ContainsKey(SWITCH_RUNNER))
				{
					mAppInfo.ApplicationType = ApplicationType.Runner;
				}

				if (reclaimedArgs.ContainsKey(SWITCH_JOB_ENTRY_PROCESS_ID))
				{
					// -jepid is taken only when it parses to a positive integer; anything else
					// leaves JobEntryProcessId at 0.
					if (0 < reclaimedArgs[SWITCH_JOB_ENTRY_PROCESS_ID].Count)
					{
						if (int.TryParse(reclaimedArgs[SWITCH_JOB_ENTRY_PROCESS_ID][0], out var processId) && 0 < processId)
						{
							mAppInfo.JobEntryProcessId = processId;
						}
					}
				}

				if (reclaimedArgs.ContainsKey(SWITCH_START_DATETIME))
				{
					if (0 < reclaimedArgs[SWITCH_START_DATETIME].Count)
					{
						// -sdt carries the entry process's DateTime ticks, so log lines written by
						// the worker and the runner show the start time of the process that
						// submitted the job; otherwise StartDateTime keeps its own construction
						// time.
						if (long.TryParse(reclaimedArgs[SWITCH_START_DATETIME][0], out var ticks))
						{
							mAppInfo.StartDateTime = ticks;
						}
					}
				}

				//------------------------------------------------------------
				// ここからは結果ファイルにエラーを記録できる
				//------------------------------------------------------------
				if (reclaimedArgs.ContainsKey(SWITCH_RESULT_FILENAME))
				{
					// An empty -z value counts as missing. When a name is given, Result(0, "")
					// immediately writes "0" to the file. If that write fails, Result throws, and
					// the catch at the end of Main returns quietly because ResultFileWriteError is
					// set.
					if (0 < reclaimedArgs[SWITCH_RESULT_FILENAME].Count && 0 < reclaimedArgs[SWITCH_RESULT_FILENAME][0].Length)
					{
						//------------------------------------------------------------
						mAppInfo.ResultFileName = reclaimedArgs[SWITCH_RESULT_FILENAME][0];
						//------------------------------------------------------------

						Result(0, @"");
					}
					else
					{
						// No result file name is set at this point, so code 4 goes only to the
						// console and the exit code.
						Result(4, @"結果ファイルが指定されていません。");
						return;
					}
				}

				//------------------------------------------------------------
				// ここからは結果ファイルの他にログファイルに記録できる
				//------------------------------------------------------------

				// ログファイル(通知: エラー)
				if (reclaimedArgs.ContainsKey(SWITCH_SUCCESS_LOG_FILENAME))
				{
					// Log files are read after the result file so that failures here (codes 7 and
					// 8) can still be recorded in the result file.
					if (0 < reclaimedArgs[SWITCH_SUCCESS_LOG_FILENAME].Count && 0 < reclaimedArgs[SWITCH_SUCCESS_LOG_FILENAME][0].Length)
					{
						//------------------------------------------------------------
						mAppInfo.StandardLogFileName = reclaimedArgs[SWITCH_SUCCESS_LOG_FILENAME][0];
						//------------------------------------------------------------
					}
					else
					{
						Result(7, @"ログファイルが指定されていません。");
						return;
					}
				}

				// エラーログファイル(通知: エラー)
				if (reclaimedArgs.ContainsKey(SWITCH_FAILURE_LOG_FILENAME))
				{
					if (0 < reclaimedArgs[SWITCH_FAILURE_LOG_FILENAME].Count && 0 < reclaimedArgs[SWITCH_FAILURE_LOG_FILENAME][0].Length)
					{
						//------------------------------------------------------------
						mAppInfo.FailureLogFileName = reclaimedArgs[SWITCH_FAILURE_LOG_FILENAME][0];
						//------------------------------------------------------------
					}
					else
					{
						Result(8, @"エラーログファイルが指定されていません。");
						return;
					}
				}

				//------------------------------------------------------------
				// ここからはログファイルにエラーを記録できる
				//------------------------------------------------------------
				if (0 < otherSwitches.Count)
				{
					// ParseArgs receives otherSwitches; any names found in it afterwards are
					// reported together as code 1, each prefixed with '-', e.g. "-x -y".
					ResultWithWriteLog(1, @"対象外のスイッチが指定されています。 " + string.Join(" ", otherSwitches.Select(a => @"-" + a)));
					return;
				}

				// The default work folder is computed before -wf is checked, so a worker launched
				// without -wf would use the same exe or local-data folder.
				appParam.WorkFolderName = DefaultWorkFolderName();
				if (reclaimedArgs.ContainsKey(SWITCH_WORK_FOLDERNAME))
				{
					if (0 < reclaimedArgs[SWITCH_WORK_FOLDERNAME].Count && 0 < reclaimedArgs[SWITCH_WORK_FOLDERNAME][0].Length)
					{
						// A missing work folder is created here; a creation failure ends the run
						// with code 10 before any job folder is touched.
						appParam.WorkFolderName = reclaimedArgs[SWITCH_WORK_FOLDERNAME][0];

						// 作業フォルダー
						//------------------------------------------------------------
						if (!Directory.Exists(appParam.WorkFolderName))
						{
							try
							{
								Directory.CreateDirectory(appParam.WorkFolderName);
							}
							catch
							{
								ResultWithWriteLog(10, @"作業フォルダーの作成に失敗しました。 '" + appParam.WorkFolderName + "'");
								return;
							}
						}
						//------------------------------------------------------------
					}
					else
					{
						ResultWithWriteLog(9, @"作業フォルダーが指定されていません。");
						return;
					}
				}

				//------------------------------------------------------------
				// ワーカー以外で行う引数の解析
				//------------------------------------------------------------
				if (mAppInfo.ApplicationType != ApplicationType.Worker)
				{
					// 入力アプリケーションファイル
					if (reclaimedArgs.ContainsKey(SWITCH_INPUT_APP_FILENAME) && 0 < reclaimedArgs[SWITCH_INPUT_APP_FILENAME].Count && 0 < reclaimedArgs[SWITCH_INPUT_APP_FILENAME][0].Length)
					{
						appParam.InputApplicationFileName = reclaimedArgs[SWITCH_INPUT_APP_FILENAME][0];
						// The runner also passes this check; for a -matw job its -i has been
						// rewritten to the copy inside the job folder, so that copy must still
						// exist.
						if (!File.Exists(appParam.InputApplicationFileName))
						{
							ResultWithWriteLog(6, @"入力アプリケーションファイルが存在しません。 '" + appParam.InputApplicationFileName + "'");
							return;
						}
					}
					else
					{
						ResultWithWriteLog(2, @"入力アプリケーションファイルが指定されていません。");
						return;
					}

					// 出力文書ファイル
					if (reclaimedArgs.ContainsKey(SWITCH_OUTPUT_DOCUMENT_FILENAME) && 0 < reclaimedArgs[SWITCH_OUTPUT_DOCUMENT_FILENAME].Count && 0 < reclaimedArgs[SWITCH_OUTPUT_DOCUMENT_FILENAME][0].Length)
					{
						// Only a non-empty name is required here; when the file already exists,
						// Runner picks a numbered name such as out_0001.xdw.
						appParam.OutputDocumentFileName = reclaimedArgs[SWITCH_OUTPUT_DOCUMENT_FILENAME][0];
					}
					else
					{
						ResultWithWriteLog(3, @"出力文書ファイルが指定されていません。");
						return;
					}

					if (reclaimedArgs.ContainsKey(SWITCH_WRITE_ORIGINAL_FILE))
					{
						appParam.WithOriginal = true;
					}

					if (reclaimedArgs.ContainsKey(SWITCH_NOT_USE_SPECIFIED_APP))
					{
						appParam.NoUseSpecifiedApp = true;
					}

					// 文書変換成功時のアプリケーションファイル移動フォルダー
					if (reclaimedArgs.ContainsKey(SWITCH_SUCCESS_APP_FOLDERNAME))
					{
						if (0 < reclaimedArgs[SWITCH_SUCCESS_APP_FOLDERNAME].Count && 0 < reclaimedArgs[SWITCH_SUCCESS_APP_FOLDERNAME][0].Length)
						{
							appParam.SuccessApplicationFolder = reclaimedArgs[SWITCH_SUCCESS_APP_FOLDERNAME][0];
							// The success folder is created up front so that a bad path fails
							// before conversion, not after the document has been written.
							if (!Directory.Exists(appParam.SuccessApplicationFolder))
							{
								try
								{
									Directory.CreateDirectory(appParam.SuccessApplicationFolder);
								}
								catch
								{
									ResultWithWriteLog(12, @"文書変換成功時のアプリケーションファイル移動フォルダーの作成に失敗しました。 '" + appParam.SuccessApplicationFolder + "'");
									return;
								}
							}
						}
						else
						{
							ResultWithWriteLog(10, @"文書変換成功時のアプリケーションファイル移動フォルダーが指定されていません。");
							return;
						}
					}

					// 文書変換失敗時のアプリケーションファイル移動フォルダー
					if (reclaimedArgs.ContainsKey(SWITCH_FAILURE_APP_FOLDERNAME))
					{
						if (0 < reclaimedArgs[SWITCH_FAILURE_APP_FOLDERNAME].Count && 0 < reclaimedArgs[SWITCH_FAILURE_APP_FOLDERNAME][0].Length)
						{
							appParam.FailureApplicationFolder = reclaimedArgs[SWITCH_FAILURE_APP_FOLDERNAME][0];
							if (!Directory.Exists(appParam.FailureApplicationFolder))
							{
								try
								{
									Directory.CreateDirectory(appParam.FailureApplicationFolder);
								}
								catch
								{
									ResultWithWriteLog(14, @"文書変換失敗時のアプリケーションファイル移動フォルダーの作成に失敗しました。 '" + appParam.FailureApplicationFolder + "'");
									return;
								}
							}
						}
						else
						{
							ResultWithWriteLog(13, @"文書変換失敗時のアプリケーションファイル移動フォルダーが指定されていません。");
							return;
						}
					}

					if (reclaimedArgs.ContainsKey(SWITCH_SUCCESS_REMOVE_APP_FILE))
					{
						appParam.SuccessRemoveApplicationFile = true;
					}

					// 作業フォルダーへの移動
					if (reclaimedArgs.ContainsKey(SWITCH_MOVE_APP_FILE_TO_WORK_FOLDER))
					{
						appParam.MoveApplicationFileToWorkFolder = true;

						// With -matw the input leaves its original place, so a destination for
						// both outcomes is required: -saf or -sraf for success (else code 11) and
						// -faf for failure (else code 13).
						if (appParam.SuccessApplicationFolder.Length == 0 && !appParam.SuccessRemoveApplicationFile)
						{
							ResultWithWriteLog(11, @"文書変換成功時のアプリケーションファイル移動フォルダー、文書変換成功時にアプリケーションファイルを削除、何れも指定されていません。");
							return;
						}

						// When both are given, -saf wins: for "-matw -saf ok -sraf -faf ng",
						// SuccessRemoveApplicationFile is reset to false and the file is copied to
						// ok.
						if (0 < appParam.SuccessApplicationFolder.Length)
						{
							appParam.SuccessRemoveApplicationFile = false;
						}

						if (appParam.FailureApplicationFolder.Length == 0)
						{
							ResultWithWriteLog(13, @"文書変換失敗時のアプリケーションファイル移動フォルダーが指定されていません。");
							return;
						}
					}

					// 文書変換タイムアウト
					if (reclaimedArgs.ContainsKey(SWITCH_PROCESS_TIME_OUT) && 0 < reclaimedArgs[SWITCH_PROCESS_TIME_OUT].Count)
					{
						// For example, "-pto 5" or "-pto abc" end with code 15, while "-pto 30"
						// sets 30 s and marks the timeout as specified. Runner then leaves it
						// unchanged instead of deriving it from the PDF page count.
						if (int.TryParse(reclaimedArgs[SWITCH_PROCESS_TIME_OUT][0], out var processTimeout) && PROCESS_MIN_TIMEOUT <= processTimeout)
						{
							appParam.ProcessTimeout = processTimeout;
							appParam.ProcessTimeoutIsSpecified = true;
						}
						else
						{
							ResultWithWriteLog(15, $@"文書変換タイムアウトは{PROCESS_MIN_TIMEOUT}以上の整数を指定してください。 '{reclaimedArgs[SWITCH_PROCESS_TIME_OUT][0]}'");
							return;
						}
					}
				}

				//------------------------------------------------------------
				// ランナー
				//------------------------------------------------------------
				if (mAppInfo.ApplicationType == ApplicationType.Runner)
				{
					// A runner is started by the worker and converts the job directly; it opens
					// neither the job-entry mapped file nor the worker mutex.
					Runner(appParam);
				}
				else
				{
					//------------------------------------------------------------
					// 別プロセス用のMemoryMappedFile
					//------------------------------------------------------------
					mAppInfo.JobEntryMemoryMappedFile = new Library.IPC.MemoryMappedFile($@"{mAppInfo.EntryProcessName}.IPC.JobEntry", null);

					// The mutex name is built from the executable name, so every process of this
					// program refers to the same worker mutex. Holding it marks the running
					// worker; being able to take it means no worker holds it.
					mAppInfo.WorkerMutex = new Library.Tasks.Mutex($@"{mAppInfo.EntryProcessName}.Mutex.Worker");

					// ワーカー
					if (mAppInfo.ApplicationType == ApplicationType.Worker)
					{
						// Polls for up to WORKER_LAUNCH_TIME_TO_FINISH ms, every JOB_SEND_INTERVAL
						// ms. Only the worker that takes the mutex runs Worker; a surplus worker
						// started by another entry process just exits.
						if (Library.Standard.Retry(() => mAppInfo.WorkerMutex.WaitOneNonBlocking(), WORKER_LAUNCH_TIME_TO_FINISH, JOB_SEND_INTERVAL))
						{
							Worker(appParam);
						}
						else if (mAppInfo.Debug)
						{
							WriteLog(0, string.Join("\t", $@"[DEBUG]", $@"ワーカーが存在するので終了"), true);
						}
					}
					else
					{
						// コマンド引数を出力
						var split = Library.Standard.SplitExecuteFileNameAndParametersInCommandString(Environment.CommandLine);
						// split[1] is the argument part of the command line; it is logged only
						// when the command line had any.
						if (1 < split.Length)
						{
							WriteLog(0, $"コマンド引数: " + split[1], true);
						}

						// The entry process creates the queue folder as well, so a failure to
						// create it is reported (code 24) to the submitting caller rather than
						// only in the worker's logs.
						var jobQueueFolderName = Library.IO.Path.Combine(appParam.WorkFolderName, mAppInfo.JobQueueFolderName);
						try
						{
							Directory.CreateDirectory(jobQueueFolderName);
						}
						catch
						{
							ResultWithWriteLog(24, @"ジョブキューフォルダーの作成に失敗しました。 '" + jobQueueFolderName + "'");
							return;
						}

						//------------------------------------------------------------
						// ワーカーを起動
						//------------------------------------------------------------
						var workerParam = new Dictionary<string, List<string>>()
						{
							{ SWITCH_WORK_FOLDERNAME, new List<string> { appParam.WorkFolderName } },
							{ SWITCH_WORKER, new List<string>() },
						};
						if (reclaimedArgs.ContainsKey(SWITCH_SUCCESS_LOG_FILENAME))
						{
							workerParam[SWITCH_SUCCESS_LOG_FILENAME] = reclaimedArgs[SWITCH_SUCCESS_LOG_FILENAME];
						}
						if (reclaimedArgs.ContainsKey(SWITCH_FAILURE_LOG_FILENAME))
						{
							workerParam[SWITCH_FAILURE_LOG_FILENAME] = reclaimedArgs[SWITCH_FAILURE_LOG_FILENAME];
						}
						if (mAppInfo.Debug)
						{
							workerParam[SWITCH_DEBUG] = new List<string>();
						}
						string workerArguments = Library.Standard.ConvertParameterToArgumentsString(workerParam, true);

						var workerLaunched = false;
						// Up to three launch attempts. Each attempt starts a new process even when
						// a worker already runs; that extra process fails to take WorkerMutex and
						// exits, while the check below still sees the mutex held.
						foreach (var _1 in Library.Standard.Range(3)) // リトライ
						{
							using (var p = Library.API.Process.StartWithoutInheritingHandles(mAppInfo.EntryFileName, workerArguments))
							{
								if (mAppInfo.Debug)
								{
									WriteLog(0, string.Join("\t", $@"[DEBUG]", $@"ワーカーを起動: {p.Id}"), true);
								}

								// ワーカーが再起動される時のために一定時間待つ
								Task.Delay(JOB_SEND_INTERVAL).Wait();

								// Counts consecutive polls in which WorkerMutex could not be
								// taken, i.e. polls where some worker was holding it.
								var unableToAcquireCounter = 0;

								// Polled for up to 1000 ms every 100 ms. The launch mutex keeps
								// entry processes from probing WorkerMutex at the same moment. If
								// this process can take WorkerMutex, no worker holds it, so it
								// releases it, resets the counter and keeps waiting. Otherwise the
								// counter grows, and the third failed take in a row counts as a
								// confirmed launch.
								workerLaunched = Library.Standard.Retry(() =>
								{
									using (var workerLaunchingMutex = new Library.Tasks.Mutex($@"{mAppInfo.EntryProcessName}.Mutex.LanunchWorker"))
									{
										// If another entry process holds the launch mutex for more
										// than 10 ms, this poll is skipped without touching the
										// counter.
										if (!workerLaunchingMutex.WaitOne(10))
										{
											return false;
										}

										if (mAppInfo.WorkerMutex.WaitOneNonBlocking())
										{
											mAppInfo.WorkerMutex.ReleaseMutex();

											// ワーカー再起動の可能性を考慮し、再度ワーカーのミューテックス取得チェックを行うためカウントを 0 にする
											unableToAcquireCounter = 0;

											if (mAppInfo.Debug)
											{
												WriteLog(0, string.Join("\t", $@"[DEBUG]", $@"ワーカーの起動を確認できなかった"), true);
											}
											return false;
										}
									}

									// For example, polls at 0, 100 and 200 ms that all fail to
									// take the mutex give counter values 1, 2 and 3, and only the
									// third returns true; one successful take in between restarts
									// the count from 0.
									if (2 < ++unableToAcquireCounter)
									{
										// ワーカー再起動の可能性を考慮して、ワーカーのミューテックス取得チェックが連続して成功する場合のみ true とする
										if (mAppInfo.Debug)
										{
											WriteLog(0, string.Join("\t", $@"[DEBUG]", $@"ワーカーの起動を確認した"), true);
										}
										return true;
									}
									return false;

								}, WORKER_LAUNCH_TIME_TO_FINISH, JOB_SEND_INTERVAL);

								// Leaving the loop here still disposes the Process object through
								// the using block; the worker keeps running.
								if (workerLaunched)
								{
									break;
								}
							}

							// ワーカーの起動処理中にワーカーが終了しているかも知れないので、リトライ前に一定時間待つ
							Task.Delay(JOB_SEND_INTERVAL).Wait();
						}

						// All three attempts failed to see a worker holding the mutex, so the job
						// is never sent.
						if (!workerLaunched)
						{
							ResultWithWriteLog(25, @"ワーカープロセスの起動待ちでタイムアウトが発生しました。");
							return;
						}

						// ワーカーの終了処理中に新しいジョブフォルダーの追加を行うと、ワーカーに認識されなくなるから一定時間だけ待つ
						Task.Delay(JOB_SEND_INTERVAL * 1).Wait();
						//------------------------------------------------------------

						//------------------------------------------------------------
						// 開始日時をワーカーへの引数に設定する
						//------------------------------------------------------------
						reclaimedArgs[SWITCH_START_DATETIME] = new List<string>() { mAppInfo.StartDateTime.ToString() };

						// 同期変換
						if (mAppInfo.ApplicationType == ApplicationType.Sync)
						{
							// Only Sync jobs carry the entry's process id. The worker uses it to
							// open a mapped file named after that id and send alive and
							// runnerFinished messages; Async jobs get no replies.
							reclaimedArgs[SWITCH_JOB_ENTRY_PROCESS_ID] = new List<string>() { mAppInfo.EntryProcess.Id.ToString() };
						}

						//------------------------------------------------------------
						// ワーカーへジョブ情報(文字列)を通知
						//------------------------------------------------------------
						var simpleArguments = Library.Standard.ConvertParameterToSimpleArgumetsFormat(reclaimedArgs);
						// The worker reads this at the top of its loop and turns it into a job
						// folder; the job keeps -z, so the runner later writes the same result
						// file this process names.
						mAppInfo.JobEntryMemoryMappedFile.Write(simpleArguments);
						WriteLog(0, $"ワーカーにジョブ情報通知", true);

						// Only Async and Sync reach this switch, since Worker and Runner branched
						// off earlier.
						switch (mAppInfo.ApplicationType)
						{
							// 非同期変換
							case ApplicationType.Async:
								{
									// 作業用フォルダーへ移動される時
									if (!string.IsNullOrWhiteSpace(appParam.InputApplicationFileName) && appParam.MoveApplicationFileToWorkFolder)
									{
										// メモリ配置ファイルでジョブ情報(文字列)を渡しているので、
										// ワーカーが入力ファイルを移動するまで少しだけ待つ
										Library.Standard.Retry(() =>
										{
											// The worker moves a -matw input into the job folder;
											// the file's disappearance from its original path is
											// the sign that the move happened. The Retry result is
											// ignored, so after 10 s this process still reports
											// code 0.
											if (!File.Exists(appParam.InputApplicationFileName))
											{
												WriteLog(0, $@"入力アプリケーションファイルの移動を検知", true);
												return true;
											}
											return false;
										}, INPUT_FILE_EXISTS_CHECK_TIMEOUT, INPUT_FILE_EXISTS_CHECK_INTERVAL);
									}

									ResultWithWriteLog(0, @"非同期プロセス終了");
								}
								break;

							// 同期変換
							case ApplicationType.Sync:
								{
									// The name is the template filled with this process's id, e.g.
									// "createDocumentFromAppFile.IPC.JobMessage.1234", the same
									// name the worker opens in CreateJobFolder.
									using (var runnerMessageLoopMappedFile = new Library.IPC.MemoryMappedFile(string.Format(mAppInfo.JobMessageMemoryMappedFileNameTemplate, mAppInfo.EntryProcess.Id), null))
									{
										if (mAppInfo.Debug)
										{
											WriteLog(0, string.Join("\t", $@"[DEBUG]", $@"ランナー終了待ち"), true);
										}

										//////////////////////////////////////////////////
										// メッセージループ
										//////////////////////////////////////////////////
										var reSplitLine = new Regex(@"^([^\t]*)(?:\t(.*))?$");
										// Measures the time since the last message from the
										// worker; it is restarted on every alive message.
										var watch = Stopwatch.StartNew();

										var runnerFinished = false;

										for (; ; )
										{
											foreach (var json in runnerMessageLoopMappedFile.Read(20, true, 10000))
											{
												// Each message is "name" or "name<TAB>body"; group 1
												// is the text before the first tab and group 2 the
												// rest, empty when no tab is present.
												var matchRunner = reSplitLine.Match(json);
												if (matchRunner.Success)
												{
													var messageName = matchRunner.Groups[1].Value;
													var messageBody = matchRunner.Groups[2].Value;
													switch (messageName)
													{
														// Any alive message, with or without a body, counts
														// as proof the worker is still running.
														case @"alive":
															watch.Restart();
															if (!string.IsNullOrEmpty(messageBody) && mAppInfo.Debug)
															{
																WriteLog(0, string.Join("\t", $@"[DEBUG]", $@"受信: 生存通知: " + messageBody), true);
															}
															break;
														case @"runnerFinished":
															// The body is the runner's exit code, or 16 when the
															// worker failed to move the input. A non-numeric
															// body leaves ExitCode unchanged, and this process
															// does not rewrite the result file.
															if (!string.IsNullOrEmpty(messageBody) && int.TryParse(messageBody, out var exitCode))
															{
																Environment.ExitCode = exitCode;
															}
															WriteLog(0, $@"ランナープロセス終了検知 同期プロセス終了", true);
															WriteLog(0, $@"終了コード: {Environment.ExitCode}", true);
															runnerFinished = true;
															break;
													}

													if (runnerFinished)
													{
														break;
													}
												}
											}

											if (runnerFinished)
											{
												break;
											}

											// Reached only when a full pass brought no
											// runnerFinished; after 10 s without an alive message
											// the process reports code 25 and stops waiting.
											if (SYNC_TIME_TO_FINISH < watch.ElapsedMilliseconds)
											{
												ResultWithWriteLog(25, @"ワーカープロセスとの通信でタイムアウトが発生しました。");
												break;
											}
											Task.Delay(MESSAGE_LOOP_INTERVAL).Wait();
										}
									}
								}
								break;
						}
					}
				}
			}
			catch (Exception ex)
			{
				// When the result file could not be written, Result has already printed the
				// message and set exit code 5. Calling it again would throw once more, so the
				// process ends here.
				if (mAppInfo.ResultFileWriteError)
				{
					return;
				}
				// The exception text, including its stack trace, is flattened onto one line so
				// that the result file keeps its "code, then message" layout.
				ResultWithWriteLog(99, @"例外が発生しました。 " + ReplaceLineFeedToSpace($@"{ex}"));
			}
			finally
			{
				// Disposal errors are ignored so that the exit code set above is kept; WorkerMutex
				// may already be null if Worker released it.
				try
				{
					mAppInfo.JobEntryMemoryMappedFile?.Dispose();
				}
				catch { }
				try
				{
					mAppInfo.WorkerMutex?.Dispose();
				}
				catch { }
			}
		}

		/// <summary>
		/// Main loop of the single worker. Each pass reads newly submitted jobs, sends alive
		/// messages, inspects the queue, and either starts a runner for the oldest job folder or
		/// finishes the job whose runner has exited. It sleeps WORKER_LOOP_INTERVAL between passes,
		/// runs at most one runner at a time, and exits after an idle period.
		/// </summary>
		private static void Worker(ApplicationParameter appParam)
		{
			WriteLog(0, $"ワーカー開始", true);

			var jobBaseFolderName = Library.IO.Path.Combine(appParam.WorkFolderName, mAppInfo.JobBaseFolderName);
			var jobQueueFolderName = Library.IO.Path.Combine(appParam.WorkFolderName, mAppInfo.JobQueueFolderName);
			var jobWorkFolderName = Library.IO.Path.Combine(appParam.WorkFolderName, mAppInfo.JobWorkFolderName);

			// Removes runner work folders left by processes that no longer exist before any new
			// runner is started.
			CleanUpWorkFolder(jobWorkFolderName);

			try
			{
				Directory.CreateDirectory(jobQueueFolderName);
			}
			catch
			{
				ResultWithWriteLog(24, @"ジョブキューフォルダーの作成に失敗しました。 '" + jobQueueFolderName + "'");
				return;
			}

			try
			{
				Directory.CreateDirectory(jobWorkFolderName);
			}
			catch
			{
				ResultWithWriteLog(24, @"ジョブ作業フォルダーの作成に失敗しました。 '" + jobWorkFolderName + "'");
				return;
			}

			//--------------------------------------------------------------------------------
			// 同期プロセスとの通信に使うMemoryMappedFile
			//--------------------------------------------------------------------------------
			var jobMessageMemoryMappedFiles = new Dictionary<int, Library.IPC.MemoryMappedFile>();
			//--------------------------------------------------------------------------------

			var aliveWatch = Stopwatch.StartNew();
			// Null while jobs or waiting Sync processes exist; it is started when both are gone
			// and measures how long the worker has been idle.
			Stopwatch isAbsentJobWatch = null;
			// The one runner in progress; null means the next queued job folder may be started.
			Process runnerProcess = null;
			string currentJobFolderName = null;
			// Failure folder of the running job, kept so that files left in its in folder can be
			// rescued there once the runner exits.
			string currentFailureApplicationFolder = string.Empty;
			// Process id of the Sync entry waiting on the running job, or 0 for Async jobs.
			var currentEntryProcessId = 0;

			// ジョブフォルダー名の後ろに~*を付けて整列するための正規表現
			var reJobFolderOrder = new Regex(@"(.*)~(\d+)$");

			// ワーカーのループ
			for (; ; )
			{
				//--------------------------------------------------------------------------------
				// ジョブを受信する
				//--------------------------------------------------------------------------------
				foreach (var simpleArguments in mAppInfo.JobEntryMemoryMappedFile.Read(20, true, 10000))
				{
					// CreateJobFolder returns null for empty messages and for jobs whose setup
					// failed; those are not logged here.
					var jobFolderName = CreateJobFolder(simpleArguments);
					if (!string.IsNullOrEmpty(jobFolderName))
					{
						WriteLog(0, $"ジョブ情報受信 & ジョブフォルダー作成: " + jobFolderName, true);
					}
				}
				//--------------------------------------------------------------------------------

				//--------------------------------------------------------------------------------
				// 同期プロセスへ生存通知
				//--------------------------------------------------------------------------------
				if (ALIVE_NOTIFICATION_INTERVAL < aliveWatch.ElapsedMilliseconds)
				{
					// Every registered Sync process gets an alive message about once per second,
					// each with the same timestamp, so their 10 s watchdogs keep restarting while
					// their jobs wait in the queue.
					var now = DateTime.Now;
					foreach (var kv in jobMessageMemoryMappedFiles)
					{
						var (processId, memoryMappedFile) = kv;
						memoryMappedFile.Write(string.Join("\t", $@"alive", $@"worker: {now:yyyy/MM/dd HH:mm:ss.fff}"));
					}
					aliveWatch.Restart();
				}
				//--------------------------------------------------------------------------------

				//--------------------------------------------------------------------------------
				// キューにジョブがあるか確認
				//--------------------------------------------------------------------------------
				var queue = Library.IO.Folder.EnumerateGlobFiles(jobQueueFolderName, "*", Library.IO.SearchOption.TargetFolder).OrderBy(a =>
				{
					// "*~2" を "*~00000002" に変換して整列する
					var m = reJobFolderOrder.Match(a);
					// Names without a ~n suffix sort as they are.
					if (!m.Success)
					{
						return a;
					}
					// Pads the serial to eight digits so that, for example, "X~10" sorts after
					// "X~9" rather than before "X~2"; together with the timestamp names this gives
					// oldest-first order.
					return $@"{m.Groups[1].Value}~{m.Groups[2].Value.PadLeft(8, '0')}";
				});

				// The queue is a deferred query, so Count() here and First() below each enumerate
				// the queue folder again.
				if (queue.Count() == 0)
				{
					// ジョブフォルダーが無い & 待機中の同期プロセスも無い
					if (jobMessageMemoryMappedFiles.Count == 0)
					{
						// ワーカーを終了してよいと思われる時間が経過したか
						if (isAbsentJobWatch == null)
						{
							isAbsentJobWatch = Stopwatch.StartNew();

							if (mAppInfo.Debug)
							{
								WriteLog(0, string.Join("\t", $@"[DEBUG]", $@"ジョブフォルダーは存在しない & 待機中の同期プロセスは存在しない: 終了タイマー開始"), true);
							}
						}

						// With no job and no waiting Sync process for 15 s, the worker tears down.
						// The non-recursive Directory.Delete calls remove the folders only when
						// they are empty, and their failures are ignored.
						if (WORKER_TIME_TO_FINISH < isAbsentJobWatch.ElapsedMilliseconds)
						{
							//--------------------------------------------------------------------------------
							// ワーカー終了
							//  作業フォルダーとジョブフォルダーを削除してミューテックスを解放する。
							//--------------------------------------------------------------------------------
							try
							{
								Directory.Delete(jobWorkFolderName);
							}
							catch { }
							try
							{
								Directory.Delete(jobQueueFolderName);
							}
							catch { }

							try
							{
								Directory.Delete(jobBaseFolderName);
							}
							catch { }
							try
							{
								mAppInfo.WorkerMutex.Dispose();
								// Set to null so the dispose in Main's finally block does nothing;
								// a new entry process can now take the mutex and launch a fresh
								// worker.
								mAppInfo.WorkerMutex = null;
							}
							catch { }
							//--------------------------------------------------------------------------------

							break;
						}
					}
				}
				else
				{
					// ジョブフォルダーがある間はワーカーは終了しない。
					if (isAbsentJobWatch != null)
					{
						// Any queued job cancels the idle timer; it restarts from zero the next
						// time the queue is empty.
						isAbsentJobWatch.Stop();
						isAbsentJobWatch = null;

						if (mAppInfo.Debug)
						{
							WriteLog(0, string.Join("\t", $@"[DEBUG]", $@"ジョブフォルダー検出: 終了タイマー停止"), true);
						}
					}

					//--------------------------------------------------------------------------------
					// ランナープロセスの生存チェック
					//--------------------------------------------------------------------------------
					if (runnerProcess == null)
					{
						// A single-pass loop used only so that the checks below can stop with
						// break.
						foreach (var _1 in Library.Standard.Range(1)) // break 用
						{
							// ジョブフォルダーを一つ取得する
							var nextJobFolderFullName = queue.First();
							var argumentsFileName = Library.IO.Path.Combine(nextJobFolderFullName, JOB_ARGUMENTS_FILE_NAME);

							// 起動パラメーターを連携するファイルが無い時は作成中なので起動しない
							if (!File.Exists(argumentsFileName))
							{
								// CreateJobFolder writes arguments.txt last, so a missing file
								// means the folder is still being filled; it is checked again on
								// the next pass.
								break;
							}

							// 起動パラメーターを読み込む
							string simpleArguments = null;
							// Uses Retry's default timing to ride out a read that fails while the
							// file is still held open.
							Library.Standard.Retry(() =>
							{
								try
								{
									simpleArguments = File.ReadAllText(argumentsFileName);
									return true;
								}
								catch { }
								return false;
							});

							// An unreadable or empty file leaves the folder in the queue, and it
							// is tried again on the next pass.
							if (string.IsNullOrEmpty(simpleArguments))
							{
								break;
							}
							WriteLog(0, $@"ジョブフォルダー検出: " + nextJobFolderFullName, true);

							// 起動パラメーターを解釈する
							var jobParam = Library.Standard.ConvertSimpleArgumetsFormatToParameter(simpleArguments);

							// Parsed with the same rule as CreateJobFolder, so this id matches the
							// key under which the message file was registered.
							currentEntryProcessId = 0;
							if (jobParam.ContainsKey(SWITCH_JOB_ENTRY_PROCESS_ID) && 0 < jobParam[SWITCH_JOB_ENTRY_PROCESS_ID].Count)
							{
								if (!int.TryParse(jobParam[SWITCH_JOB_ENTRY_PROCESS_ID][0], out currentEntryProcessId) || 0 >= currentEntryProcessId)
								{
									currentEntryProcessId = 0;
								}
							}

							// -async and -worker must be removed because Main checks them before
							// -runner; a child given "-async -runner" would otherwise act as an
							// Async entry instead of a runner.
							if (jobParam.ContainsKey(SWITCH_ASYNCHRONOUS))
							{
								jobParam.Remove(SWITCH_ASYNCHRONOUS);
							}
							if (jobParam.ContainsKey(SWITCH_WORKER))
							{
								jobParam.Remove(SWITCH_WORKER);
							}
							jobParam[SWITCH_RUNNER] = new List<string>();

							// 作業フォルダーをワーカーの作業フォルダーに置き換える
							if (jobParam.ContainsKey(SWITCH_WORK_FOLDERNAME) && 0 < jobParam[SWITCH_WORK_FOLDERNAME].Count)
							{
								if (!string.Equals(jobParam[SWITCH_WORK_FOLDERNAME][0], appParam.WorkFolderName, StringComparison.OrdinalIgnoreCase))
								{
									// 置き換わったことがわかるようにログを残す
									WriteLog(0, $@"ジョブの作業フォルダーをワーカーの作業フォルダーに置き換えます。 '" + jobParam[SWITCH_WORK_FOLDERNAME][0] + @"' '" + appParam.WorkFolderName + @"'", true);
								}
							}
							// The runner always uses the worker's work folder, so its work folder
							// lands under the job~<machine>\work folder that CleanUpWorkFolder
							// scans.
							jobParam[SWITCH_WORK_FOLDERNAME] = new List<string>() { appParam.WorkFolderName };

							// 起動パラメーターを文字列の引数に変換
							string runnerArguments = Library.Standard.ConvertParameterToArgumentsString(jobParam, true);

							//--------------------------------------------------------------------------------
							// ランナープロセスの起動
							//--------------------------------------------------------------------------------
							//   ハンドルを継承せずに起動する。
							runnerProcess = Library.API.Process.StartWithoutInheritingHandles(mAppInfo.EntryFileName, runnerArguments);
							// Set together with runnerProcess, so the exit branch can tell which
							// folder to rescue and delete.
							currentJobFolderName = nextJobFolderFullName;
							currentFailureApplicationFolder = jobParam.ContainsKey(SWITCH_FAILURE_APP_FOLDERNAME) && 0 < jobParam[SWITCH_FAILURE_APP_FOLDERNAME].Count ? jobParam[SWITCH_FAILURE_APP_FOLDERNAME][0] : string.Empty;
							WriteLog(0, $"ランナープロセス引数: " + runnerArguments, true);
							WriteLog(0, $"ランナープロセス生成: {runnerProcess.Id}", true);
							//--------------------------------------------------------------------------------
						}
					}
					else if (runnerProcess.HasExited)
					{
						// Runs on the first pass after the runner has exited;
						// RescueInputApplicationFiles returns true when nothing is left in the
						// job's in folder or everything could be moved out.
						WriteLog(0, $"ランナープロセス終了検知: {runnerProcess.Id}", true);

						// ジョブフォルダーに残っている入力ファイルを救済する
						if (RescueInputApplicationFiles(currentJobFolderName, currentFailureApplicationFolder, jobBaseFolderName))
						{
							// 入力ファイルがないか、移動できた場合はジョブフォルダーを削除する
							try
							{
								Directory.Delete(currentJobFolderName, true);
							}
							catch
							{
								// A folder that cannot be deleted stays in the queue and is picked
								// up again by queue.First() on a later pass.
								WriteLog(1, @"ジョブフォルダーの削除に失敗しました。 '" + currentJobFolderName + @"'", true);
							}
						}

						//--------------------------------------------------------------------------------
						// 同期プロセスへ完了通知する
						//--------------------------------------------------------------------------------
						if (0 < currentEntryProcessId && jobMessageMemoryMappedFiles.ContainsKey(currentEntryProcessId))
						{
							// Sends the runner's exit code and removes the message file from the
							// dictionary. Once the dictionary and the queue are both empty, the
							// idle timer can start.
							var memoryMappedFile = jobMessageMemoryMappedFiles[currentEntryProcessId];
							memoryMappedFile.Write(string.Join("\t", $@"runnerFinished", $@"{runnerProcess.ExitCode}"));
							memoryMappedFile.Dispose();
							jobMessageMemoryMappedFiles.Remove(currentEntryProcessId);
						}
						//--------------------------------------------------------------------------------

						// 次のジョブフォルダーのランナープロセスを生成できるようにランナープロセス情報を初期化する。
						runnerProcess.Dispose();
						// Clearing these lets the next pass start a runner for the next queued
						// folder.
						runnerProcess = null;
						currentEntryProcessId = 0;
					}
				}

				//--------------------------------------------------------------------------------

				// 一定時間待機
				Task.Delay(WORKER_LOOP_INTERVAL).Wait();
			}

			// Reached only through the idle shutdown branch.
			WriteLog(0, $"ワーカー終了", true);

			// 受信したジョブ情報からジョブフォルダーを作成する
			string CreateJobFolder(string simpleArguments)
			{
				// Turns one received message into a queued job folder and returns its path, or
				// null when the message is empty or setup failed.
				if (string.IsNullOrEmpty(simpleArguments))
				{
					return null;
				}

				var jobParam = Library.Standard.ConvertSimpleArgumetsFormatToParameter(simpleArguments);

				// 0 means the job came from an Async process and nobody waits for replies.
				var entryProcessId = 0;
				if (jobParam.ContainsKey(SWITCH_JOB_ENTRY_PROCESS_ID) && 0 < jobParam[SWITCH_JOB_ENTRY_PROCESS_ID].Count)
				{
					if (!int.TryParse(jobParam[SWITCH_JOB_ENTRY_PROCESS_ID][0], out entryProcessId) || 0 >= entryProcessId)
					{
						entryProcessId = 0;
					}
				}

				// 同期プロセスとの通信用
				if (0 < entryProcessId)
				{
					// Registered before the folder is created so the -matw failure path below can
					// still send runnerFinished; a second job from the same process id replaces
					// the earlier entry.
					jobMessageMemoryMappedFiles[entryProcessId] = new Library.IPC.MemoryMappedFile(string.Format(mAppInfo.JobMessageMemoryMappedFileNameTemplate, entryProcessId), null);
				}

				// Local time to the millisecond, e.g. yyyyMMdd_HHmmss.fff; the helper returns the
				// folder it actually created, which may carry a ~n serial when the name is taken.
				var baseJobFolderName = Library.IO.Path.Combine(jobQueueFolderName, $@"{DateTime.Now:yyyyMMdd_HHmmss.fff}");
				string jobFolderName = null;
				try
				{
					jobFolderName = Library.IO.Folder.CreateFolderExclusiveAddSerialNumber(baseJobFolderName);
				}
				catch
				{
					try
					{
						// Wrapped in try because Result throws when a result file cannot be
						// written, and the worker loop must keep running.
						ResultWithWriteLog(24, @"ジョブフォルダーの作成に失敗しました。 '" + baseJobFolderName + "'");
					}
					catch { }
					return null;
				}

				var argumentsFileName = Library.IO.Path.Combine(jobFolderName, JOB_ARGUMENTS_FILE_NAME);

				// 入力アプリケーションファイルをジョブフォルダーに移動する
				if (jobParam.ContainsKey(SWITCH_MOVE_APP_FILE_TO_WORK_FOLDER) && jobParam.ContainsKey(SWITCH_INPUT_APP_FILENAME) && 0 < jobParam[SWITCH_INPUT_APP_FILENAME].Count)
				{
					// While the input is moved, the worker's ResultFileName is switched to the
					// job's -z file so that a move failure (code 16) reaches the submitter; it is
					// restored on both paths below.
					var previousResultFileName = mAppInfo.ResultFileName;
					if (jobParam.ContainsKey(SWITCH_RESULT_FILENAME) && 0 < jobParam[SWITCH_RESULT_FILENAME].Count && !string.IsNullOrWhiteSpace(jobParam[SWITCH_RESULT_FILENAME][0]))
					{
						mAppInfo.ResultFileName = jobParam[SWITCH_RESULT_FILENAME][0];
					}

					var jobInputFileFolderName = Library.IO.Path.Combine(jobFolderName, JOB_INPUT_FILE_FOLDER_NAME);
					var inputApplicationFileName = jobParam[SWITCH_INPUT_APP_FILENAME][0];
					Library.IO.File.Result result = null;
					try
					{
						// Moves the input into <job folder>\in by copy and delete; on a name clash
						// the SeqNo rule applies. Any exception leaves result null.
						result = Library.IO.File.Move(inputApplicationFileName, jobInputFileFolderName, Library.IO.File.BehaviorWhenFileExists.SeqNo, Library.IO.File.DestinationType.Folder, Library.IO.File.MoveMethod.CopyDelete, null);
					}
					catch { }

					// A failed move ends the job: code 16 is written, a waiting Sync process is
					// told 16 at once, and the half-made job folder is removed, so no runner
					// starts.
					if (result == null)
					{
						var exitCode = 16;
						try
						{
							ResultWithWriteLog(exitCode, @"入力アプリケーションファイルを作業フォルダーへ移動する際にエラーが発生しました。 '" + inputApplicationFileName + @"' '" + jobInputFileFolderName + @"'");
						}
						catch { }
						mAppInfo.ResultFileName = previousResultFileName;

						// 同期プロセスへ完了通知する
						if (0 < entryProcessId && jobMessageMemoryMappedFiles.ContainsKey(entryProcessId))
						{
							var memoryMappedFile = jobMessageMemoryMappedFiles[entryProcessId];
							memoryMappedFile.Write(string.Join("\t", $@"runnerFinished", $@"{exitCode}"));
							memoryMappedFile.Dispose();
							jobMessageMemoryMappedFiles.Remove(entryProcessId);
						}

						try
						{
							if (Directory.Exists(jobFolderName))
							{
								Library.IO.Folder.Delete(jobFolderName);
							}
						}
						catch { }
						return null;
					}

					mAppInfo.ResultFileName = previousResultFileName;
					WriteLog(0, @"アプリケーションファイルを作業フォルダーに移動しました。 '" + inputApplicationFileName + @"' '" + result.DestinationFileName + @"'", true);
					// The runner then reads the moved copy; IsInputApplicationFileInJobQueue later
					// recognises this path so the runner can delete it.
					jobParam[SWITCH_INPUT_APP_FILENAME][0] = result.DestinationFileName;
				}

				if (jobParam.ContainsKey(SWITCH_ASYNCHRONOUS))
				{
					jobParam.Remove(SWITCH_ASYNCHRONOUS);
				}
				if (jobParam.ContainsKey(SWITCH_WORKER))
				{
					jobParam.Remove(SWITCH_WORKER);
				}

				// 起動パラメーターを書き出す
				Directory.CreateDirectory(jobFolderName);
				// Written last, after every other step, because the worker loop treats the
				// presence of this file as the sign that the job folder is ready.
				File.WriteAllText(argumentsFileName, Library.Standard.ConvertParameterToSimpleArgumetsFormat(jobParam));
				return jobFolderName;
			}
		}

		/// <summary>
		/// Converts a single job inside its own work folder. It copies the input there, picks a
		/// timeout, runs the conversion on a background task under the Creation mutex, and verifies
		/// that the created file opens. It then copies the document to the output name and places
		/// the input in the success or failure folder. The result file is rewritten at each step,
		/// so it ends with the last code and message reported.
		/// </summary>
		private static void Runner(ApplicationParameter appParam)
		{
			WriteLog(0, $"ランナー開始", true);

			string assignedWorkFolderName = "";
			// The work folder is created under job~<machine>\work; the loop after this using block
			// waits until the folder no longer exists.
			using (var safeAssignedWorkFolderName = new Library.IO.SafeWorkFolder(Library.IO.Path.Combine(appParam.WorkFolderName, mAppInfo.JobWorkFolderName), ""))
			{
				assignedWorkFolderName = safeAssignedWorkFolderName.Path;

				//------------------------------------------------------------
				string workApplicationFileName = Library.IO.Path.Combine(safeAssignedWorkFolderName.Path, Path.GetFileName(appParam.InputApplicationFileName));
				// The API always writes to this fixed name; the name the user asked for is applied
				// only when the file is copied out.
				string workDocumentFileName = Library.IO.Path.Combine(safeAssignedWorkFolderName.Path, @"created.xdw");
				//------------------------------------------------------------

				//------------------------------------------------------------
				// 入力ファイルを作業フォルダーにコピーする
				//------------------------------------------------------------
				Library.IO.File.Result result = null;
				try
				{
					// The input is copied, not moved; for -matw jobs the copy in the job folder is
					// deleted or rescued later.
					result = Library.IO.File.Copy(appParam.InputApplicationFileName, workApplicationFileName, Library.IO.File.BehaviorWhenFileExists.SeqNo, Library.IO.File.DestinationType.File);
				}
				catch { }
				if (result == null)
				{
					ResultWithWriteLog(17, @"入力アプリケーションファイルを作業フォルダーへコピーする際にエラーが発生しました。 '" + assignedWorkFolderName + "'");
					return;
				}

				//------------------------------------------------------------
				// タイムアウト値が指定されておらず、対象のアプリケーションを利用せずに、入力ファイルがPDF
				// の時はタイムアウトを調整する
				//------------------------------------------------------------
				if (!appParam.ProcessTimeoutIsSpecified && appParam.NoUseSpecifiedApp && Path.GetExtension(workApplicationFileName).ToLower() == @".pdf")
				{
					// Applies only when -pto was not given, -nusa is set and the file is a .pdf.
					// The timeout becomes 60 + pages × 1.8, truncated: 50 pages give 60 + 90 = 150
					// s, 200 pages give 60 + 360 = 420 s. If the page count cannot be read, the
					// 180 s default stays.
					try
					{
						using (var qpdf = new Library.IO.Qpdf(workApplicationFileName))
						{
							if (mAppInfo.Debug)
							{
								WriteLog(0, string.Join("\t", $@"[DEBUG]", $@"PDFページ数: {qpdf.PageCount}"), true);
							}
							appParam.ProcessTimeout = PROCESS_BASE_TIMEOUT + (int)(qpdf.PageCount * PROCESS_UNIT_PAGE_TIMEOUT);

							if (mAppInfo.Debug)
							{
								WriteLog(0, string.Join("\t", $@"[DEBUG]", $@"タイムアウト: {appParam.ProcessTimeout}"), true);
							}
						}
					}
					catch { }
				}
				//------------------------------------------------------------

				Stopwatch convertWatch = new Stopwatch();

				//------------------------------------------------------------
				// 文書ファイル作成処理
				//------------------------------------------------------------
				// オプション
				//------------------------------------------------------------

				var createOption = (XDW_BEGIN_CREATE_OPTION)null;

				// Without -nusa the option stays null and the API is called without it.
				if (appParam.NoUseSpecifiedApp)
				{
					createOption = new XDW_BEGIN_CREATE_OPTION();
					createOption.NoUseSpecifiedApp.Value = true;
				}
				//------------------------------------------------------------

				// 文書変換タイムアウト制限のため別スレッドで行う
				Exception taskException = null;
				// Written by the background task on each status poll; read afterwards to decide
				// whether the phase reached FINISHED.
				XDW_CREATE_STATUS creationStatus = null;
				// Becomes true only when the task completes before the watchdog below gives up.
				var createInTime = false;

				// 文書変換は一つずつ行う
				using (var xrcMutex = new Library.Tasks.Mutex($@"{mAppInfo.EntryProcessName}.Mutex.Creation"))
				{
					// Blocks until no other process of this program is converting, since every
					// runner uses the same mutex name.
					xrcMutex.WaitOneBlocking();
					// Set by the watchdog when the timeout expires; the task's poll loop checks it
					// to stop waiting on the API.
					var xrcHasCanceled = false;
					convertWatch.Start();

					// Measures the time since the last status poll; the task restarts it on every
					// poll, so the watchdog can spot a single status call that hangs.
					var xdwapiStopWatch = Stopwatch.StartNew();

					// XDW_CreateDocumentFromApplicationFile
					var createDocumentFromAppFileTask = Task.Run(() =>
					{
						try
						{
							// Writes code 0 with a start message to the result file, so a caller
							// reading it mid-run sees progress.
							ResultWithWriteLog(0, $@"文書変換開始。 '" + appParam.InputApplicationFileName + @"'");

							// Impossible starting values, so the first status poll is always
							// logged.
							var detectedStatusBefore = (XDW_CRTP)(-1);
							var detectedPageBefore = -1;
							var detectedTotalPageBefore = -1;
							using (var creationAppFile = DocuWorks.CreateDocumentFromAppFileAsync(workApplicationFileName, workDocumentFileName, appParam.WithOriginal, createOption))
							{
								// 変換開始から経過時間を計測する
								xdwapiStopWatch.Restart();

								// Polls the status until the phase is FINISHED or CANCELED; the
								// second delegate lets the loop end once xrcHasCanceled is set.
								Library.Standard.Retry(() =>
								{
									//--------------------------------------------------------------------------------
									// 変換状態を確認する
									//--------------------------------------------------------------------------------
									creationStatus = creationAppFile.Status;
									// Restarted right after each status read, so the 8 s watchdog
									// check measures only how long one Status call takes, not the
									// whole conversion.
									xdwapiStopWatch.Restart();
									//--------------------------------------------------------------------------------

									if (detectedStatusBefore != creationStatus.Phase.Value)
									{
										// =============================================================
										//   生成状況をログに出力
										// =============================================================
										ResultWithWriteLog(0, creationStatus.Phase.Ja + @"。 '" + appParam.InputApplicationFileName + @"'");

										detectedStatusBefore = creationStatus.Phase.Value;
									}

									//--------------------------------------------------------------------------------
									// デバッグ
									//--------------------------------------------------------------------------------
									if (mAppInfo.Debug)
									{
										if (detectedPageBefore != creationStatus.Page.Value || detectedTotalPageBefore != creationStatus.TotalPage.Value)
										{
											// =============================================================
											//   XDWAPIが進行状況を出力
											// =============================================================
											WriteLog(0, string.Join("\t", $@"[DEBUG]", $@"ページ情報: {creationStatus.Page.Value} / {creationStatus.TotalPage.Value}"), true);

											detectedPageBefore = creationStatus.Page.Value;
											detectedTotalPageBefore = creationStatus.TotalPage.Value;
										}
									}

									// CANCELED also ends polling, but only FINISHED counts as
									// success further down.
									return ((creationStatus.Phase.Value == XDW_CRTP.XDW_CRTP_FINISHED) || (creationStatus.Phase.Value == XDW_CRTP.XDW_CRTP_CANCELED)) ? true : false;

								}, () =>
								{
									if (xrcHasCanceled)
									{
										return true;
									}
									return false;
								}, -1, 0);
							}
						}
						catch (Exception ex)
						{
							// Captured instead of rethrown; the watchdog stops on it and the
							// failure message uses it.
							taskException = ex;
						}

						return;
					});

					// The watchdog runs for ProcessTimeout × 1000 ms with no pause between checks.
					// It ends early on a task exception, on task completion (the only case that
					// sets createInTime), or when one status call has taken more than 8 s.
					// Returning false means the timeout expired.
					if (!Library.Standard.Retry(() =>
					{
						if (taskException != null)
						{
							return true;
						}

						if (createDocumentFromAppFileTask.IsCompleted)
						{
							createInTime = true;
							return true;
						}

						if (XDWAPI_MAX_TIMEOUT * 1000 < xdwapiStopWatch.ElapsedMilliseconds)
						{
							return true;
						}

						return false;

					}, (appParam.ProcessTimeout) * 1000, 0))
					{
						// On timeout the task is told to stop, and the runner then waits without a
						// limit for the task to finish before releasing the Creation mutex.
						xrcHasCanceled = true;
						Library.Standard.Retry(() =>
						{
							if (createDocumentFromAppFileTask.IsCompleted)
							{
								return true;
							}
							return false;
						}, -1, 0);
					}
				}

				// For example, a conversion that reached FINISHED only after the timeout still
				// fails, because createInTime is false.
				var isCompleted = creationStatus != null && creationStatus.Phase.Value == XDW_CRTP.XDW_CRTP_FINISHED;

				//--------------------------------------------------------------------------------
				// 時間内に完了しなかった時は完了扱いにしない
				//--------------------------------------------------------------------------------
				if (!createInTime)
				{
					isCompleted = false;
				}

				//------------------------------------------------------------
				// 作成された文書ファイルが正しく開けるかどうかの確認
				//------------------------------------------------------------
				var isApplicationFileConversionSuccess = true;
				//------------------------------------------------------------

				if (isCompleted)
				{
					// ========================================================
					//   生成状況をログに出力する
					// ========================================================
					WriteLog(0, $@"文書変換終了 {(convertWatch.ElapsedMilliseconds / 1000):0}秒", true);

					//------------------------------------------------------------
					// 出力ファイルの存在確認
					//------------------------------------------------------------
					var isFileOK = Library.Standard.Retry(() =>
					{
						// Waits with Retry's default timing, since the file may appear shortly
						// after the API reports FINISHED.
						if (File.Exists(workDocumentFileName))
						{
							if (mAppInfo.Debug)
							{
								WriteLog(0, string.Join("\t", $@"[DEBUG]", $@"出力ファイルを確認: " + workDocumentFileName), true);
							}
							return true;
						}
						else
						{
							if (mAppInfo.Debug)
							{
								WriteLog(0, string.Join("\t", $@"[DEBUG]", $@"出力ファイルは存在しない: " + workDocumentFileName), true);
							}
							return false;
						}
					});

					if (isFileOK)
					{
						// Open 前に少し待つ
						System.Threading.Tasks.Task.Delay(100).Wait();

						// 開けない場合は文書変換に失敗している
						isFileOK = Library.Standard.Retry(() =>
						{
							// A document that exists but cannot be opened within the retries is
							// treated as a failed conversion.
							try
							{
								using (var doc = new DocuWorksDocument(workDocumentFileName))
								{
									if (mAppInfo.Debug)
									{
										WriteLog(0, string.Join("\t", $@"[DEBUG]", $@"出力ファイルのオープンに成功: " + workDocumentFileName), true);
									}
									return true;
								}
							}
							catch { }

							if (mAppInfo.Debug)
							{
								WriteLog(0, string.Join("\t", $@"[DEBUG]", $@"出力ファイルのオープンに失敗: " + workDocumentFileName), true);
							}
							return false;
						});
						//------------------------------------------------------------
					}

					// This failure is told apart later: with no exception and createInTime true,
					// it produces the "no document was created" message with code 23.
					if (!isFileOK)
					{
						isCompleted = false;
						isApplicationFileConversionSuccess = false;
					}
				}

				//--------------------------------------------------------------------------------
				// 文書変換成功時の入力アプリケーションファイル移動処理
				//--------------------------------------------------------------------------------
				var isSuccessArrangeApplicationFile = true;
				// True only when the input was put into the success or failure folder or treated
				// as removed; it gates the deletion of the job-folder copy at the end.
				var lastProcessApplicationFileMove = false;

				if (isCompleted)
				{
					// 作業フォルダーの出力ファイルを出力先へコピーする
					var outputDocumentFileName = appParam.OutputDocumentFileName;
					// For example, when out.xdw and out_0001.xdw already exist, the document is
					// written as out_0002.xdw.
					if (File.Exists(outputDocumentFileName))
					{
						var directoryName = Path.GetDirectoryName(appParam.OutputDocumentFileName);
						var fileName = Path.GetFileNameWithoutExtension(appParam.OutputDocumentFileName);
						var extension = Path.GetExtension(appParam.OutputDocumentFileName);
						foreach (var i in Library.Standard.Range(1, int.MaxValue))
						{
							outputDocumentFileName = Library.IO.Path.Combine(directoryName, $@"{fileName}_{i:D4}{extension}");
							if (!File.Exists(outputDocumentFileName))
							{
								break;
							}
						}
					}

					try
					{
						// Any exception in this block, while copying the document or handling the
						// input, is reported as code 21 and turns the job into a failure.
						using (var safeFileOperationOutputDocument = new SafeFileOperation(outputDocumentFileName, assignedWorkFolderName))
						{
							safeFileOperationOutputDocument.WriteBackFromFile(workDocumentFileName);

							// 変換処理完了時のアプリケーションファイルの処理
							if (appParam.MoveApplicationFileToWorkFolder)// 作業フォルダーに移動された時
							{
								if (0 < appParam.SuccessApplicationFolder.Length)// + 変換成功時のアプリケーションファイル移動先の指定がある時
								{
									try
									{
										result = null;
										// The work copy is copied with the "_{1:D4}" suffix format
										// on name clashes; the input left in the job folder is
										// deleted at the end, only if this succeeds.
										result = Library.IO.File.Copy(workApplicationFileName, appParam.SuccessApplicationFolder, Library.IO.File.BehaviorWhenFileExists.SeqNo, Library.IO.File.DestinationType.Folder, mAppInfo.SequenceNoSuffixFormatWhenFileExists);
									}
									catch { }
									// A failed copy does not undo the document already written; it
									// clears isSuccessArrangeApplicationFile, so the failure
									// branch below also runs.
									if (result == null)
									{
										ResultWithWriteLog(18, @"作業フォルダーのアプリケーションファイルを変換成功時のフォルダーへコピーする際にエラーが発生しました。 '" + appParam.SuccessApplicationFolder + @"'");
										isSuccessArrangeApplicationFile = false;
									}
									else
									{
										ResultWithWriteLog(0, @"アプリケーションファイルを変換成功時のフォルダーに移動しました。 '" + result.DestinationFileName + @"'");
										lastProcessApplicationFileMove = true;
									}
								}
								else
								{
									// 文書変換成功時にアプリケーションファイルを削除する
									ResultWithWriteLog(0, @"アプリケーションファイルを削除しました。 '" + workApplicationFileName + @"'");

									// No file is touched in this branch; setting the flag lets the
									// block at the end delete the input from the job folder.
									lastProcessApplicationFileMove = true;
								}
							}
						}

						ResultWithWriteLog(0, @"文書ファイルを出力文書フォルダーに移動しました。 '" + outputDocumentFileName + @"'");
					}
					catch
					{
						ResultWithWriteLog(21, @"作業フォルダーの文書ファイルを出力文書フォルダーへコピーする際にエラーが発生しました。 '" + Path.GetDirectoryName(appParam.OutputDocumentFileName) + @"'");
						isCompleted = false;
					}
				}

				//--------------------------------------------------------------------------------
				// 文書変換失敗時の入力アプリケーションファイル移動処理
				//--------------------------------------------------------------------------------
				if (!(isCompleted && isSuccessArrangeApplicationFile))
				{
					// 作業フォルダーに移動された時だけ有効になる
					if (appParam.MoveApplicationFileToWorkFolder)
					{
						// Reached for every failure, including a failed success-folder copy, but
						// only when -matw moved the input.
						try
						{
							result = null;
							result = Library.IO.File.Copy(workApplicationFileName, appParam.FailureApplicationFolder, Library.IO.File.BehaviorWhenFileExists.SeqNo, Library.IO.File.DestinationType.Folder, mAppInfo.SequenceNoSuffixFormatWhenFileExists);
						}
						catch { }

						if (result == null)
						{
							ResultWithWriteLog(19, @"作業フォルダーのアプリケーションファイルを変換失敗時のフォルダーへコピーする際にエラーが発生しました。 '" + appParam.FailureApplicationFolder + @"'");
							isSuccessArrangeApplicationFile = false;

							// 変換失敗時のフォルダーへ移動できなかった時は退避フォルダーへ移動する
							var reserveTempFolder = Library.IO.Path.Combine(assignedWorkFolderName, @"applicationFile.backup");
							try
							{
								result = null;
								result = Library.IO.File.Copy(workApplicationFileName, reserveTempFolder, Library.IO.File.BehaviorWhenFileExists.SeqNo, Library.IO.File.DestinationType.Folder, mAppInfo.SequenceNoSuffixFormatWhenFileExists);
							}
							catch { }

							if (result == null)
							{
								ResultWithWriteLog(20, @"作業フォルダーのアプリケーションファイルをアプリケーションファイル退避フォルダーへコピーする際にエラーが発生しました。 '" + reserveTempFolder + @"'");
								isSuccessArrangeApplicationFile = false;
							}
							else
							{
								ResultWithWriteLog(0, @"アプリケーションファイルをアプリケーションファイル退避フォルダーに移動しました。 '" + result.DestinationFileName + @"'");
							}
							//--------------------------------------------------------------------------------
						}
						else
						{
							ResultWithWriteLog(0, @"アプリケーションファイルを変換失敗時のフォルダーに移動しました。 '" + result.DestinationFileName + @"'");

							lastProcessApplicationFileMove = true;
						}
					}

					//------------------------------------------------------------

					if (taskException != null)
					{
						// The final message is chosen in order: exception (23), timeout (22),
						// unopenable output (23), then a generic 23. When the input could not be
						// placed, codes 18–20 set above remain the final result.
						if (taskException is DocuWorksException xdwApiException)
						{
							ResultWithWriteLog(23, @"文書変換に失敗しました。" + xdwApiException.ErrorMessageSituation + @" '" + appParam.InputApplicationFileName + @"'");
						}
						else
						{
							ResultWithWriteLog(23, @"文書変換に失敗しました。" + taskException.Message + @" '" + appParam.InputApplicationFileName + @"'");
						}
					}
					else if (!createInTime)
					{
						ResultWithWriteLog(22, @"文書変換タイムアウトが発生しました。 '" + appParam.InputApplicationFileName + @"'");
					}
					else if (!isApplicationFileConversionSuccess)
					{
						ResultWithWriteLog(23, @"文書変換に失敗しました。XDWAPIは正常終了しましたが文書ファイルが作成されませんでした。XDWAPIで文書変換できないファイルです。 '" + appParam.InputApplicationFileName + @"'");
					}
					else if (isSuccessArrangeApplicationFile)
					{
						ResultWithWriteLog(23, @"文書変換に失敗しました。 '" + appParam.InputApplicationFileName + @"'");
					}
				}

				// The job-folder copy is deleted only after it has been placed, and only if it
				// really lies in a job's in folder under this work folder's queue. An -i path
				// elsewhere is never removed here.
				if (appParam.MoveApplicationFileToWorkFolder)
				{
					// 失敗時の移動や成功時の移動が正常に終了した時
					if (lastProcessApplicationFileMove)
					{
						if (IsInputApplicationFileInJobQueue(appParam))
						{
							// 入力ファイルはジョブフォルダー内にあるので入力ファイル削除
							try
							{
								if (File.Exists(appParam.InputApplicationFileName))
								{
									File.Delete(appParam.InputApplicationFileName);
								}
							}
							catch
							{
							}
						}
					}
				}
			}

			//--------------------------------------------------------------------------------
			// 作業フォルダーが削除されるのを待つ
			//--------------------------------------------------------------------------------
			if (!string.IsNullOrWhiteSpace(assignedWorkFolderName))
			{
				// Retry's default timing bounds this wait; the result is ignored and the runner
				// ends either way.
				Library.Standard.Retry(() =>
				{
					try
					{
						if (!Directory.Exists(assignedWorkFolderName))
						{
							return true;
						}
					}
					catch { }
					return false;
				});
			}
			//--------------------------------------------------------------------------------

			WriteLog(0, $"ランナー終了", true);
		}

		/// <summary>
		/// ランナーがジョブフォルダーに入っている入力ファイルを移さないで終了した時に
		/// ジョブフォルダーにあるファイルを救済する。
		/// </summary>
		/// <param name="jobFolderName"></param>
		/// <param name="failureApplicationFolder"></param>
		/// <param name="jobBaseFolderName"></param>
		/// <returns>
		/// true:  ジョブフォルダーを削除してよい(入力ファイルを全て移動したか、ジョブフォルダーに入力ファイルが残っていない)
		/// false: ジョブフォルダーを残した
		/// </returns>
		private static bool RescueInputApplicationFiles(string jobFolderName, string failureApplicationFolder, string jobBaseFolderName)
		{
			// Returns true (the folder may be deleted) when there is no in folder, when it cannot
			// be listed, or when it is empty.
			var jobInputFileFolderName = Library.IO.Path.Combine(jobFolderName, JOB_INPUT_FILE_FOLDER_NAME);

			string[] jobFileNames = null;
			try
			{
				if (!Directory.Exists(jobInputFileFolderName))
				{
					return true;
				}
				jobFileNames = Directory.GetFiles(jobInputFileFolderName);
			}
			catch
			{
				return true;
			}

			if (jobFileNames.Length == 0)
			{
				return true;
			}

			// Destinations are tried in order: the job's -faf folder when it had one, then the
			// folder holding the executable.
			var moveFolders = new List<string>();
			if (!string.IsNullOrWhiteSpace(failureApplicationFolder))
			{
				moveFolders.Add(failureApplicationFolder);
			}
			moveFolders.Add(Path.GetDirectoryName(mAppInfo.EntryFileName));

			var allSuccess = true;
			// Each file goes to the first destination that accepts it; a file that none accepts
			// makes the whole rescue fail.
			foreach (var sourceFileName in jobFileNames)
			{
				var success = false;
				foreach (var folderName in moveFolders)
				{
					Library.IO.File.Result result = null;
					try
					{
						result = Library.IO.File.Move(sourceFileName, folderName, Library.IO.File.BehaviorWhenFileExists.SeqNo, Library.IO.File.DestinationType.Folder, Library.IO.File.MoveMethod.CopyDelete, mAppInfo.SequenceNoSuffixFormatWhenFileExists);
					}
					catch { }
					if (result != null)
					{
						WriteLog(1, @"ランナーが入力アプリケーションファイルを移さずに終了したので、入力アプリケーションファイルを移しました。 '" + sourceFileName + @"' '" + result.DestinationFileName + @"'", true);
						success = true;
						break;
					}
				}

				if (!success)
				{
					allSuccess = false;
				}
			}

			if (allSuccess)
			{
				return true;
			}

			// When a file could not be moved, the whole job folder goes to job~<machine>\failed,
			// outside the queue, so the worker does not start it again.
			var warningFolderName = Library.IO.Path.Combine(jobBaseFolderName, @"failed");
			var moveJobFolderName = Library.IO.Path.Combine(warningFolderName, Path.GetFileName(jobFolderName));
			try
			{
				Directory.CreateDirectory(warningFolderName);
				Directory.Move(jobFolderName, moveJobFolderName);
				WriteLog(1, @"ランナーが入力アプリケーションファイルを移さずに終了し、入力アプリケーションファイルを移せなかったので、ジョブフォルダーを残しました。 '" + moveJobFolderName + @"'", true);
				return false;
			}
			catch
			{
				WriteLog(1, @"ランナーが入力アプリケーションファイルを移さずに終了し、入力アプリケーションファイルもジョブフォルダーも移せませんでした。 '" + jobFolderName + @"'", true);
				// Returns false so the caller keeps the job folder with the files that could not
				// be moved; it stays in the queue, and the worker runs the job again.
				return false;
			}
		}

		/// <summary>
		/// 入力ファイルがジョブキューのジョブフォルダーにあるか
		/// </summary>
		private static bool IsInputApplicationFileInJobQueue(ApplicationParameter appParam)
		{
			try
			{
				var inputFileDirectoryName = Path.GetDirectoryName(Path.GetFullPath(appParam.InputApplicationFileName));

				// ジョブキューフォルダー→ジョブフォルダー→入力ファイルフォルダー
				if (!string.Equals(Path.GetFileName(inputFileDirectoryName), JOB_INPUT_FILE_FOLDER_NAME, StringComparison.OrdinalIgnoreCase))
				{
					return false;
				}

				var jobFolderName = Path.GetDirectoryName(inputFileDirectoryName);

				var result = false;
				{
					var jobQueueFolderName = Path.GetFullPath(Library.IO.Path.Combine(appParam.WorkFolderName, mAppInfo.JobQueueFolderName));
					// Both sides are compared case-insensitively without trailing backslashes, so
					// "C:\w\job~PC\queue" and "c:\w\job~pc\queue\" are treated as the same folder.
					result = string.Equals(Path.GetDirectoryName(jobFolderName).TrimEnd('\\'), jobQueueFolderName.TrimEnd('\\'), StringComparison.OrdinalIgnoreCase);
				}
				return result;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Picks the folder of the executing assembly if a folder can be created in it; otherwise a
		/// subfolder named after the executable inside a fixed folder under LocalApplicationData;
		/// and "." when the assembly location has no folder part.
		/// </summary>
		private static string DefaultWorkFolderName()
		{
			var executingFolderName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
			if (string.IsNullOrWhiteSpace(executingFolderName))
			{
				return @".";
			}

			if (CanCreateFolderIn(executingFolderName))
			{
				return executingFolderName;
			}

			var localDir = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
			if (string.IsNullOrWhiteSpace(localDir))
			{
				// No local folder, return exe folder
				return executingFolderName;
			}

			return Path.Combine(localDir, @"BelvoRo", mAppInfo.EntryProcessName);
		}

		private static bool CanCreateFolderIn(string folderName)
		{
			// The probe name includes the process id and a GUID in "N" format, so concurrent
			// probes from several processes never use the same folder.
			var jobWorkFolderName = Path.Combine(folderName, $@"~wf~{mAppInfo.EntryProcess.Id}~{Guid.NewGuid():N}");
			try
			{
				Directory.CreateDirectory(jobWorkFolderName);
			}
			catch
			{
				return false; // No write access
			}
			try
			{
				// A probe folder that cannot be removed is left behind, but the folder still
				// counts as writable.
				Directory.Delete(jobWorkFolderName);
			}
			catch { }
			return true;
		}

		/// <summary>
		/// 作業フォルダーにあるプロセスが既に終了しているフォルダーを消す
		/// </summary>
		/// <param name="jobWorkFolderName"></param>
		private static void CleanUpWorkFolder(string jobWorkFolderName)
		{
			// Reads a hexadecimal process id from the first ~…~ pair in each entry name and
			// deletes entries whose process no longer exists. For example, "~1a2b~" gives 0x1a2b =
			// 6699; if GetProcessById(6699) finds a process, the entry is kept.
			if (!Directory.Exists(jobWorkFolderName))
			{
				return;
			}

			var deleteWorkFolderNames = new List<string>();

			var reWorkFolderId = new Regex(@"~([^~]+)~");
			foreach (var fileInfo in Library.IO.Folder.EnumerateFileInfos(jobWorkFolderName))
			{
				var workFolderName = fileInfo.FolderName;

				if (mAppInfo.Debug)
				{
					Console.WriteLine($@"folderName: " + workFolderName);
				}

				var matchWorkFolder = reWorkFolderId.Match(fileInfo.FileName);
				if (matchWorkFolder.Success)
				{
					if (mAppInfo.Debug)
					{
						Console.WriteLine("マッチした: " + matchWorkFolder.Groups[1].Value);
					}

					// Names whose text between the tildes is not hexadecimal are left alone.
					if (int.TryParse(matchWorkFolder.Groups[1].Value, NumberStyles.HexNumber, CultureInfo.InvariantCulture, out var processId))
					{
						if (mAppInfo.Debug)
						{
							Console.WriteLine($@"プロセスID: {processId}");
						}

						try
						{
							// GetProcessById throws when no process has that id, so reaching the
							// continue means the owner is still running.
							using (var p = Process.GetProcessById(processId))
							{
							}

							if (mAppInfo.Debug)
							{
								Console.WriteLine($@"プロセスが存在するので何もしない");
							}

							continue;
						}
						catch
						{
						}

						if (mAppInfo.Debug)
						{
							Console.WriteLine($@"プロセスは見つからなかった");
						}

						deleteWorkFolderNames.Add(workFolderName);
					}
				}
			}

			if (0 < deleteWorkFolderNames.Count)
			{
				WriteLog(0, $@"残存している作業フォルダーを削除します。", true);

				var deleteCount = 0;
				foreach (var deleteWorkFolderName in deleteWorkFolderNames)
				{
					if (mAppInfo.Debug)
					{
						Console.WriteLine($@"作業フォルダーを削除: " + deleteWorkFolderName);
					}

					// Deletion failures are ignored; the folder is tried again the next time a
					// worker starts.
					if (Directory.Exists(deleteWorkFolderName))
					{
						try
						{
							Library.IO.Folder.Delete(deleteWorkFolderName);
							WriteLog(0, @"作業フォルダーを削除しました。 '" + deleteWorkFolderName + @"'", true);
							++deleteCount;
						}
						catch
						{
						}
					}
				}
			}
		}

		/// <summary>
		/// 改行を半角スペースにする
		/// [CR] [LF] →  " "
		/// [CR]      →　" "
		/// [LF]      →　" "
		/// </summary>
		/// <param name="value"></param>
		/// <returns></returns>
		private static string ReplaceLineFeedToSpace(string value)
		{
			// CRLF is replaced first so that it becomes one space instead of two: "a\r\nb" gives
			// "a b".
			return value.Replace("\r\n", " ").Replace("\r", " ").Replace("\n", " ");
		}

		/// <summary>
		/// 結果ファイルに指定された文字列をShift_JISで出力する
		///   [exitCode][改行][message][改行]
		/// </summary>
		/// <param name="message">結果ファイルに出力するメッセージ</param>
		/// <param name="exitCode">終了時のエラーコード</param>
		private static void Result(int exitCode, string message)
		{
			// 出力が失敗したらエラーメッセージにその旨の情報を設定して例外を投げる。

			var success = true;

			// 結果ファイル
			if (!string.IsNullOrWhiteSpace(mAppInfo.ResultFileName))
			{
				// Each call overwrites the result file with "<code><newline>[message<newline>]" in
				// Shift_JIS, so the file holds only the latest call. With no result file name,
				// only the console and ExitCode are updated.
				var folderName = Path.GetDirectoryName(mAppInfo.ResultFileName);
				if (!string.IsNullOrWhiteSpace(folderName) && !Directory.Exists(folderName))
				{
					Directory.CreateDirectory(folderName);
				}

				var resultText = $@"{exitCode}" + Environment.NewLine;

				if (!string.IsNullOrWhiteSpace(message))
				{
					resultText += message + Environment.NewLine;
				}

				// Uses Retry's default timing, so a file briefly locked by a reader does not fail
				// at once.
				success = Library.Standard.Retry(() =>
				{
					try
					{
						File.WriteAllText(mAppInfo.ResultFileName, resultText, Encoding.GetEncoding(@"shift_jis"));
					}
					catch
					{
						return false;
					}
					return true;
				});
			}

			if (!success)
			{
				// On write failure the original message still goes to the console, then the
				// message and code are replaced by code 5. The throw after setting ExitCode lets
				// Main's catch end the run with code 5.
				mAppInfo.ResultFileWriteError = true;
				if (!string.IsNullOrWhiteSpace(message))
				{
					Console.WriteLine(message);
				}
				message = @"結果ファイルの書き込みに失敗しました。";
				exitCode = 5;
			}

			// 標準出力
			if (!string.IsNullOrWhiteSpace(message))
			{
				Console.WriteLine(message);
			}

			Environment.ExitCode = exitCode;

			if (!success)
			{
				// 結果ファイルの出力に失敗した場合は例外を投げる
				throw new Exception(message);
			}
		}

		/// <summary>
		/// ログファイルとエラーログファイルに出力する
		/// 出力フォーマット
		///  [yyyy/MM/dd HH:mm:ss.fff][applicationType][processId][dateTime][status][message]
		///  * statusは 正常 警告 エラー
		/// </summary>
		/// <param name="exitCode"></param>
		/// <param name="message"></param>
		/// <param name="writeConsole"></param>
		private static void WriteLog(int exitCode, string message, bool writeConsole = true)
		{
			// A positive code is an error, a negative one a warning, and 0 a normal entry; only
			// positive codes also go to the failure log.
			var now = DateTime.Now;
			var status = 0 < exitCode ? @"エラー" : (exitCode < 0 ? @"警告" : @"正常");

			//------------------------------------------------------------
			// ログファイル
			//------------------------------------------------------------
			if (!string.IsNullOrWhiteSpace(mAppInfo.StandardLogFileName))
			{
				writeLogWithLock(mAppInfo.StandardLogFileName);
			}

			//------------------------------------------------------------
			// エラーログファイル
			//------------------------------------------------------------
			// ログファイルとエラーログファイルが同じ場合は二重に出力しない
			if (0 < exitCode && mAppInfo.StandardLogFileName != mAppInfo.FailureLogFileName)
			{
				if (!string.IsNullOrWhiteSpace(mAppInfo.FailureLogFileName))
				{
					writeLogWithLock(mAppInfo.FailureLogFileName);
				}
			}

			//------------------------------------------------------------
			// 標準出力
			//------------------------------------------------------------
			if (writeConsole && !string.IsNullOrWhiteSpace(message))
			{
				Console.WriteLine(message);
			}

			// ログファイルへの書き込み
			void writeLogWithLock(string logFileName)
			{
				// Each line reopens the file in append mode as UTF-8 without BOM, with
				// tab-separated fields: time, mode, own process id, start time, status, message.
				var folderName = System.IO.Path.GetDirectoryName(logFileName);
				if (!string.IsNullOrWhiteSpace(folderName) && !System.IO.Directory.Exists(folderName))
				{
					System.IO.Directory.CreateDirectory(folderName);
				}

				Library.Standard.Retry(() =>
				{
					try
					{
						using (var w = new System.IO.StreamWriter(logFileName, true, new System.Text.UTF8Encoding(false)))
						{
							w.WriteLine(string.Join("\t",
								$@"{now:yyyy/MM/dd HH:mm:ss.fff}",
								mAppInfo.ApplicationType.ToString(),
								$@"{mAppInfo.EntryProcess.Id}",
								$@"{new DateTime(mAppInfo.StartDateTime):yyyy/MM/dd HH:mm:ss.fff}",
								status,
								message));
						}
					}
					catch
					{
						return false;
					}
					return true;
				});
			}
		}

		/// <summary>
		/// 結果ファイルに記録し、ログファイルとエラーログファイルにも記録する
		/// </summary>
		/// <param name="exitCode"></param>
		/// <param name="message"></param>
		private static void ResultWithWriteLog(int exitCode, string message)
		{
			// Result runs first. If it throws because the result file cannot be written, this
			// message is never logged and the exception reaches the caller. The console flag is
			// false because Result has already printed the message.
			Result(exitCode, message);
			WriteLog(exitCode, message, false);
		}

		//--------------------------------------------------------------------------------
		// カスタムクラス
		//--------------------------------------------------------------------------------
		private enum ApplicationType
		{
			/// <summary>
			/// The mode name produced by ToString is written into every log line.
			/// </summary>
			Worker = 0,
			Runner,
			Async,
			Sync,
		}

		//--------------------------------------------------------------------------------
		// アプリケーション情報
		//--------------------------------------------------------------------------------
		private class ApplicationInformation
		{
			/// <summary>
			/// Mode, debug state, IPC handles, process identity and output names shared by every
			/// method through mAppInfo.
			/// </summary>
			public int JobEntryProcessId = 0;
			private bool mDebug = false;

			public ApplicationType ApplicationType { get; set; }

			//--------------------------------------------------------------------------------
			// 起動判定
			//--------------------------------------------------------------------------------
			public bool ResultFileWriteError { get; set; }
			/// <summary>
			/// Set in Main for the Worker, Async and Sync modes; Worker disposes it and sets it to
			/// null when it shuts down.
			/// </summary>
			public Library.Tasks.Mutex WorkerMutex { get; set; }

			//--------------------------------------------------------------------------------
			// 別プロセスとデータ送受信に使うメモリマップトファイル
			//--------------------------------------------------------------------------------
			public Library.IPC.MemoryMappedFile JobEntryMemoryMappedFile { get; set; }
			/// <summary>
			/// The doubled braces leave a literal {0} in the template; string.Format later fills it
			/// with a process id, so the entry and the worker build the same name.
			/// </summary>
			public string JobMessageMemoryMappedFileNameTemplate { get; set; }

			//--------------------------------------------------------------------------------
			// マシンやプロセスなど
			//--------------------------------------------------------------------------------
			public string MachineName { get; }
			/// <summary>
			/// The worker and runner processes are started from this path, so all modes run the
			/// same executable.
			/// </summary>
			public string EntryFileName { get; }
			public string EntryProcessName { get; }
			public Process EntryProcess { get; }
			public string ParentProcessName { get; }

			//--------------------------------------------------------------------------------
			// ジョブ管理フォルダー回りの名前
			//--------------------------------------------------------------------------------
			public string JobBaseFolderName { get; }
			/// <summary>
			/// Relative paths such as job~&lt;machine&gt;\queue, combined with the work folder at
			/// each use; the machine name keeps each machine's queue separate when several machines
			/// share a work folder.
			/// </summary>
			public string JobQueueFolderName { get; }
			public string JobWorkFolderName { get; }

			//--------------------------------------------------------------------------------
			// ログ情報
			//--------------------------------------------------------------------------------
			public long StartDateTime { get; set; } = DateTime.Now.Ticks;
			/// <summary>
			/// Empty means Result writes nothing to a file; the worker has none unless
			/// CreateJobFolder switches it for one job.
			/// </summary>
			public string ResultFileName { get; set; } = string.Empty;
			public string StandardLogFileName { get; set; } = string.Empty;
			public string FailureLogFileName { get; set; } = string.Empty;
			/// <summary>
			/// Format passed to the Library file helpers for clash suffixes; argument 1 is printed
			/// with four digits, e.g. 3 becomes "_0003".
			/// </summary>
			public string SequenceNoSuffixFormatWhenFileExists { get; set; } = @"_{1:D4}";

			//--------------------------------------------------------------------------------
			// デバッグ
			//--------------------------------------------------------------------------------
			public string DebugSeparatorLine64 { get; private set; } = string.Empty;
			public string DebugSeparatorLine32 { get; private set; } = string.Empty;
			public string DebugSeparatorLine16 { get; private set; } = string.Empty;
			public bool Debug
			{
				get
				{
					return mDebug;
				}
				set
				{
					mDebug = value;
					// The separator strings follow Debug, so they are empty unless debug mode is
					// on.
					DebugSeparatorLine64 = Debug ? new string('-', 64) : string.Empty;
					DebugSeparatorLine32 = Debug ? new string('-', 32) : string.Empty;
					DebugSeparatorLine16 = Debug ? new string('-', 16) : string.Empty;
				}
			}

			//--------------------------------------------------------------------------------
			public ApplicationInformation()
			{
				//------------------------------------------------------------
				// 実行ファイルの名前
				//------------------------------------------------------------
				MachineName = Environment.MachineName;
				EntryFileName = Assembly.GetEntryAssembly().Location;
				EntryProcessName = Path.GetFileNameWithoutExtension(EntryFileName);
				EntryProcess = Process.GetCurrentProcess();
				JobMessageMemoryMappedFileNameTemplate = $@"{EntryProcessName}.IPC.JobMessage.{{0}}";

				ParentProcessName = Library.API.Process.ParentProcessName(EntryProcess.Id);

				//------------------------------------------------------------
				// ジョブフォルダーの管理フォルダー名
				//------------------------------------------------------------
				JobBaseFolderName = $@"job~{MachineName}";
				JobQueueFolderName = Library.IO.Path.Combine(JobBaseFolderName, JOB_QUEUE_FOLDER_NAME);
				JobWorkFolderName = Library.IO.Path.Combine(JobBaseFolderName, JOB_WORK_FOLDER_NAME);
			}
		}

		//--------------------------------------------------------------------------------
		// コマンド引数
		//--------------------------------------------------------------------------------
		private class ApplicationParameter
		{
			/// <summary>
			/// Filled by Main from the switches; a worker leaves the job fields at these defaults
			/// because it receives only -wf and log switches.
			/// </summary>
			public string InputApplicationFileName { get; set; } = string.Empty;
			public string OutputDocumentFileName { get; set; } = string.Empty;
			public bool WithOriginal { get; set; }
			public bool NoUseSpecifiedApp { get; set; }
			public bool MoveApplicationFileToWorkFolder { get; set; }
			/// <summary>
			/// Null until Main assigns DefaultWorkFolderName() or the -wf value, which happens
			/// before any use.
			/// </summary>
			public string WorkFolderName { get; set; }
			public string SuccessApplicationFolder { get; set; } = string.Empty;
			public string FailureApplicationFolder { get; set; } = string.Empty;
			public bool SuccessRemoveApplicationFile { get; set; }
			/// <summary>
			/// Used as the conversion limit in seconds unless -pto or the PDF page-count rule
			/// changes it.
			/// </summary>
			public int ProcessTimeout { get; set; } = PROCESS_MAX_TIMEOUT;
			public bool ProcessTimeoutIsSpecified { get; set; }
		}

		/// <summary>
		/// Static readonly fields are initialised in declaration order, and the constructor reads
		/// JOB_QUEUE_FOLDER_NAME and JOB_WORK_FOLDER_NAME. This field must stay below them, or
		/// those names would still be null when it runs.
		/// </summary>
		private static ApplicationInformation mAppInfo = new ApplicationInformation();
	}
}
