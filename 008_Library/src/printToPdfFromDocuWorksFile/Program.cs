using System;
using System.IO;
using System.Diagnostics;
using System.Reflection;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Text;
using System.Drawing;
using System.Globalization;
using System.Threading.Tasks;
using System.Printing;
using BelvoRo.DocuWorksAPI;
using UInt                              = System.UInt32;
using Library;
using Library.Extensions;
using Library.IPC;
using Library.Tasks;
using File                              = Library.IO.File;
using Path                              = Library.IO.Path;

namespace printToPdfFromDocuWorksFile
{
	class Program
	{
		#region スイッチ、定数

		private const string SWITCH_FILE = "";
		private const string SWITCH_INPUT_DOCUMENT_FILENAME = "i";
		private const string SWITCH_PRINTERNAME = "p";
		private const string SWITCH_OUTPUT_APPLICATION_FILENAME = "o";
		private const string SWITCH_MOVE_DOCUMENT_FILE_TO_WORK_FOLDER = "mdtw";
		private const string SWITCH_WORK_FOLDERNAME = "wf";
		private const string SWITCH_SUCCESS_DOCUMENT_FOLDERNAME = "sdf";
		private const string SWITCH_FAILURE_DOCUMENT_FOLDERNAME = "fdf";
		private const string SWITCH_SUCCESS_REMOVE_DOCUMENT_FILE = "srdf";
		private const string SWITCH_ASYNCHRONOUS = "async";
		private const string SWITCH_START_DATETIME = "sdt";
		private const string SWITCH_PRINTING_TIME_OUT = "pto";
		private const string SWITCH_PRINTING_PAGE_TIME_OUT = "ppto";
		private const string SWITCH_FORCE_TERMINATION_WHEN_TIME_OUT = "ftwto";
		private const string SWITCH_SAVE_SCREENSHOT_JUST_BEFORE_CLOSING_DIALOG = "ssjbcd";
		private const string SWITCH_SUCCESS_LOG_FILENAME = "slf";
		private const string SWITCH_FAILURE_LOG_FILENAME = "flf";
		private const string SWITCH_RESULT_FILENAME = "z";
		private const string SWITCH_EXIT_CODE = "ec";
		private const string SWITCH_HELP = "?";
		private const string SWITCH_WORKER = "worker";
		private const string SWITCH_RUNNER = "runner";
		private const string SWITCH_JOB_ENTRY_PROCESS_ID = "jepid";
		private const string SWITCH_DEBUG = "debug";
		private const string SWITCH_DEBUG_DO_NOT_CHECK_DOCUWORKS_FILE = "debug-dncdf";
		private const string SWITCH_DEBUG_DO_NOT_CHECK_DOCUWORKS_VIEWER_WINDOW = "debug-dncdvw";
		private const string SWITCH_DEBUG_PRINT_QUEUE_ACTION_CENTER_IS_RUNNING = "debug-pqacir";
		private const string SWITCH_DEBUG_PRINT_JOB_INFORMATION_IS_IN_ERROR = "debug-pjiiie";
		private const string SWITCH_DEBUG_UNEXPECTED_EXCEPTION_OCCURRED = "debug-ueo";

		private const int DOCUMENT_FILE_EXISTS_CHECK_INTERVAL = 100;
		private const int DOCUMENT_FILE_EXISTS_CHECK_TIMEOUT = DOCUMENT_FILE_EXISTS_CHECK_INTERVAL * 100;
		private const int PRINT_JOB_STATUS_CHECK_INTERVAL = 1000;
		private const int PROCESS_STATUS_CHECK_INTERVAL = 100;
		private const int TIME_TO_CHECK_IF_WINDOW_IS_HIDDEN = 100 * 2;
		private const int TIME_TO_CHECK_IF_WINDOW_IS_VISIBLE = 1000;
		private const int APPLICATION_FILE_CHECK_INTERVAL = 100;

		private static readonly string JOB_QUEUE_FOLDER_NAME = "queue";
		private static readonly string JOB_WORK_FOLDER_NAME = "work";
		private static readonly string JOB_ARGUMENTS_FILE_NAME = "arguments.txt";
		private static readonly string JOB_INPUT_FILE_FOLDER_NAME = "in";
		private static readonly int JOB_SEND_INTERVAL = 100;
		private static readonly int MESSAGE_LOOP_INTERVAL = 100;
		private static readonly int WORKER_LOOP_INTERVAL = 100;
		private static readonly int WORKER_TIME_TO_FINISH = 15000;
		private static readonly int WORKER_LAUNCH_TIME_TO_FINISH = 3000;
		private static readonly int SYNC_TIME_TO_FINISH = 10000;
		private static readonly int ALIVE_NOTIFICATION_INTERVAL = 1000;
		private const int PRINTING_MIN_TIMEOUT = 10;
		private const int AFTER_DOCUWORKS_VIEWER_DISPLAYED_DIALOG_TIMEOUT = 1000 * 10;

		#endregion

		private static ApplicationInformation mAppInfo = new ApplicationInformation();

		#region メソッド

		static void Main (string[] args)
		{
			try
			{
				Environment.ExitCode = 0;
				var versionInfo = Assembly.GetExecutingAssembly().GetName().Version;
				var switches = new Dictionary <string, int>
				{
					{ SWITCH_INPUT_DOCUMENT_FILENAME	, 1 },
					{ SWITCH_PRINTERNAME	, int.MaxValue },
					{ SWITCH_OUTPUT_APPLICATION_FILENAME	, 1 },
					{ SWITCH_MOVE_DOCUMENT_FILE_TO_WORK_FOLDER, 0 },
					{ SWITCH_WORK_FOLDERNAME, 1 },
					{ SWITCH_SUCCESS_DOCUMENT_FOLDERNAME	, 1 },
					{ SWITCH_FAILURE_DOCUMENT_FOLDERNAME	, 1 },
					{ SWITCH_SUCCESS_REMOVE_DOCUMENT_FILE	, 0 },
					{ SWITCH_ASYNCHRONOUS, 0 },
					{ SWITCH_START_DATETIME	, 1 },
					{ SWITCH_PRINTING_TIME_OUT	, 1 },
					{ SWITCH_PRINTING_PAGE_TIME_OUT	, 1 },
					{ SWITCH_FORCE_TERMINATION_WHEN_TIME_OUT	, 0 },
					{ SWITCH_SAVE_SCREENSHOT_JUST_BEFORE_CLOSING_DIALOG	, 1 },
					{ SWITCH_SUCCESS_LOG_FILENAME	, 1	 },
					{ SWITCH_FAILURE_LOG_FILENAME	, 1 },
					{ SWITCH_RESULT_FILENAME		, 1	 },
					{ SWITCH_HELP	, 0	 },
					{ SWITCH_EXIT_CODE	, 0	 },
					{ SWITCH_WORKER	, 0	 },
					{ SWITCH_RUNNER	, 0	 },
					{ SWITCH_JOB_ENTRY_PROCESS_ID	, 1	 },
					{ SWITCH_DEBUG	, int.MaxValue },
					{ SWITCH_DEBUG_DO_NOT_CHECK_DOCUWORKS_FILE	, 0	 },
					{ SWITCH_DEBUG_DO_NOT_CHECK_DOCUWORKS_VIEWER_WINDOW	, 0	 },
					{ SWITCH_DEBUG_PRINT_QUEUE_ACTION_CENTER_IS_RUNNING, 0	 },
					{ SWITCH_DEBUG_PRINT_JOB_INFORMATION_IS_IN_ERROR, 0 },
					{ SWITCH_DEBUG_UNEXPECTED_EXCEPTION_OCCURRED, 0	 },
				};
				var otherArgumentsList = new List <string>();
				var switchAndParamsDictionary	= Standard.ParseArgs (args, switches, otherArgumentsList, false);
				var appParam = new ApplicationParameter();
				mAppInfo.Debug = switchAndParamsDictionary.ContainsKey (SWITCH_DEBUG);
				mAppInfo.DebugDoNotCheckDocuWorksFile = switchAndParamsDictionary.ContainsKey (SWITCH_DEBUG_DO_NOT_CHECK_DOCUWORKS_FILE);
				mAppInfo.DebugDoNotCheckDocuWorksViewerWindow = switchAndParamsDictionary.ContainsKey (SWITCH_DEBUG_DO_NOT_CHECK_DOCUWORKS_VIEWER_WINDOW);
				mAppInfo.DebugPrintQueueActionCenterIsRunning = switchAndParamsDictionary.ContainsKey (SWITCH_DEBUG_PRINT_QUEUE_ACTION_CENTER_IS_RUNNING);
				mAppInfo.DebugPrintJobInformationIsInError = switchAndParamsDictionary.ContainsKey (SWITCH_DEBUG_PRINT_JOB_INFORMATION_IS_IN_ERROR);
				mAppInfo.DebugUnexpectedExceptionOccurred = switchAndParamsDictionary.ContainsKey (SWITCH_DEBUG_UNEXPECTED_EXCEPTION_OCCURRED);
				if (switchAndParamsDictionary.Keys.Count == 0 || switchAndParamsDictionary.ContainsKey (SWITCH_HELP))
				{
					Console.WriteLine ("============================================================================");
					Console.WriteLine ("DocuWorks文書をPDFファイルに変換                                {0}", versionInfo.ToString ());
					Console.WriteLine ("============================================================================");
					Console.WriteLine ();
					Console.WriteLine ("DocuWorks文書をPDFファイルに変換します。");
					Console.WriteLine ("※ DocuWorks Viewer の印刷機能から指定のプリンターに出力");
					Console.WriteLine ();
					Console.WriteLine ("----------------------------------------------------------------------------");
					Console.WriteLine ("使い方");
					Console.WriteLine ("----------------------------------------------------------------------------");
					Console.WriteLine ();
					Console.WriteLine ("printToPdfFromDocuWorksFile.exe -i 入力DocuWorks文書ファイル名 -p プリンター名 [ドライバー名 [ポート名]] [-o 出力PDFファイル名] [-wf 作業フォルダー名] [-mdtw] [-sdf 文書変換成功時のDocuWorks文書ファイル移動フォルダー名] [-fdf 文書変換失敗時のDocuWorks文書ファイル移動フォルダー名] [-srdf] [-async] [-pto 文書変換タイムアウト] [-ppto ページ出力タイムアウト] [-ftwto] [-ssjbcd スクリーンショットファイル名] [-slf ログファイル名] [-flf エラーログファイル名] [-z 結果ファイル名] [-ec] [-debug-dncdf]");
					Console.WriteLine ();
					Console.WriteLine ("----------------------------------------------------------------------------");
					Console.WriteLine ("スイッチ");
					Console.WriteLine ("----------------------------------------------------------------------------");
					Console.WriteLine ();
					Console.WriteLine ("-i 入力DocuWorks文書ファイル名");
					Console.WriteLine ("  変換元のDocuWorks文書ファイル名を指定します。");
					Console.WriteLine ("  DocuWorks文書ファイルのドキュメントとバインダーに対応しています。 (拡張子 .xdw .xbd)");
					Console.WriteLine ();
					Console.WriteLine ("-p プリンター名 [ドライバー名 [ポート名]]");
					Console.WriteLine ("  変換に使用するプリンター名、ドライバー名、ポート名を指定します。");
					Console.WriteLine ("  -o を指定している、かつ、-p でプリンター名のみ指定した時は、プリンター名をドライバー名として使用します。");
					Console.WriteLine ("  -o を指定した時は、-p で指定したポート名は無効となります。");
					Console.WriteLine ();
					Console.WriteLine ("-o 出力PDFファイル名");
					Console.WriteLine ("  出力するPDFファイル名を指定します。");
					Console.WriteLine ("  出力先フォルダーに同一ファイル名のファイルが存在する時は、ファイル名に連番を付与して重複しないファイル名で出力します。");
					Console.WriteLine ("  出力先フォルダーが存在しない時はフォルダーを作成します。");
					Console.WriteLine ();
					Console.WriteLine ("-wf 作業フォルダー名");
					Console.WriteLine ("  文書変換で使用する作業フォルダーを指定します。書き込めるフォルダーを指定してください。");
					Console.WriteLine ("  省略した時は exe のフォルダーを使用します。exe のフォルダーに書き込めない時は %LOCALAPPDATA%\\BelvoRo\\printToPdfFromDocuWorksFile を使用します。");
					Console.WriteLine ("  文書変換は PC で 1 つのワーカープロセスが順に行います。ワーカープロセスが動いている時は、そのワーカープロセスの作業フォルダーを使用します。");
					Console.WriteLine ();
					Console.WriteLine ("-mdtw");
					Console.WriteLine ("  文書変換前にDocuWorks文書ファイルを作業フォルダーに移動します。");
					Console.WriteLine ("  -mdtw スイッチを指定する時は、-sdf スイッチ、-srdf スイッチの何れかと -fdf スイッチで変換処理後のDocuWorks文書ファイル移動フォルダーなどを指定してください。");
					Console.WriteLine ();
					Console.WriteLine ("-sdf 文書変換成功時の入力DocuWorks文書ファイル移動フォルダー名");
					Console.WriteLine ("  文書変換成功時のDocuWorks文書ファイル移動フォルダーを指定します。");
					Console.WriteLine ("  移動先フォルダーに同一ファイル名のファイルが存在する時は、ファイル名に連番を付与して重複しないファイル名で移動します。");
					Console.WriteLine ("  移動先フォルダーが存在しない時はフォルダーを作成します。");
					Console.WriteLine ("  -mdtw スイッチを指定した時に適用されます。");
					Console.WriteLine ();
					Console.WriteLine ("-fdf 文書変換失敗時の入力DocuWorks文書ファイル移動フォルダー名");
					Console.WriteLine ("  文書変換失敗時のDocuWorks文書ファイル移動フォルダーを指定します。");
					Console.WriteLine ("  移動先フォルダーに同一ファイル名のファイルが存在する時は、ファイル名に連番を付与して重複しないファイル名で移動します。");
					Console.WriteLine ("  移動先フォルダーが存在しない時はフォルダーを作成します。");
					Console.WriteLine ("  -mdtw スイッチを指定した時に適用されます。");
					Console.WriteLine ();
					Console.WriteLine ("-srdf");
					Console.WriteLine ("  文書変換成功時にDocuWorks文書ファイルを削除します。");
					Console.WriteLine ("  -mdtw スイッチを指定した時に適用されます。");
					Console.WriteLine ("  -sdf スイッチが指定されていた時は無視されます。");
					Console.WriteLine ();
					Console.WriteLine ("-async");
					Console.WriteLine ("  文書変換を非同期実行します。");
					Console.WriteLine ("  文書変換を実行する別プロセスを起動後、自プロセスはすぐに終了します。");
					Console.WriteLine ();
					Console.WriteLine ("-pto 文書変換タイムアウト");
					Console.WriteLine ("  文書変換のタイムアウト値を秒で指定します。");
					Console.WriteLine ("  DocuWorks Viewer の起動からプリンターがPDFファイルを出力し終わるまでの時間が対象となります。");
					Console.WriteLine ("  タイムアウト発生時には印刷ジョブをキャンセルします。(状況によっては印刷ジョブが残ってしまう事があります)");
					Console.WriteLine ("  省略した時はタイムアウトの処理は行いません。");
					Console.WriteLine ();
					Console.WriteLine ("-ppto ページ出力タイムアウト");
					Console.WriteLine ("  ページ出力のタイムアウト値を秒で指定します。");
					Console.WriteLine ("  指定した時間が経過しても印刷ジョブのページ数が変化しなかった時にタイムアウトとなります。");
					Console.WriteLine ("  タイムアウト発生時には印刷ジョブをキャンセルします。(状況によっては印刷ジョブが残ってしまう事があります)");
					Console.WriteLine ("  省略した時はタイムアウトの処理は行いません。");
					Console.WriteLine ();
					Console.WriteLine ("-ftwto");
					Console.WriteLine ("  文書変換、または、ページ出力のタイムアウト発生時に DocuWorks Viewer が起動していた場合は、DocuWorks Viewer を強制終了します。");
					Console.WriteLine ("  -pto または -ppto を指定した時に適用されます。");
					Console.WriteLine ("  省略した時は強制終了の処理は行いません。");
					Console.WriteLine ();
					Console.WriteLine ("-ssjbcd スクリーンショットファイル名");
					Console.WriteLine ("  DocuWorks Viewer がダイアログを表示した際に保存するスクリーンショットファイル名を指定します。");
					Console.WriteLine ("  スクリーンショットファイルの拡張子は .png, .jpeg (.jpg), .tiff (.tif), .bmp の何れかです。");
					Console.WriteLine ("  スクリーンショットを保存する際にファイル名の末尾にプロセスIDと日時の文字列を付与します。");
					Console.WriteLine ("  例)");
					Console.WriteLine ("    screenshot.png → screenshot.6548.20251113_143734.567.png");
					Console.WriteLine ("  省略した時はスクリーンショットの保存は行いません。");
					Console.WriteLine ();
					Console.WriteLine ("-slf ログファイル名");
					Console.WriteLine ("  ログを出力するファイル名を指定します。");
					Console.WriteLine ("  ログファイルが存在していた時は追加書き込みします。");
					Console.WriteLine ("  ログファイルを出力するフォルダーが存在しない時はフォルダーを作成します。");
					Console.WriteLine ();
					Console.WriteLine ("-flf エラーログファイル名");
					Console.WriteLine ("  エラーログを出力するファイル名を指定します。");
					Console.WriteLine ("  エラーログファイルが存在していた時は追加書き込みします。");
					Console.WriteLine ("  エラーログファイルを出力するフォルダーが存在しない時はフォルダーを作成します。");
					Console.WriteLine ();
					Console.WriteLine ("-z 結果ファイル名");
					Console.WriteLine ("  処理結果を出力します。");
					Console.WriteLine ("  結果ファイルが存在していた時は上書きします。");
					Console.WriteLine ("  処理結果を出力するフォルダーが存在しない時はフォルダーを作成します。");
					Console.WriteLine ();
					Console.WriteLine ("-ec");
					Console.WriteLine ("  終了コードと結果ファイルに出力されるエラーメッセージの一覧を出力します。");
					Console.WriteLine ();
					Console.WriteLine ("-debug-dncdf");
					Console.WriteLine ("  変換元のDocuWorks文書ファイルのチェックを行わないようにします。");
					Console.WriteLine ("  テストなどで DocuWorks Viewer にダイアログを表示させたい時に使用します。");
					Console.WriteLine ();
					Console.WriteLine ("-debug-dncdvw");
					Console.WriteLine ("  DocuWorks Viewer が表示するダイアログのチェックを行わないようにします。");
					Console.WriteLine ("  テストなどで DocuWorks Viewer が表示するダイアログを無視したい時に使用します。");
					Console.WriteLine ();
					Console.WriteLine ("-debug-pqacir");
					Console.WriteLine ("  DocuWorks Viewer 起動後に印刷キューアプリケーションが起動した事にします。");
					Console.WriteLine ("  テストなどで使用します。");
					Console.WriteLine ();
					Console.WriteLine ("-debug-pjiiie");
					Console.WriteLine ("  DocuWorks Viewer 終了後の印刷完了待ちで、対象印刷ジョブ情報の取得でエラーが発生した事にします。");
					Console.WriteLine ("  テストなどで使用します。");
					Console.WriteLine ();
					Console.WriteLine ("-debug-ueo");
					Console.WriteLine ("  DocuWorks Viewer 終了後に予期せぬ例外を発生させます。");
					Console.WriteLine ("  テストなどで使用します。");
					Console.WriteLine ();
					return;
				}
				if (switchAndParamsDictionary.ContainsKey (SWITCH_EXIT_CODE))
				{
					Console.WriteLine ("============================================================================");
					Console.WriteLine ("DocuWorks文書をPDFファイルに変換                                {0}", versionInfo.ToString ());
					Console.WriteLine ("============================================================================");
					Console.WriteLine ();
					Console.WriteLine ("終了コードと結果ファイルに出力されるエラーメッセージ");
					Console.WriteLine ();
					Console.WriteLine ("※ 結果ファイルに出力されるメッセージの内容はオプションスイッチの指定によって変化します。以下は代表的なメッセージの例です。");
					Console.WriteLine ();
					Console.WriteLine ("-2");
					Console.WriteLine ("印刷ジョブ情報の確認中に印刷ジョブ情報が使用不可となった為、印刷終了は確認できませんでした。");
					Console.WriteLine ();
					Console.WriteLine (" 0");
					Console.WriteLine ("正常終了");
					Console.WriteLine ();
					Console.WriteLine (" 1");
					Console.WriteLine ("対象外のスイッチが指定されています。 'スイッチ'");
					Console.WriteLine ();
					Console.WriteLine (" 2");
					Console.WriteLine ("入力DocuWorks文書ファイルが指定されていません。");
					Console.WriteLine ();
					Console.WriteLine (" 3");
					Console.WriteLine ("出力PDFファイルが指定されていません。");
					Console.WriteLine ();
					Console.WriteLine (" 4");
					Console.WriteLine ("結果ファイルが指定されていません。");
					Console.WriteLine ();
					Console.WriteLine (" 5");
					Console.WriteLine ("結果ファイルの書き込みに失敗しました。");
					Console.WriteLine ();
					Console.WriteLine (" 6");
					Console.WriteLine ("入力DocuWorks文書ファイルが存在しません。 '入力DocuWorks文書ファイル名'");
					Console.WriteLine ();
					Console.WriteLine (" 7");
					Console.WriteLine ("ログファイルが指定されていません。");
					Console.WriteLine ();
					Console.WriteLine (" 8");
					Console.WriteLine ("エラーログファイルが指定されていません。");
					Console.WriteLine ();
					Console.WriteLine (" 9");
					Console.WriteLine ("作業フォルダーが指定されていません。");
					Console.WriteLine ();
					Console.WriteLine ("10");
					Console.WriteLine ("作業フォルダーの作成に失敗しました。 '作業フォルダー'");
					Console.WriteLine ();
					Console.WriteLine ("11");
					Console.WriteLine ("文書変換成功時のDocuWorks文書ファイル移動フォルダー、文書変換成功時にDocuWorks文書ファイルを削除、何れも指定されていません。");
					Console.WriteLine ();
					Console.WriteLine ("12");
					Console.WriteLine ("文書変換成功時のDocuWorks文書ファイル移動フォルダーの作成に失敗しました。 '文書変換成功時のDocuWorks文書ファイル移動フォルダー'");
					Console.WriteLine ();
					Console.WriteLine ("13");
					Console.WriteLine ("文書変換失敗時のDocuWorks文書ファイル移動フォルダーが指定されていません。");
					Console.WriteLine ();
					Console.WriteLine ("14");
					Console.WriteLine ("文書変換失敗時のDocuWorks文書ファイル移動フォルダーの作成に失敗しました。 '文書変換失敗時のDocuWorks文書ファイル移動フォルダー'");
					Console.WriteLine ();
					Console.WriteLine ("16");
					Console.WriteLine ("文書変換タイムアウトは{0}以上の整数を指定してください。 '文書変換タイムアウト'", PRINTING_MIN_TIMEOUT);
					Console.WriteLine ();
					Console.WriteLine ("17");
					Console.WriteLine ("ページ出力タイムアウトは{0}以上の整数を指定してください。 'ページ出力タイムアウト'", PRINTING_MIN_TIMEOUT);
					Console.WriteLine ();
					Console.WriteLine ("18");
					Console.WriteLine ("スクリーンショットを保存する時は、スクリーンショットファイル名を指定してください。");
					Console.WriteLine ();
					Console.WriteLine ("19");
					Console.WriteLine ("入力DocuWorks文書ファイルを作業フォルダーへ移動する際にエラーが発生しました。");
					Console.WriteLine ();
					Console.WriteLine ("20");
					Console.WriteLine ("入力DocuWorks文書ファイルを作業フォルダーへコピーする際にエラーが発生しました。");
					Console.WriteLine ();
					Console.WriteLine ("21");
					Console.WriteLine ("作業フォルダーのDocuWorks文書ファイルを変換成功時のフォルダーへコピーする際にエラーが発生しました。");
					Console.WriteLine ();
					Console.WriteLine ("22");
					Console.WriteLine ("作業フォルダーのDocuWorks文書ファイルを変換失敗時のフォルダーへコピーする際にエラーが発生しました。");
					Console.WriteLine ();
					Console.WriteLine ("23");
					Console.WriteLine ("作業フォルダーのDocuWorks文書ファイルをDocuWorks文書ファイル退避フォルダーへコピーする際にエラーが発生しました。");
					Console.WriteLine ();
					Console.WriteLine ("24");
					Console.WriteLine ("作業フォルダーのPDFファイルを出力PDFファイルフォルダーへコピーする際にエラーが発生しました。");
					Console.WriteLine ();
					Console.WriteLine ("25");
					Console.WriteLine ("文書変換タイムアウトが発生しました。 '入力DocuWorks文書ファイル名'");
					Console.WriteLine ();
					Console.WriteLine ("26");
					Console.WriteLine ("文書変換に失敗しました。 '入力DocuWorks文書ファイル名'");
					Console.WriteLine ();
					Console.WriteLine ("27");
					Console.WriteLine ("DocuWorksがインストールされていません。");
					Console.WriteLine ();
					Console.WriteLine ("28");
					Console.WriteLine ("DocuWorksインストールパスの取得に失敗しました。 'エラーメッセージ'");
					Console.WriteLine ();
					Console.WriteLine ("29");
					Console.WriteLine ("DocuWorks Viewerが見つかりません。 'DocuWorks Viewer ファイル名'");
					Console.WriteLine ();
					Console.WriteLine ("30");
					Console.WriteLine ("文書変換可能なDocuWorks文書ファイルはドキュメントとバインダーです。 (拡張子 .xdw .xbd) '入力DocuWorks文書ファイル名'");
					Console.WriteLine ();
					Console.WriteLine ("31");
					Console.WriteLine ("入力DocuWorks文書ファイルのページ数が0です。 '入力DocuWorks文書ファイル名'");
					Console.WriteLine ();
					Console.WriteLine ("32");
					Console.WriteLine ("入力DocuWorks文書ファイルのオープンに失敗しました。 '入力DocuWorks文書ファイル名'");
					Console.WriteLine ();
					Console.WriteLine ("33");
					Console.WriteLine ("プリンター名が指定されていません。");
					Console.WriteLine ();
					Console.WriteLine ("34");
					Console.WriteLine ("プリンター情報の取得に失敗しました。");
					Console.WriteLine ();
					Console.WriteLine ("35");
					Console.WriteLine ("印刷キューアプリケーションが実行中です。印刷キューアプリケーションを終了してください。");
					Console.WriteLine ();
					Console.WriteLine ("36");
					Console.WriteLine ("ジョブフォルダーの作成に失敗しました。 'ジョブフォルダー名'");
					Console.WriteLine ();
					Console.WriteLine ("37");
					Console.WriteLine ("ワーカープロセスとの通信でタイムアウトが発生しました。");
					Console.WriteLine ();
					Console.WriteLine ("99");
					Console.WriteLine ("例外が発生しました。 'エラーメッセージ'");
					Console.WriteLine ();
					return;
				}
				mAppInfo.ApplicationType = ApplicationType.Sync;
				if (switchAndParamsDictionary.ContainsKey (SWITCH_ASYNCHRONOUS))
				{
					mAppInfo.ApplicationType = ApplicationType.Async;
				}
				else if (switchAndParamsDictionary.ContainsKey (SWITCH_WORKER))
				{
					mAppInfo.ApplicationType = ApplicationType.Worker;
				}
				else if (switchAndParamsDictionary.ContainsKey (SWITCH_RUNNER))
				{
					mAppInfo.ApplicationType = ApplicationType.Runner;
				}
				if (switchAndParamsDictionary.ContainsKey (SWITCH_JOB_ENTRY_PROCESS_ID)
					&& 0 < switchAndParamsDictionary [SWITCH_JOB_ENTRY_PROCESS_ID].Count
					&& int.TryParse (switchAndParamsDictionary [SWITCH_JOB_ENTRY_PROCESS_ID][0], out int jobEntryProcessId)
					&& 0 < jobEntryProcessId)
				{
					mAppInfo.JobEntryProcessId = jobEntryProcessId;
				}
				if (switchAndParamsDictionary.ContainsKey (SWITCH_START_DATETIME)
					&& 0 < switchAndParamsDictionary [SWITCH_START_DATETIME].Count
					&& long.TryParse (switchAndParamsDictionary [SWITCH_START_DATETIME][0], out long dateTime)
					&& 0 < dateTime)
				{
					mAppInfo.StartDateTime = dateTime;
				}
				// The result file is written with code 0 right away, so a process that dies later
				// still leaves a result file behind; later calls overwrite it.
				if (switchAndParamsDictionary.ContainsKey (SWITCH_RESULT_FILENAME))
				{
					if (0 < switchAndParamsDictionary [SWITCH_RESULT_FILENAME].Count && !string.IsNullOrWhiteSpace (switchAndParamsDictionary [SWITCH_RESULT_FILENAME][0]))
					{
						mAppInfo.ResultFileName = switchAndParamsDictionary [SWITCH_RESULT_FILENAME][0];
						Result (0, "");
					}
					else
					{
						Result (4, "結果ファイルが指定されていません。");
						return;
					}
				}
				if (switchAndParamsDictionary.ContainsKey (SWITCH_SUCCESS_LOG_FILENAME))
				{
					if (0 < switchAndParamsDictionary [SWITCH_SUCCESS_LOG_FILENAME].Count && !string.IsNullOrWhiteSpace (switchAndParamsDictionary [SWITCH_SUCCESS_LOG_FILENAME][0]))
					{
						mAppInfo.StandardLogFileName = switchAndParamsDictionary [SWITCH_SUCCESS_LOG_FILENAME][0];
					}
					else
					{
						Result (7, "ログファイルが指定されていません。");
						return;
					}
				}
				if (switchAndParamsDictionary.ContainsKey (SWITCH_FAILURE_LOG_FILENAME))
				{
					if (0 < switchAndParamsDictionary [SWITCH_FAILURE_LOG_FILENAME].Count && !string.IsNullOrWhiteSpace (switchAndParamsDictionary [SWITCH_FAILURE_LOG_FILENAME][0]))
					{
						mAppInfo.FailureLogFileName = switchAndParamsDictionary [SWITCH_FAILURE_LOG_FILENAME][0];
					}
					else
					{
						Result (8, "エラーログファイルが指定されていません。");
						return;
					}
				}
				// Arguments that match no known switch make the run fail with code 1, listing each
				// with a leading "-".
				if (0 < otherArgumentsList.Count)
				{
					ResultWithWriteLog (1, "対象外のスイッチが指定されています。 " + string.Join (" ", otherArgumentsList.Select (a => $"-{a}")));
					return;
				}

				if (!BelvoRo.DocuWorks.IsInstalled)
				{
					ResultWithWriteLog (27, "DocuWorksがインストールされていません。");
					return;
				}
				string installPath = null;
				try
				{
					installPath = BelvoRo.DocuWorks.Information (XDW_GI.XDW_GI_INSTALLPATH);
				}
				catch (Exception err)
				{
					ResultWithWriteLog (28, "DocuWorksインストールパスの取得に失敗しました。 '" + err.Message + "'");
					return;
				}
				appParam.DocuWorksViewerFileName = Path.Combine (installPath, "bin", "dwviewer.exe");
				if (!System.IO.File.Exists (appParam.DocuWorksViewerFileName))
				{
					ResultWithWriteLog (29, "DocuWorks Viewerが見つかりません。 '" + appParam.DocuWorksViewerFileName + "'");
					return;
				}

				appParam.WorkFolderName = DefaultWorkFolderName();
				if (switchAndParamsDictionary.ContainsKey (SWITCH_WORK_FOLDERNAME))
				{
					if (0 < switchAndParamsDictionary [SWITCH_WORK_FOLDERNAME].Count && !string.IsNullOrWhiteSpace (switchAndParamsDictionary [SWITCH_WORK_FOLDERNAME][0]))
					{
						appParam.WorkFolderName = switchAndParamsDictionary [SWITCH_WORK_FOLDERNAME][0];
						if (!Directory.Exists (appParam.WorkFolderName))
						{
							try
							{
								Directory.CreateDirectory (appParam.WorkFolderName);
							}
							catch
							{
								ResultWithWriteLog (10, "作業フォルダーの作成に失敗しました。 '" + appParam.WorkFolderName + "'");
								return;
							}
						}
					}
					else
					{
						ResultWithWriteLog (9, "作業フォルダーが指定されていません。");
						return;
					}
				}

				// Input, printer, output and move options are checked only by entry and runner
				// processes; the worker takes its job settings from each queued arguments file.
				if (mAppInfo.ApplicationType != ApplicationType.Worker)
				{
					if (IsPrintQueueActionCenterRunning())
					{
						ResultWithWriteLog (35, "印刷キューアプリケーションが実行中です。印刷キューアプリケーションを終了してください。");
						return;
					}
					if (switchAndParamsDictionary.ContainsKey (SWITCH_INPUT_DOCUMENT_FILENAME)
						&& 0 < switchAndParamsDictionary [SWITCH_INPUT_DOCUMENT_FILENAME].Count
						&& !string.IsNullOrWhiteSpace (switchAndParamsDictionary [SWITCH_INPUT_DOCUMENT_FILENAME][0]))
					{
						appParam.InputDocumentFileName = switchAndParamsDictionary [SWITCH_INPUT_DOCUMENT_FILENAME][0];
						if (!System.IO.File.Exists (appParam.InputDocumentFileName))
						{
							ResultWithWriteLog (6, $"入力{"DocuWorks文書"}ファイルが存在しません。 '{appParam.InputDocumentFileName}'");
							return;
						}
					}
					else
					{
						ResultWithWriteLog (2, $"入力{"DocuWorks文書"}ファイルが指定されていません。");
						return;
					}
					var inputDocumentFileExt = System.IO.Path.GetExtension (appParam.InputDocumentFileName).ToLower();
					if (!(inputDocumentFileExt == ".xdw" || inputDocumentFileExt == ".xbd"))
					{
						ResultWithWriteLog (30, $"文書変換可能な{"DocuWorks文書ファイル"}はドキュメントとバインダーです。 (拡張子 .xdw .xbd) '{appParam.InputDocumentFileName}'");
						return;
					}
					if (!mAppInfo.DebugDoNotCheckDocuWorksFile)
					{
						try
						{
							using (var doc = new BelvoRo.DocuWorksDocument (appParam.InputDocumentFileName, (XDW_OPEN_MODE_EX) null, (XDW_BINDER_INITIAL_DATA_V10) null))
							{
								appParam.InputDocumentPageCount = doc.Info.Pages.Value;
								if (appParam.InputDocumentPageCount == 0)
								{
									ResultWithWriteLog (31, $"入力{"DocuWorks文書"}ファイルのページ数が0です。 '{appParam.InputDocumentFileName}'");
									return;
								}
							}
						}
						catch (Exception err)
						{
							ResultWithWriteLog (32, "入力DocuWorks文書ファイルのオープンに失敗しました。 '" + err.Message + "'");
							return;
						}
					}
					if (switchAndParamsDictionary.ContainsKey (SWITCH_PRINTERNAME)
						&& 0 < switchAndParamsDictionary [SWITCH_PRINTERNAME].Count
						&& !string.IsNullOrWhiteSpace (switchAndParamsDictionary [SWITCH_PRINTERNAME][0]))
					{
						appParam.PrinterName = switchAndParamsDictionary [SWITCH_PRINTERNAME][0];
						if (1 < switchAndParamsDictionary [SWITCH_PRINTERNAME].Count && !string.IsNullOrWhiteSpace (switchAndParamsDictionary [SWITCH_PRINTERNAME][1]))
						{
							appParam.DriverName = switchAndParamsDictionary [SWITCH_PRINTERNAME][1];
						}
						if (2 < switchAndParamsDictionary [SWITCH_PRINTERNAME].Count && !string.IsNullOrWhiteSpace (switchAndParamsDictionary [SWITCH_PRINTERNAME][2]))
						{
							appParam.PortName = switchAndParamsDictionary [SWITCH_PRINTERNAME][2];
						}
					}
					else
					{
						ResultWithWriteLog (33, "プリンター名が指定されていません。");
						return;
					}
					try
					{
						appParam.PrintServer = new Library.Printing.PrintServer (appParam.PrinterName);
					}
					catch (Exception err)
					{
						ResultWithWriteLog (34, err.Message);
						return;
					}
					// With -o the output file is passed to the viewer in place of the port, so any
					// port from -p is dropped, and a printer name given alone also serves as the
					// driver name.
					if (switchAndParamsDictionary.ContainsKey (SWITCH_OUTPUT_APPLICATION_FILENAME))
					{
						if (0 < switchAndParamsDictionary [SWITCH_OUTPUT_APPLICATION_FILENAME].Count && !string.IsNullOrWhiteSpace (switchAndParamsDictionary [SWITCH_OUTPUT_APPLICATION_FILENAME][0]))
						{
							appParam.OutputApplicationFileName = switchAndParamsDictionary [SWITCH_OUTPUT_APPLICATION_FILENAME][0];
							if (string.IsNullOrWhiteSpace (appParam.DriverName))
							{
								appParam.DriverName = appParam.PrinterName;
							}
							appParam.PortName = "";
						}
						else
						{
							ResultWithWriteLog (3, "出力PDFファイルが指定されていません。");
							return;
						}
					}
					if (switchAndParamsDictionary.ContainsKey (SWITCH_SUCCESS_DOCUMENT_FOLDERNAME))
					{
						if (0 < switchAndParamsDictionary [SWITCH_SUCCESS_DOCUMENT_FOLDERNAME].Count && !string.IsNullOrWhiteSpace (switchAndParamsDictionary [SWITCH_SUCCESS_DOCUMENT_FOLDERNAME][0]))
						{
							appParam.SuccessDocumentFolder = switchAndParamsDictionary [SWITCH_SUCCESS_DOCUMENT_FOLDERNAME][0];
							if (!Directory.Exists (appParam.SuccessDocumentFolder))
							{
								try
								{
									Directory.CreateDirectory (appParam.SuccessDocumentFolder);
								}
								catch
								{
									ResultWithWriteLog (12, "文書変換成功時のDocuWorks文書ファイル移動フォルダーの作成に失敗しました。 '" + appParam.SuccessDocumentFolder + "'");
									return;
								}
							}
						}
						else
						{
							ResultWithWriteLog (11, "文書変換成功時のDocuWorks文書ファイル移動フォルダーが指定されていません。");
							return;
						}
					}
					if (switchAndParamsDictionary.ContainsKey (SWITCH_FAILURE_DOCUMENT_FOLDERNAME))
					{
						if (0 < switchAndParamsDictionary [SWITCH_FAILURE_DOCUMENT_FOLDERNAME].Count && !string.IsNullOrWhiteSpace (switchAndParamsDictionary [SWITCH_FAILURE_DOCUMENT_FOLDERNAME][0]))
						{
							appParam.FailureDocumentFolder = switchAndParamsDictionary [SWITCH_FAILURE_DOCUMENT_FOLDERNAME][0];
							if (!Directory.Exists (appParam.FailureDocumentFolder))
							{
								try
								{
									Directory.CreateDirectory (appParam.FailureDocumentFolder);
								}
								catch
								{
									ResultWithWriteLog (14, "文書変換失敗時のDocuWorks文書ファイル移動フォルダーの作成に失敗しました。 '" + appParam.FailureDocumentFolder + "'");
									return;
								}
							}
						}
						else
						{
							ResultWithWriteLog (13, "文書変換失敗時のDocuWorks文書ファイル移動フォルダーが指定されていません。");
							return;
						}
					}
					appParam.SuccessRemoveDocumentFile = switchAndParamsDictionary.ContainsKey (SWITCH_SUCCESS_REMOVE_DOCUMENT_FILE);
					// -mdtw needs a success destination (folder or delete) and a failure folder;
					// when both -sdf and -srdf are given, the folder wins and -srdf is cleared.
					if (switchAndParamsDictionary.ContainsKey (SWITCH_MOVE_DOCUMENT_FILE_TO_WORK_FOLDER))
					{
						appParam.MoveDocumentFileToWorkFolder = true;
						if (String.IsNullOrWhiteSpace (appParam.SuccessDocumentFolder) && !appParam.SuccessRemoveDocumentFile)
						{
							ResultWithWriteLog (11, "文書変換成功時のDocuWorks文書ファイル移動フォルダー、文書変換成功時にDocuWorks文書ファイルを削除、何れも指定されていません。");
							return;
						}
						if (!String.IsNullOrWhiteSpace (appParam.SuccessDocumentFolder))
						{
							appParam.SuccessRemoveDocumentFile = false;
						}
						if (String.IsNullOrWhiteSpace (appParam.FailureDocumentFolder))
						{
							ResultWithWriteLog (13, "文書変換失敗時のDocuWorks文書ファイル移動フォルダーが指定されていません。");
							return;
						}
					}
					// Timeouts are whole seconds of at least PRINTING_MIN_TIMEOUT (10); a value
					// left unset stays 0, which the runner treats as no timeout.
					if (switchAndParamsDictionary.ContainsKey (SWITCH_PRINTING_TIME_OUT)
						&& 0 < switchAndParamsDictionary [SWITCH_PRINTING_TIME_OUT].Count)
					{
						if (int.TryParse (switchAndParamsDictionary [SWITCH_PRINTING_TIME_OUT][0], out int printingTimeout)
							&& PRINTING_MIN_TIMEOUT <= printingTimeout)
						{
							appParam.PrintingTimeout = printingTimeout;
						}
						else
						{
							ResultWithWriteLog (16, $"文書変換タイムアウトは{PRINTING_MIN_TIMEOUT}以上の整数を指定してください。 '{switchAndParamsDictionary [SWITCH_PRINTING_TIME_OUT][0]}'");
							return;
						}
					}
					if (switchAndParamsDictionary.ContainsKey (SWITCH_PRINTING_PAGE_TIME_OUT)
						&& 0 < switchAndParamsDictionary [SWITCH_PRINTING_PAGE_TIME_OUT].Count)
					{
						if (int.TryParse (switchAndParamsDictionary [SWITCH_PRINTING_PAGE_TIME_OUT][0], out int printingPageTimeout)
							&& PRINTING_MIN_TIMEOUT <= printingPageTimeout)
						{
							appParam.PrintingPageTimeout = printingPageTimeout;
						}
						else
						{
							ResultWithWriteLog (17, $"ページ出力タイムアウトは{PRINTING_MIN_TIMEOUT}以上の整数を指定してください。 '{switchAndParamsDictionary [SWITCH_PRINTING_PAGE_TIME_OUT][0]}'");
							return;
						}
					}
					appParam.ForceTerminationWhenTimeout = switchAndParamsDictionary.ContainsKey (SWITCH_FORCE_TERMINATION_WHEN_TIME_OUT);
					if (switchAndParamsDictionary.ContainsKey (SWITCH_SAVE_SCREENSHOT_JUST_BEFORE_CLOSING_DIALOG))
					{
						if (0 < switchAndParamsDictionary [SWITCH_SAVE_SCREENSHOT_JUST_BEFORE_CLOSING_DIALOG].Count)
						{
							appParam.ScreenshotFileName = switchAndParamsDictionary [SWITCH_SAVE_SCREENSHOT_JUST_BEFORE_CLOSING_DIALOG][0];
						}
						else
						{
							ResultWithWriteLog (18, "スクリーンショットを保存する時は、スクリーンショットファイル名を指定してください。");
							return;
						}
					}
				}

				if (mAppInfo.ApplicationType == ApplicationType.Runner)
				{
					Runner (appParam);
				}
				else
				{
					mAppInfo.JobEntryMemoryMappedFile = new MemoryMappedFile (mAppInfo.EntryProcessName + ".IPC.JobEntry", null);
					mAppInfo.WorkerMutex = new Mutex (mAppInfo.EntryProcessName + ".Mutex.Worker");
					if (mAppInfo.ApplicationType == ApplicationType.Worker)
					{
						// Every worker launch tries to take the worker mutex for up to
						// WORKER_LAUNCH_TIME_TO_FINISH (3000 ms); the one that fails exits
						// quietly, which keeps a single worker per PC.
						bool acquired = Standard.Retry (() => mAppInfo.WorkerMutex.WaitOneNonBlocking(), WORKER_LAUNCH_TIME_TO_FINISH, JOB_SEND_INTERVAL);
						if (acquired)
						{
							Worker (appParam);
						}
						else
						{
							if (mAppInfo.Debug)
							{
								WriteLog (0, string.Join ("\t", "[DEBUG]", "ワーカーが存在するので終了"), true);
							}
						}
					}
					else
					{
						// Entry processes (sync or async) never print themselves; they make sure a
						// worker is running, hand it the job through shared memory, and then
						// either return or wait.
						var commandLine = Standard.SplitExecuteFileNameAndParametersInCommandString (Environment.CommandLine);
						if (1 < commandLine.Length)
						{
							WriteLog (0, "コマンド引数: " + commandLine [1], true);
						}
						var queueFolderName = Path.Combine (appParam.WorkFolderName, mAppInfo.JobQueueFolderName);
						try
						{
							Directory.CreateDirectory (queueFolderName);
						}
						catch
						{
							ResultWithWriteLog (36, "ジョブキューフォルダーの作成に失敗しました。 '" + queueFolderName + "'");
							return;
						}
						var appParamDictionary = new Dictionary <string, List <string>>
						{
							{ SWITCH_WORK_FOLDERNAME, new List <string> { appParam.WorkFolderName } },
							{ SWITCH_WORKER, new List <string> () },
						};
						if (switchAndParamsDictionary.ContainsKey (SWITCH_SUCCESS_LOG_FILENAME))
						{
							appParamDictionary [SWITCH_SUCCESS_LOG_FILENAME] = switchAndParamsDictionary [SWITCH_SUCCESS_LOG_FILENAME];
						}
						if (switchAndParamsDictionary.ContainsKey (SWITCH_FAILURE_LOG_FILENAME))
						{
							appParamDictionary [SWITCH_FAILURE_LOG_FILENAME] = switchAndParamsDictionary [SWITCH_FAILURE_LOG_FILENAME];
						}
						if (mAppInfo.Debug)
						{
							appParamDictionary [SWITCH_DEBUG] = new List <string> ();
						}
						var appParamString = Standard.ConvertParameterToArgumentsString (appParamDictionary, true);
						bool workerExists = false;
						// The worker is started up to 3 times; each attempt waits until it can
						// confirm the worker holds the worker mutex.
						foreach (int recount in Standard.Range (3))
						{
							using (var proc = Library.API.Process.StartWithoutInheritingHandles (mAppInfo.EntryFileName, appParamString))
							{
								if (mAppInfo.Debug)
								{
									WriteLog (0, string.Join ("\t", "[DEBUG]", $"ワーカーを起動: {proc.Id}"), true);
								}
								Task.Delay (JOB_SEND_INTERVAL).Wait();
								int unableToAcquireCounter = 0;
								workerExists = Standard.Retry (() =>
									{
										// The launch mutex keeps two entry processes from probing
										// the worker mutex at the same moment; holding it only
										// briefly during the probe could otherwise make one entry
										// process look like the worker to another.
										using (var launchWorkerMutex = new Mutex (mAppInfo.EntryProcessName + ".Mutex.LanunchWorker"))
										{
											if (!launchWorkerMutex.WaitOne (PRINTING_MIN_TIMEOUT))
											{
												return false;
											}
											// If this process can take the worker mutex, no worker
											// holds it yet, so the mutex is released again at once
											// and the counter reset; the worker counts as running
											// only after 3 failures in a row to take it.
											if (mAppInfo.WorkerMutex.WaitOneNonBlocking())
											{
												mAppInfo.WorkerMutex.ReleaseMutex();
												unableToAcquireCounter = 0;
												if (mAppInfo.Debug)
												{
													WriteLog (0, string.Join ("\t", "[DEBUG]", $"ワーカーの起動を確認できなかった"), true);
												}
												return false;
											}
										}
										if (2 < ++unableToAcquireCounter)
										{
											if (mAppInfo.Debug)
											{
												WriteLog (0, string.Join ("\t", "[DEBUG]", $"ワーカーの起動を確認した"), true);
											}
											return true;
										}
										return false;
									},
									WORKER_LAUNCH_TIME_TO_FINISH,
									JOB_SEND_INTERVAL
								);
								if (workerExists)
								{
									break;
								}
							}
							Task.Delay (JOB_SEND_INTERVAL).Wait();
						}
						if (!workerExists)
						{
							ResultWithWriteLog (37, $"ワーカープロセスの起動待ちでタイムアウトが発生しました。");
							return;
						}
						Task.Delay (JOB_SEND_INTERVAL).Wait();
						// The worker gets the entry process's start time so its log lines and the
						// runner's share one start stamp.
						switchAndParamsDictionary[SWITCH_START_DATETIME] = new List <string> { mAppInfo.StartDateTime.ToString () };
						// Only sync callers pass their process ID; the worker uses it to open the
						// per-caller message channel that reports "alive" and "runnerFinished".
						if (mAppInfo.ApplicationType == ApplicationType.Sync)
						{
							switchAndParamsDictionary[SWITCH_JOB_ENTRY_PROCESS_ID] = new List <string> { mAppInfo.EntryProcess.Id.ToString () };
						}
						var jobParamString = Standard.ConvertParameterToSimpleArgumetsFormat (switchAndParamsDictionary);
						mAppInfo.JobEntryMemoryMappedFile.Write (jobParamString);
						WriteLog (0, "ワーカーにジョブ情報通知", true);
						switch (mAppInfo.ApplicationType)
						{
							case ApplicationType.Async:
								// With -mdtw an async caller waits up to
								// DOCUMENT_FILE_EXISTS_CHECK_TIMEOUT (10000 ms) for the input file
								// to vanish, i.e. for the worker to move it, before returning; it
								// returns even if the move is never seen.
								if (!string.IsNullOrWhiteSpace (appParam.InputDocumentFileName) && appParam.MoveDocumentFileToWorkFolder)
								{
									Standard.Retry (() =>
									{
										if (!System.IO.File.Exists (appParam.InputDocumentFileName))
										{
											WriteLog (0, "入力DocuWorks文書ファイルの移動を検知", true);
											return true;
										}
										return false;
									}, DOCUMENT_FILE_EXISTS_CHECK_TIMEOUT, DOCUMENT_FILE_EXISTS_CHECK_INTERVAL);
								}
								ResultWithWriteLog (0, "非同期プロセス終了");
								break;
							case ApplicationType.Sync:
								using (var messageMemoryMappedFile = new MemoryMappedFile (string.Format (mAppInfo.JobMessageMemoryMappedFileNameTemplate, mAppInfo.EntryProcess.Id), null))
								{
									if (mAppInfo.Debug)
									{
										WriteLog (0, string.Join ("\t", "[DEBUG]", "ランナー終了待ち"), true);
									}
									// A message is "type" optionally followed by a tab and a
									// value, e.g. "runnerFinished\t0" gives type "runnerFinished"
									// and value "0".
									var reMessageMemoryMappedFile = new Regex ("^([^\t]*)(?:\t(.*))?$");
									var aliveStopwatch = Stopwatch.StartNew();
									for (bool loop = true; loop == true; )
									{
										foreach (var message in messageMemoryMappedFile.Read (20, true, 10000))
										{
											var match = reMessageMemoryMappedFile.Match (message);
											if (match.Success)
											{
												string messageType = match.Groups [1].Value;
												string messageValue = match.Groups [2].Value;
												switch (messageType)
												{
													case "alive":
														aliveStopwatch.Restart();
														if (string.IsNullOrEmpty (messageValue))
														{
															break;
														}
														if (mAppInfo.Debug)
														{
															WriteLog (0, string.Join ("\t", "[DEBUG]", "受信: 生存通知: " + messageValue), true);
														}
														break;
													case "runnerFinished":
														// The runner's exit code becomes this sync process's
														// exit code; a missing or non-numeric value leaves
														// the exit code as it was.
														if (!string.IsNullOrEmpty (messageValue) && int.TryParse (messageValue, out int exitCode))
														{
															Environment.ExitCode = exitCode;
														}
														WriteLog (0, "ランナープロセス終了検知 同期プロセス終了", true);
														WriteLog (0, $"終了コード: {Environment.ExitCode}", true);
														loop = false;
														break;
												}
												if (!loop)
												{
													break;
												}
											}
										}
										if (!loop)
										{
											break;
										}
										// The sync caller gives up with code 37 when no "alive" or
										// "runnerFinished" has arrived for SYNC_TIME_TO_FINISH
										// (10000 ms).
										if (SYNC_TIME_TO_FINISH < aliveStopwatch.ElapsedMilliseconds)
										{
											ResultWithWriteLog (37, $"ワーカープロセスとの通信でタイムアウトが発生しました。");
											break;
										}
										Task.Delay (MESSAGE_LOOP_INTERVAL).Wait();
									}
								}
								break;
						}
					}
				}
			}
			catch (Exception err)
			{
				// When writing the result file itself failed, Result already set exit code 5 and
				// threw; reporting again would throw again, so the process just ends.
				if (mAppInfo.ResultFileWriteError)
				{
					return;
				}
				ResultWithWriteLog (99, "例外が発生しました。 " + ReplaceLineFeedToSpace ($"{err}"));
				return;
			}
			finally
			{
				try { mAppInfo.JobEntryMemoryMappedFile?.Dispose(); } catch { }
				try { mAppInfo.WorkerMutex?.Dispose(); } catch { }
			}
		}

		#region Worker

		private static void Worker (ApplicationParameter appParam)
		{
			WriteLog (0, "ワーカー開始", true);
			var jobBaseFolderName = Path.Combine (appParam.WorkFolderName, mAppInfo.JobBaseFolderName);
			var jobQueueFolderName = Path.Combine (appParam.WorkFolderName, mAppInfo.JobQueueFolderName);
			var jobWorkFolderName = Path.Combine (appParam.WorkFolderName, mAppInfo.JobWorkFolderName);
			// Leftover runner work folders from processes that no longer exist are removed before
			// any new runner starts, so a live runner's folder is never touched.
			CleanUpWorkFolder (jobWorkFolderName);
			try
			{
				Directory.CreateDirectory (jobQueueFolderName);
			}
			catch
			{
				ResultWithWriteLog (36, "ジョブキューフォルダーの作成に失敗しました。 '" + jobQueueFolderName + "'");
				return;
			}
			try
			{
				Directory.CreateDirectory (jobWorkFolderName);
			}
			catch
			{
				ResultWithWriteLog (36, "ジョブ作業フォルダーの作成に失敗しました。 '" + jobWorkFolderName + "'");
				return;
			}
			var jobMessageMemoryMappedFiles = new Dictionary <int, MemoryMappedFile>();
			var folderLoopStopwatch = Stopwatch.StartNew();
			var finishStopwatch = (Stopwatch) null;
			var runnerProcess = (Process) null;
			var runnerProcessLogFolderName = (string) null;
			var runnerProcessFailureDocumentFolder = string.Empty;
			int runnerProcessJobEntryProcessId = 0;
			var reJobFolderOrder = new Regex ("(.*)~(\\d+)$");
			// Turns one job message from the entry channel into a queued job folder and returns
			// its path, or null when the message is empty or the folder or input move fails.
			var startJobs = new Func <string, string> ((simpleArgumets) =>
			{
				if (string.IsNullOrEmpty (simpleArgumets))
				{
					return null;
				}
				var arguments = Standard.ConvertSimpleArgumetsFormatToParameter (simpleArgumets);
				mAppInfo.ResultFileName = string.Empty;
				int jobEntryProcessId = 0;
				if (arguments.ContainsKey (SWITCH_JOB_ENTRY_PROCESS_ID)
					&& 0 < arguments [SWITCH_JOB_ENTRY_PROCESS_ID].Count)
				{
					if (!int.TryParse (arguments [SWITCH_JOB_ENTRY_PROCESS_ID][0], out jobEntryProcessId) || 0 >= jobEntryProcessId)
					{
						jobEntryProcessId = 0;
					}
				}
				// The message channel is opened here, before the job is queued, so a sync caller
				// can be told of an early failure such as a failed input move.
				if (0 < jobEntryProcessId)
				{
					jobMessageMemoryMappedFiles [jobEntryProcessId] = new MemoryMappedFile (string.Format (mAppInfo.JobMessageMemoryMappedFileNameTemplate, jobEntryProcessId), null);
				}
				var jobFolderName = Path.Combine (jobQueueFolderName, $"{DateTime.Now:yyyyMMdd_HHmmss.fff}");
				string workFolderName;
				try
				{
					workFolderName = Library.IO.Folder.CreateFolderExclusiveAddSerialNumber (jobFolderName);
				}
				catch
				{
					// Workerプロセスが安定していれば起きない可能性が高いが、念の為
					try
					{
						ResultWithWriteLog (36, "ジョブフォルダーの作成に失敗しました。 '" + jobFolderName + "'");
					}
					catch
					{
					}
					return null;
				}
				var argumentsFileName = Path.Combine (workFolderName, JOB_ARGUMENTS_FILE_NAME);
				if (arguments.ContainsKey (SWITCH_MOVE_DOCUMENT_FILE_TO_WORK_FOLDER)
					&& arguments.ContainsKey (SWITCH_INPUT_DOCUMENT_FILENAME)
					&& 0 < arguments [SWITCH_INPUT_DOCUMENT_FILENAME].Count)
				{
					if (arguments.ContainsKey (SWITCH_RESULT_FILENAME)
						&& 0 < arguments [SWITCH_RESULT_FILENAME].Count
						&& !string.IsNullOrWhiteSpace (arguments [SWITCH_RESULT_FILENAME][0]))
					{
						mAppInfo.ResultFileName = arguments [SWITCH_RESULT_FILENAME][0];
					}
					var inputFolderName = Path.Combine (workFolderName, JOB_INPUT_FILE_FOLDER_NAME);
					var inputDocumentFileName = arguments [SWITCH_INPUT_DOCUMENT_FILENAME][0];
					File.Result moveInputDocumentFileResult = null;
					try
					{
						// With -mdtw the input file is moved into the job's "in" folder before the
						// job is queued, and the arguments are rewritten to point at the moved
						// copy so the runner never reads the caller's original path.
						moveInputDocumentFileResult = File.Move (inputDocumentFileName, inputFolderName, File.BehaviorWhenFileExists.SeqNo, File.DestinationType.Folder, File.MoveMethod.CopyDelete, null);
					}
					catch
					{
						// 呼び出し元が存在する事と、Workerプロセスが安定していれば起きない可能性が高いが、念の為
					}
					if (moveInputDocumentFileResult == null)
					{
						int exitCode = 19;
						try
						{
							ResultWithWriteLog (exitCode, "入力DocuWorks文書ファイルを作業フォルダーへ移動する際にエラーが発生しました。 '" + inputDocumentFileName + "' '" + inputFolderName + "'");
						}
						catch
						{
							// 呼び出し元が存在する事と、Workerプロセスが安定していれば起きない可能性が高いが、念の為
						}
						// On a failed move the waiting sync caller gets exit code 19 at once and
						// the half-made job folder is removed, so the job never enters the queue.
						if (0 < jobEntryProcessId && jobMessageMemoryMappedFiles.ContainsKey (jobEntryProcessId))
						{
							var messageMemoryMappedFile = jobMessageMemoryMappedFiles [jobEntryProcessId];
							messageMemoryMappedFile.Write (string.Join ("\t", "runnerFinished", $"{exitCode}"));
							messageMemoryMappedFile.Dispose();
							jobMessageMemoryMappedFiles.Remove (jobEntryProcessId);
						}
						try
						{
							if (Directory.Exists (workFolderName))
							{
								Library.IO.Folder.Delete (workFolderName);
							}
						}
						catch
						{
							// 呼び出し元が存在する事と、Workerプロセスが安定していれば起きない可能性が高いが、念の為
						}
						return null;
					}
					WriteLog (0, "DocuWorks文書ファイルを作業フォルダーに移動しました。 '" + inputDocumentFileName + "' '" + moveInputDocumentFileResult.DestinationFileName + "'", true);
					arguments [SWITCH_INPUT_DOCUMENT_FILENAME][0] = moveInputDocumentFileResult.DestinationFileName;
				}
				if (arguments.ContainsKey (SWITCH_ASYNCHRONOUS))
				{
					arguments.Remove (SWITCH_ASYNCHRONOUS);
				}
				if (arguments.ContainsKey (SWITCH_WORKER))
				{
					arguments.Remove (SWITCH_WORKER);
				}
				// The arguments file is written last; the worker loop treats a folder without it
				// as not ready yet, so the write must stay after every other step of job creation.
				Directory.CreateDirectory (workFolderName);
				System.IO.File.WriteAllText (argumentsFileName, Standard.ConvertParameterToSimpleArgumetsFormat (arguments));
				return workFolderName;
			});
			var aliveAndFinishedProcess = new Action (() =>
			{
				var now = DateTime.Now;
				foreach (var (processId, memoryMappedFile) in jobMessageMemoryMappedFiles)
				{
					memoryMappedFile.Write (string.Join ("\t", "alive", $"worker: {now:yyyy/MM/dd HH:mm:ss.fff}"));
				}
				folderLoopStopwatch.Restart();
			});
			while (true)
			{
				// Reads up to 20 job messages per tick from the shared entry channel that entry
				// processes write into.
				foreach (var message in mAppInfo.JobEntryMemoryMappedFile.Read (20, true, 10000))
				{
					var jobFolderName = startJobs (message);
					if (!string.IsNullOrEmpty (jobFolderName))
					{
						WriteLog (0, "ジョブ情報受信 & ジョブフォルダー作成: " + jobFolderName, true);
					}
				}
				// Every ALIVE_NOTIFICATION_INTERVAL (1000 ms) each waiting sync caller is sent
				// "alive"; the caller gives up after SYNC_TIME_TO_FINISH (10000 ms) of silence, so
				// this interval must stay well below that.
				if (ALIVE_NOTIFICATION_INTERVAL < folderLoopStopwatch.ElapsedMilliseconds)
				{
					aliveAndFinishedProcess();
				}
				var enumerableFileInfos = Library.IO.Folder.EnumerateGlobFiles (jobQueueFolderName, "*", Library.IO.SearchOption.TargetFolder);
				// Folders are named by start time with an optional "~N" serial from
				// CreateFolderExclusiveAddSerialNumber; sorting on the rebuilt key keeps jobs
				// created in the same millisecond behind the unsuffixed one, so the oldest job
				// runs first.
				var ordered = enumerableFileInfos.OrderBy (a =>
				{
					var match = reJobFolderOrder.Match (a);
					if (!match.Success)
					{
						return a;
					}
					return $"{match.Groups [1].Value}~{match.Groups [2].Value:8}";
				});
				// The worker exits only after the queue has been empty with no waiting sync caller
				// for WORKER_TIME_TO_FINISH (15000 ms); any new job folder resets this timer.
				if (ordered.Count() == 0)
				{
					if (jobMessageMemoryMappedFiles.Count == 0)
					{
						if (finishStopwatch == null)
						{
							finishStopwatch = Stopwatch.StartNew();
							if (mAppInfo.Debug)
							{
								WriteLog (0, string.Join ("\t", "[DEBUG]", "ジョブフォルダーは存在しない & 待機中の同期プロセスは存在しない: 終了タイマー開始"), true);
							}
						}
						if (WORKER_TIME_TO_FINISH < finishStopwatch.ElapsedMilliseconds)
						{
							try
							{
								Directory.Delete (jobWorkFolderName);
							}
							catch
							{
							}
							try
							{
								Directory.Delete (jobQueueFolderName);
							}
							catch
							{
							}
							try
							{
								Directory.Delete (jobBaseFolderName);
							}
							catch
							{
							}
							try
							{
								// Releasing the worker mutex before leaving the loop lets the next
								// entry process see that no worker is running and start a fresh
								// one.
								mAppInfo.WorkerMutex.Dispose();
								mAppInfo.WorkerMutex = null;
							}
							catch
							{
							}
							break;
						}
					}
				}
				else
				{
					if (finishStopwatch != null)
					{
						finishStopwatch.Stop();
						finishStopwatch = null;
						if (mAppInfo.Debug)
						{
							WriteLog (0, string.Join ("\t", "[DEBUG]", "ジョブフォルダー検出: 終了タイマー停止"), true);
						}
					}
					// Only one runner exists at a time, so jobs are run strictly one after another
					// in queue order.
					if (runnerProcess == null)
					{
						foreach (int recount in Standard.Range (1))
						{
							// foreachで.First()を使用しているが、1回しか回らないので問題ない
							var jobFolderName = ordered.First();
							var argumentsFileName = Path.Combine (jobFolderName, JOB_ARGUMENTS_FILE_NAME);
							// A job folder without its arguments file is treated as one whose
							// folder was created but whose file is not written yet, so it is
							// skipped for now rather than discarded.
							if (!System.IO.File.Exists (argumentsFileName))
							{
								// ジョブフォルダーに引数ファイルが無い場合は、引数ファイルが存在しないジョブフォルダーではなく、フォルダーを作成したものの、引数ファイルを保存する直前と考える。
								break;
							}
							string simpleArgumets = null;
							Library.Standard.Retry(() =>
							{
								try
								{
									simpleArgumets = System.IO.File.ReadAllText (argumentsFileName);
									return true;
								}
								catch
								{
								}
								return false;
							});
							if (string.IsNullOrEmpty (simpleArgumets))
							{
								break;
							}
							WriteLog (0, "ジョブフォルダー検出: " + jobFolderName, true);
							var arguments = Standard.ConvertSimpleArgumetsFormatToParameter (simpleArgumets);
							runnerProcessJobEntryProcessId = 0;
							if (arguments.ContainsKey (SWITCH_JOB_ENTRY_PROCESS_ID)
								&& 0 < arguments [SWITCH_JOB_ENTRY_PROCESS_ID].Count)
							{
								if (!int.TryParse (arguments [SWITCH_JOB_ENTRY_PROCESS_ID][0], out runnerProcessJobEntryProcessId) || 0 >= runnerProcessJobEntryProcessId)
								{
									runnerProcessJobEntryProcessId = 0;
								}
							}
							if (arguments.ContainsKey (SWITCH_ASYNCHRONOUS))
							{
								arguments.Remove (SWITCH_ASYNCHRONOUS);
							}
							if (arguments.ContainsKey (SWITCH_WORKER))
							{
								arguments.Remove (SWITCH_WORKER);
							}
							arguments [SWITCH_RUNNER] = new List <string>();
							if (arguments.ContainsKey (SWITCH_WORK_FOLDERNAME)
								&& 0 < arguments [SWITCH_WORK_FOLDERNAME].Count
								&& !string.Equals (arguments [SWITCH_WORK_FOLDERNAME][0], appParam.WorkFolderName, StringComparison.OrdinalIgnoreCase))
							{
								WriteLog (0, "ジョブの作業フォルダーをワーカーの作業フォルダーに置き換えます。 '" + arguments [SWITCH_WORK_FOLDERNAME][0] + "' '" + appParam.WorkFolderName + "'", true);
							}
							arguments [SWITCH_WORK_FOLDERNAME] = new List <string> { appParam.WorkFolderName };
							string runnerProcessArguments = Standard.ConvertParameterToArgumentsString (arguments, true);
							runnerProcess = Library.API.Process.StartWithoutInheritingHandles (mAppInfo.EntryFileName, runnerProcessArguments);
							runnerProcessLogFolderName = jobFolderName;
							runnerProcessFailureDocumentFolder =
								(arguments.ContainsKey (SWITCH_FAILURE_DOCUMENT_FOLDERNAME) && 0 < arguments[SWITCH_FAILURE_DOCUMENT_FOLDERNAME].Count)
								? arguments[SWITCH_FAILURE_DOCUMENT_FOLDERNAME][0]
								: string.Empty;
							WriteLog (0, "ランナープロセス引数: " + runnerProcessArguments, true);
							WriteLog (0, $"ランナープロセス生成: {runnerProcess.Id}", true);
						}
					}
					else if (runnerProcess.HasExited)
					{
						WriteLog (0, $"ランナープロセス終了検知: {runnerProcess.Id}", true);
						// The job folder is deleted only when its input files were moved out or
						// never existed; when RescueInputDocumentFiles moved the folder to
						// "failed" it returns false and there is nothing left to delete.
						if (RescueInputDocumentFiles (runnerProcessLogFolderName, runnerProcessFailureDocumentFolder, jobBaseFolderName))
						{
							try
							{
								Directory.Delete (runnerProcessLogFolderName, true);
							}
							catch
							{
								WriteLog (1, "ジョブフォルダーの削除に失敗しました。 '" + runnerProcessLogFolderName + "'", true);
							}
						}
						// A sync caller waiting on this job receives the runner's exit code here,
						// and its message channel is closed and dropped so the idle-exit check can
						// see no waiting callers.
						if (0 < runnerProcessJobEntryProcessId && jobMessageMemoryMappedFiles.ContainsKey (runnerProcessJobEntryProcessId))
						{
							var messageMemoryMappedFile = jobMessageMemoryMappedFiles [runnerProcessJobEntryProcessId];
							messageMemoryMappedFile.Write (string.Join ("\t", "runnerFinished", $"{runnerProcess.ExitCode}"));
							messageMemoryMappedFile.Dispose();
							jobMessageMemoryMappedFiles.Remove (runnerProcessJobEntryProcessId);
						}
						runnerProcess.Dispose();
						runnerProcess = null;
						runnerProcessJobEntryProcessId = 0;
					}
				}
				Task.Delay (WORKER_LOOP_INTERVAL).Wait();
			}
			WriteLog (0, "ワーカー終了", true);
		}

		/// <summary>
		/// Counts running processes named "PrintQueueActionCenter"; each Process object is disposed
		/// at once because only the count is needed.
		/// </summary>
		private static bool IsPrintQueueActionCenterRunning()
		{
			int processCounter = 0;
			foreach (var process in Process.GetProcessesByName ("PrintQueueActionCenter"))
			{
				using (process)
				{
				}
				++processCounter;
			}
			return 0 < processCounter;
		}

		/// <summary>
		/// Moves any input files a runner left in its job's "in" folder to the failure folder, or
		/// failing that to the exe folder. Returns true when the job folder may be deleted: nothing
		/// to rescue, all moved, or the job folder could not be moved either.
		/// </summary>
		private static bool RescueInputDocumentFiles (string jobFolderName, string failureDocumentFolder, string jobBaseFolderName)
		{
			var inputFolderName = Path.Combine (jobFolderName, JOB_INPUT_FILE_FOLDER_NAME);
			string [] inputDocumentFiles;
			try
			{
				if (!Directory.Exists (inputFolderName))
				{
					return true;
				}
				inputDocumentFiles = Directory.GetFiles (inputFolderName);
			}
			catch
			{
				return true;
			}
			if (inputDocumentFiles.Length == 0)
			{
				return true;
			}
			var folderNames = new List <string>();
			if (!string.IsNullOrWhiteSpace (failureDocumentFolder))
			{
				folderNames.Add (failureDocumentFolder);
			}
			folderNames.Add (System.IO.Path.GetDirectoryName (mAppInfo.EntryFileName));
			bool movedAll = true;
			foreach (var a in inputDocumentFiles)
			{
				bool moved = false;
				foreach (var destinationFolderName in folderNames)
				{
					File.Result moveInputDocumentFileResult = null;
					try
					{
						moveInputDocumentFileResult = File.Move (a, destinationFolderName, File.BehaviorWhenFileExists.SeqNo, File.DestinationType.Folder, File.MoveMethod.CopyDelete, mAppInfo.SequenceNoSuffixFormatWhenFileExists);
					}
					catch
					{
					}
					if (moveInputDocumentFileResult != null)
					{
						WriteLog (1, "ランナーがDocuWorks文書ファイルを移さずに終了したので、DocuWorks文書ファイルを移しました。 '" + a + "' '" + moveInputDocumentFileResult.DestinationFileName + "'", true);
						moved = true;
						break;
					}
				}
				if (!moved)
				{
					movedAll = false;
				}
			}
			if (movedAll)
			{
				return true;
			}
			// When some file could not be moved, the whole job folder is moved under "failed" so
			// the document is kept, and false is returned so the caller does not delete it.
			var folderName = Path.Combine (jobBaseFolderName, "failed");
			var destBasisFolderName = Path.Combine (folderName, System.IO.Path.GetFileName (jobFolderName));
			try
			{
				Directory.CreateDirectory (folderName);
				Directory.Move (jobFolderName, destBasisFolderName);
				WriteLog (1, "ランナーがDocuWorks文書ファイルを移さずに終了し、DocuWorks文書ファイルを移せなかったので、ジョブフォルダーを残しました。 '" + destBasisFolderName + "'", true);
				return false;
			}
			catch
			{
				WriteLog (1, "ランナーがDocuWorks文書ファイルを移さずに終了し、DocuWorks文書ファイルもジョブフォルダーも移せませんでした。 '" + jobFolderName + "'", true);
				// The job folder is kept with the files that could not be moved; it stays in the
				// queue, and the worker runs the job again.
				return false;
			}
		}

		/// <summary>
		/// True only when the input file sits in "&lt;queue&gt;\&lt;job&gt;\in" under the current
		/// work folder, i.e. it is a copy the worker made; a caller's own file never matches and so
		/// is never deleted.
		/// </summary>
		private static bool IsInputDocumentFileInJobQueue (ApplicationParameter appParam)
		{
			try
			{
				var inputFolderName = System.IO.Path.GetDirectoryName (System.IO.Path.GetFullPath (appParam.InputDocumentFileName));
				if (!string.Equals (System.IO.Path.GetFileName (inputFolderName), JOB_INPUT_FILE_FOLDER_NAME, StringComparison.OrdinalIgnoreCase))
				{
					return false;
				}
				var jobFolderName = System.IO.Path.GetDirectoryName (inputFolderName);
				var jobQueueFolderName = System.IO.Path.GetFullPath (Path.Combine (appParam.WorkFolderName, mAppInfo.JobQueueFolderName));
				return string.Equals (System.IO.Path.GetDirectoryName (jobFolderName).TrimEnd ('\\'), jobQueueFolderName.TrimEnd ('\\'), StringComparison.OrdinalIgnoreCase);
			}
			catch
			{
				return false;
			}
		}

		#endregion

		#region Runner

		/// <summary>
		/// Runs one print job: copies the input into its own work folder, has the viewer print a
		/// randomly renamed copy, tracks the matching spooler job until it ends or times out, then
		/// files the result and the input document.
		/// </summary>
		private static void Runner (ApplicationParameter appParam)
		{
			WriteLog (0, "ランナー開始", true);
			var assignedWorkFolderName = "";

			Func <int, string> randomString = delegate (int length)
			{
				Random random = new Random();
				List <char> lowercase = new List <char> ("abcdefghijklmnopqrstuvwxyz".ToCharArray());
				List <char> uppercase = new List <char> ("ABCDEFGHIJKLMNOPQRSTUVWXYZ".ToCharArray());
				List <char> number = new List <char> ("0123456789".ToCharArray());
				List <char> array = new List <char>();
				array.AddRange (lowercase);
				array.AddRange (uppercase);
				array.AddRange (number);
				List <char> randomChar = new List <char>();
				foreach (int recount in Standard.Range (length))
				{
					randomChar.Add (array [random.Next (array.Count)]);
				}
				return string.Join ("", randomChar);
			};

			using (var tempWorkFolderName = new Library.IO.SafeWorkFolder (Path.Combine (appParam.WorkFolderName, mAppInfo.JobWorkFolderName), ""))
			{
				var workDocumentFileName = Path.Combine (tempWorkFolderName.Path, System.IO.Path.GetFileName (appParam.InputDocumentFileName));
				var createdApplicationFileFileName = Path.Combine (tempWorkFolderName.Path, "created.appfile");
				bool convert = !string.IsNullOrWhiteSpace (appParam.OutputApplicationFileName);
				string printerOperation = convert ? "文書変換" : "印刷";
				string exitMessage = null;
				bool printerIsEnabled = true;
				bool printQueueActionCenterIsRunning = false;
				bool docuWorksViewerNormalTermination = false;
				bool docuWorksViewerTerminationInTime = false;
				bool successCopyDocumentFile = true;
				bool inputDocumentFilePlaced = false;
				bool success = false;
				bool printingFinished = false;
				bool printWasIncompleteStatus = false;
				Exception exception = null;

				Action onSuccess = delegate ()
				{
					if (appParam.MoveDocumentFileToWorkFolder)
					{
						if (!string.IsNullOrWhiteSpace (appParam.SuccessDocumentFolder))
						{
							File.Result resultFile = null;
							try
							{
								resultFile = File.Copy (workDocumentFileName, appParam.SuccessDocumentFolder, File.BehaviorWhenFileExists.SeqNo, File.DestinationType.Folder, mAppInfo.SequenceNoSuffixFormatWhenFileExists);
							}
							catch
							{
							}
							if (resultFile == null)
							{
								ResultWithWriteLog (21, $"作業フォルダーのDocuWorks文書ファイルを{printerOperation}成功時のフォルダーへコピーする際にエラーが発生しました。 '" + appParam.SuccessDocumentFolder + "'");
								successCopyDocumentFile = false;
							}
							else
							{
								WriteLog (0, $"DocuWorks文書ファイルを{printerOperation}成功時のフォルダーに移動しました。 '" + resultFile.DestinationFileName + "'", true);
								inputDocumentFilePlaced = true;
							}
						}
						else
						{
							WriteLog (0, $"DocuWorks文書ファイルを削除しました。 '" + workDocumentFileName + "'", true);
							inputDocumentFilePlaced = true;
						}
					}
				};

				Action onFailure = delegate ()
				{
					if (appParam.MoveDocumentFileToWorkFolder && !string.IsNullOrWhiteSpace (appParam.FailureDocumentFolder))
					{
						File.Result resultFile = null;
						try
						{
							resultFile = File.Copy (workDocumentFileName, appParam.FailureDocumentFolder, File.BehaviorWhenFileExists.SeqNo, File.DestinationType.Folder, mAppInfo.SequenceNoSuffixFormatWhenFileExists);
						}
						catch
						{
						}
						if (resultFile == null)
						{
							ResultWithWriteLog (22, $"作業フォルダーのDocuWorks文書ファイルを{printerOperation}失敗時のフォルダーへコピーする際にエラーが発生しました。 '" + appParam.FailureDocumentFolder + "'");
							successCopyDocumentFile = false;
							var newFileName = Path.Combine (tempWorkFolderName.Path, "documentFile.backup");
							try
							{
								resultFile = null;
								resultFile = File.Copy (workDocumentFileName, newFileName, File.BehaviorWhenFileExists.SeqNo, File.DestinationType.Folder, mAppInfo.SequenceNoSuffixFormatWhenFileExists);
							}
							catch
							{
							}
							if (resultFile == null)
							{
								ResultWithWriteLog (23, "作業フォルダーのDocuWorks文書ファイルをDocuWorks文書ファイル退避フォルダーへコピーする際にエラーが発生しました。 '" + newFileName + "'");
								successCopyDocumentFile = false;
							}
							else
							{
								WriteLog (0, $"DocuWorks文書ファイルをDocuWorks文書ファイル退避フォルダーに移動しました。 '" + appParam.InputDocumentFileName + "' '" + resultFile.DestinationFileName + "'", true);
							}
						}
						else
						{
							WriteLog (0, "DocuWorks文書ファイルを変換失敗時のフォルダーに移動しました。 '" + appParam.InputDocumentFileName + "' '" + resultFile.DestinationFileName + "'", true);
							inputDocumentFilePlaced = true;
						}
					}
				};

				try
				{
					assignedWorkFolderName = tempWorkFolderName.Path;
					// The viewer prints a copy whose name starts with 4 random letters or digits;
					// that prefix is what identifies this job's entry in the shared printer queue.
					var tempFileName = Path.Combine (tempWorkFolderName.Path, string.Join (".", randomString (4), System.IO.Path.GetFileName (appParam.InputDocumentFileName)));
					File.Result copyResult = null;
					try
					{
						copyResult = null;
						copyResult = File.Copy (appParam.InputDocumentFileName, workDocumentFileName, File.BehaviorWhenFileExists.SeqNo, File.DestinationType.File, null);
					}
					catch
					{
					}
					if (copyResult == null)
					{
						ResultWithWriteLog (20, "入力DocuWorks文書ファイルを作業フォルダーへコピーする際にエラーが発生しました。 '" + tempWorkFolderName.Path + "'");
						return;
					}
					try
					{
						copyResult = null;
						copyResult = File.Copy (workDocumentFileName, tempFileName, File.BehaviorWhenFileExists.SeqNo, File.DestinationType.File, null);
					}
					catch
					{
					}
					if (copyResult == null)
					{
						ResultWithWriteLog (20, "入力DocuWorks文書ファイルを作業フォルダーへコピーする際にエラーが発生しました。 '" + tempWorkFolderName.Path + "'");
						return;
					}

					var printingStopWatch = new Stopwatch();
					var stopWatch = new Stopwatch();
					var targetPrintJobInfo = (PrintSystemJobInfo) null;
					int numberOfPages = 0, numberOfPagesPrinted = 0, numberOfPagesForTimeoutCheck = 0, numberOfPagesPrintedForTimeoutCheck = 0;
					var numberOfPagesElapsedMilliseconds = 0L;
					var printPageTimeoutOccurred = false;
					var docuWorksViewerDisplayedDialogClosed = false;
					string targetFileName = null;
					string targetFileNameFirst4characters = null;

					// Takes a desktop screenshot before closing a dialog when -ssjbcd is set; the
					// image is copied to its final folder only when a window was closed and the
					// capture succeeded.
					Action <Func <bool>> closeTargetWindowWithScreenshot = delegate (Func <bool> closeWindow)
					{
						if (string.IsNullOrEmpty (appParam.ScreenshotFileName))
						{
							closeWindow();
							return;
						}
						using (var workFolder = new Library.IO.SafeWorkFolder ("", ""))
						{
							var temporaryScreenshotFileName = Path.Combine (workFolder.Path, System.IO.Path.GetFileName (appParam.ScreenshotFileName));
							if (mAppInfo.Debug)
							{
								WriteLog (0, string.Join ("\t", "[DEBUG]", "スクリーンショット一時ファイル名: " + temporaryScreenshotFileName), true);
							}
							bool screenshotSaved = false;
							try
							{
								temporaryScreenshotFileName = SaveTemporaryDesktopScreenshotImageFile (temporaryScreenshotFileName);
								screenshotSaved = true;
								if (mAppInfo.Debug)
								{
									WriteLog (0, string.Join ("\t", "[DEBUG]", "スクリーンショット一時ファイル名 (実際に保存されたファイル名): " + temporaryScreenshotFileName), true);
								}
							}
							catch (Exception err)
							{
								WriteLog (int.MaxValue, "スクリーンショットの保存に失敗しました。 " + ReplaceLineFeedToSpace($"{err}"), true);
							}
							if (closeWindow() && screenshotSaved)
							{
								try
								{
									File.Copy (temporaryScreenshotFileName, System.IO.Path.GetDirectoryName (appParam.ScreenshotFileName), File.BehaviorWhenFileExists.SeqNo, File.DestinationType.Folder, null);
									WriteLog (0, "スクリーンショットを保存しました。 " + Path.Combine (System.IO.Path.GetDirectoryName (appParam.ScreenshotFileName), System.IO.Path.GetFileName (temporaryScreenshotFileName)), true);
								}
								catch (Exception err)
								{
									WriteLog (int.MaxValue, "スクリーンショットのイメージファイルの保存に失敗しました。 " + ReplaceLineFeedToSpace($"{err}"), true);
								}
							}
						}
					};

					Action closeDocuWorksPdfWindow = delegate ()
					{
						// Closes visible modal-frame dialogs whose title contains "DocuWorks PDF",
						// since they would otherwise stall printing.
						var windowHandleList = Library.API.Window.GetWindowHandleListThatContainTitle ("csrss", "DocuWorks PDF");
						if (0 < Enumerable.Count (windowHandleList))
						{
							var docuWorksPdfVisibleWindows = windowHandleList.Where ((a) => Library.API.Window.IsWindowVisible (a) && ((Library.API.Window.WS_EX) (int) Library.API.Window.GetWindowLongPtr (a, Library.API.Window.GWL.STYLE)).HasFlag (Library.API.Window.WS_EX.DLGMODALFRAME)).ToList();
							if (0 < docuWorksPdfVisibleWindows.Count)
							{
								var docuWorksPdfWindowClosed = false;
								closeTargetWindowWithScreenshot (() =>
								{
									foreach (var window in docuWorksPdfVisibleWindows)
									{
										Library.API.Window.SendMessage (window, Library.API.Window.WM.CLOSE, IntPtr.Zero, IntPtr.Zero);
										if (!docuWorksPdfWindowClosed)
										{
											docuWorksPdfWindowClosed = true;
										}
									}
									return docuWorksPdfWindowClosed;
								});
								if (docuWorksPdfWindowClosed)
								{
									WriteLog (0, "DocuWorks PDFが表示したダイアログを閉じました。", true);
								}
							}
						}
					};

					// Waits until the printer queue holds fewer than AsyncStartPrintMaxCount (1)
					// jobs, closing "DocuWorks PDF" dialogs meanwhile, so this run's job is alone
					// in the queue when matched by name.
					Action beforeStartDocuWorksViewer = delegate ()
					{
						while (true)
						{
							closeDocuWorksPdfWindow();
							if (appParam.PrintServer.GetPrintJobInfos (true).Count() < appParam.AsyncStartPrintMaxCount)
							{
								break;
							}
							Task.Delay (PRINT_JOB_STATUS_CHECK_INTERVAL).Wait();
						}
					};

					// Finds this run's spooler job: its name must contain the first 4 characters
					// of the temp file name, and the part of the name from there on must appear
					// inside that file name. Returns null while no such job exists yet.
					Func <PrintSystemJobInfo> getTargetPrintJobInfo = delegate ()
					{
						if (mAppInfo.Debug)
						{
							Console.WriteLine (string.Format ("印刷ジョブ数: {0}", appParam.PrintServer.GetPrintJobInfos (true).Count()));
						}
						foreach (var printJob in appParam.PrintServer.GetPrintJobInfos (true))
						{
							int startIndex = printJob.Name.IndexOf (targetFileNameFirst4characters);
							if (mAppInfo.Debug)
							{
								Console.WriteLine ("  対象ファイル名: " + targetFileName);
								Console.WriteLine ("  印刷ジョブ名: " + printJob.Name);
								Console.WriteLine (string.Format ("  対象ファイル名の先頭4文字が印刷ジョブ名に含まれている時のインデックス: {0}", startIndex));
							}
							if (0 <= startIndex)
							{
								if (mAppInfo.Debug)
								{
									Console.WriteLine ("  印刷ジョブ名の対象ファイル名の先頭4文字のインデックス以降の文字列: " + printJob.Name.Substring (startIndex));
									Console.WriteLine (string.Format ("  対象ファイル名に「印刷ジョブ名の対象ファイル名の先頭4文字のインデックス以降の文字列」が含まれる時のインデックス: {0}", targetFileName.IndexOf (printJob.Name.Substring (startIndex))));
								}
								if (0 <= targetFileName.IndexOf (printJob.Name.Substring (startIndex)))
								{
									return printJob;
								}
							}
						}
						return null;
					};

					// Refreshes the job's page counters; the page-timeout clock restarts only when
					// the counts change while the job is not paused, so a job paused or stuck on
					// one page eventually trips -ppto.
					Action logPrintStatus = delegate ()
					{
						try
						{
							if (targetPrintJobInfo != null)
							{
								if (mAppInfo.Debug)
								{
									targetPrintJobInfo.Refresh();
									Console.WriteLine (mAppInfo.DebugSeparatorLine64);
									Console.WriteLine ($"日時:                                    {DateTime.Now:yyyy/MM/dd HH:mm:ss.fff}");
									Console.WriteLine (mAppInfo.DebugSeparatorLine32);
									Console.WriteLine ($"targetPrintJobInfo.JobStatus:            {targetPrintJobInfo.JobStatus}");
									Console.WriteLine ($"targetPrintJobInfo.NumberOfPages:        {targetPrintJobInfo.NumberOfPages}");
									Console.WriteLine ($"targetPrintJobInfo.NumberOfPagesPrinted: {targetPrintJobInfo.NumberOfPagesPrinted}");
									Console.WriteLine (mAppInfo.DebugSeparatorLine32);
									Console.WriteLine ($"numberOfPages:                           {numberOfPages}");
									Console.WriteLine ($"numberOfPagesPrinted:                    {numberOfPagesPrinted}");
									Console.WriteLine (mAppInfo.DebugSeparatorLine32);
									Console.WriteLine ($"ページ数変化無し経過時間:                {printingStopWatch.ElapsedMilliseconds - numberOfPagesElapsedMilliseconds}");
								}
								targetPrintJobInfo.Refresh();
								if (!targetPrintJobInfo.IsSpooling && !targetPrintJobInfo.IsPrinting)
								{
									return;
								}
								// The page-timeout clock starts from the first moment the job is
								// seen spooling or printing, not from viewer launch.
								if (numberOfPagesElapsedMilliseconds == 0)
								{
									numberOfPagesElapsedMilliseconds = printingStopWatch.ElapsedMilliseconds;
								}
								numberOfPages = targetPrintJobInfo.NumberOfPages;
								numberOfPagesPrinted = targetPrintJobInfo.NumberOfPagesPrinted;
								if (!targetPrintJobInfo.IsPaused && (numberOfPagesForTimeoutCheck != numberOfPages || numberOfPagesPrintedForTimeoutCheck != numberOfPagesPrinted))
								{
									numberOfPagesForTimeoutCheck = numberOfPages;
									numberOfPagesPrintedForTimeoutCheck = numberOfPagesPrinted;
									numberOfPagesElapsedMilliseconds = printingStopWatch.ElapsedMilliseconds;
								}
							}
							else if (mAppInfo.Debug)
							{
								Console.WriteLine (mAppInfo.DebugSeparatorLine64);
								Console.WriteLine ($"日時:                                    {DateTime.Now:yyyy/MM/dd HH:mm:ss.fff}");
								Console.WriteLine (mAppInfo.DebugSeparatorLine32);
								Console.WriteLine ("対象印刷ジョブ情報無し");
								Console.WriteLine (mAppInfo.DebugSeparatorLine32);
								Console.WriteLine ($"ページ数変化無し経過時間:                {printingStopWatch.ElapsedMilliseconds - numberOfPagesElapsedMilliseconds}");
							}
							if (0 < appParam.PrintingPageTimeout && appParam.PrintingPageTimeout * 1000 < printingStopWatch.ElapsedMilliseconds - numberOfPagesElapsedMilliseconds)
							{
								printPageTimeoutOccurred = true;
							}
						}
						catch
						{
						}
					};

					void getTimeoutInformation (out string timeoutType_, out int timeoutvalue_, out string printedPageInfo_)
					{
						timeoutType_ = printPageTimeoutOccurred ? "ページ出力" : "";
						timeoutvalue_ = printPageTimeoutOccurred ? appParam.PrintingPageTimeout : appParam.PrintingTimeout;
						printedPageInfo_ = string.Empty;
						if (targetPrintJobInfo != null)
						{
							try
							{
								targetPrintJobInfo.Refresh();
								if (targetPrintJobInfo.IsSpooling)
								{
									printedPageInfo_ = $"スプール中 ページ情報: {targetPrintJobInfo.NumberOfPages}/{appParam.InputDocumentPageCount}";
								}
								else if (targetPrintJobInfo.IsPrinting)
								{
									printedPageInfo_ = $"印刷中 ページ情報: {targetPrintJobInfo.NumberOfPagesPrinted}/{targetPrintJobInfo.NumberOfPagesPrinted + targetPrintJobInfo.NumberOfPages}";
								}
							}
							catch
							{
							}
						}
					}

					// Pauses and then cancels the target job, each with retries; a message saying
					// the job was deleted counts as done, and running out of retries throws.
					Action pausePrintJob = delegate ()
					{
						if (targetPrintJobInfo == null)
						{
							return;
						}
						Exception lastException = null;
						var deleted = false;
						bool done = Standard.Retry (() =>
						{
							try
							{
								targetPrintJobInfo.Refresh();
								targetPrintJobInfo.Pause();
							}
							catch (Exception err)
							{
								lastException = err;
								if (0 <= lastException.Message.IndexOf ("印刷ジョブは削除されました"))
								{
									deleted = true;
									return true;
								}
								return false;
							}
							return true;
						});
						if (deleted)
						{
							WriteLog (0, "印刷ジョブは削除されました。", true);
							return;
						}
						if (!done)
						{
							if (mAppInfo.Debug)
							{
								Console.WriteLine ($"対象印刷ジョブの一時停止でリトライタイムアウト: {lastException}");
							}
							throw new Exception ("対象印刷ジョブの一時停止でリトライタイムアウト", lastException);
						}
						WriteLog (0, $"印刷ジョブ一時停止", true);
						Task.Delay (500).Wait();
						done = Standard.Retry (() =>
						{
							try
							{
								targetPrintJobInfo.Refresh();
								targetPrintJobInfo.Cancel();
							}
							catch (Exception err)
							{
								lastException = err;
								if (0 <= lastException.Message.IndexOf ("印刷ジョブは削除されました"))
								{
									deleted = true;
									return true;
								}
								return false;
							}
							return true;
						});
						if (deleted)
						{
							WriteLog (0, "印刷ジョブは削除されました。", true);
							return;
						}
						if (!done)
						{
							if (mAppInfo.Debug)
							{
								Console.WriteLine ($"対象印刷ジョブのキャンセルでリトライタイムアウト: {lastException}");
							}
							throw new Exception ("対象印刷ジョブのキャンセルでリトライタイムアウト", lastException);
						}
						WriteLog (0, $"印刷ジョブキャンセル", true);
					};

					// The viewer's exit counts as normal only when no dialog was closed, the print
					// queue app was not seen and the printer was reachable; any such event sends
					// the run down the failure path.
					Action afterDocuWorksViewerTerminated = delegate ()
					{
						if (!(docuWorksViewerDisplayedDialogClosed || printQueueActionCenterIsRunning)
							&& printerIsEnabled)
						{
							docuWorksViewerNormalTermination = true;
						}
						docuWorksViewerTerminationInTime = true;
					};

					// The printing mutex keeps runners in one at a time for the viewer launch and
					// its monitoring, so spooler jobs from different runs are not matched against
					// each other.
					using (var workerMutex = new Mutex (mAppInfo.EntryProcessName + ".Mutex.Printing"))
					{
						workerMutex.WaitOneBlocking();
						targetFileName = System.IO.Path.GetFileName (tempFileName);
						targetFileNameFirst4characters = targetFileName.Substring (0, 4);
						var isFirstVisibleWindow_ = false;
						docuWorksViewerDisplayedDialogClosed = false;
						try
						{
							beforeStartDocuWorksViewer();
						}
						catch (Exception err)
						{
							printerIsEnabled = false;
							exitMessage = "プリンターキューの印刷ジョブ数が指定数未満になるまで待機: 印刷ジョブ情報リスト取得でリトライ失敗の可能性 " + ReplaceLineFeedToSpace($"{err}");
						}
						if (printerIsEnabled)
						{
							var options = new List <string>
							{
								appParam.PrinterName,
								appParam.DriverName,
								string.IsNullOrWhiteSpace (appParam.OutputApplicationFileName) ? appParam.PortName : createdApplicationFileFileName,
							};
							// Trailing blank driver and port values are dropped so the viewer gets
							// no empty quoted arguments; the printer name is always kept.
							foreach (int i in Standard.Range (options.Count - 1, Math.Max (options.Count - 3, 0)))
							{
								if (!string.IsNullOrWhiteSpace (options [i]))
								{
									break;
								}
								options.RemoveAt (i);
							}
							var processStartInfo = new ProcessStartInfo();
							processStartInfo.FileName = appParam.DocuWorksViewerFileName;
							processStartInfo.Arguments = $"\"{tempFileName}\" /spt " + string.Join (" ", options.Select (a => "\"" + a + "\"")) + " /oopnocancel";
							processStartInfo.CreateNoWindow = true;
							processStartInfo.UseShellExecute = false;

							WriteLog (0, $"DocuWorks文書ファイル名: '{appParam.InputDocumentFileName}' ページ数: {appParam.InputDocumentPageCount}", true);
							WriteLog (0, "DocuWorks Viewer コマンド引数: " + processStartInfo.Arguments, true);
							printingStopWatch.Start();
							int docuWorksViewerProcessId = 0;
							using (var docuWorksViewerProcess = Process.Start (processStartInfo))
							{
								docuWorksViewerProcessId = docuWorksViewerProcess.Id;
								WriteLog (0, $"DocuWorks Viewer 起動 プロセスID: {docuWorksViewerProcessId}", true);
							}
							int toStatus = 0;
							var doTimeoutCommand = new Action (() =>
							{
								try
								{
									using (var docuWorksViewerProcess = Process.GetProcessById (docuWorksViewerProcessId))
									{
										Standard.Retry (() =>
										{
											try
											{
												if (docuWorksViewerProcess.HasExited)
												{
													return true;
												}
												docuWorksViewerProcess.Kill();
												WriteLog (0, $"DocuWorks Viewer 強制終了 プロセスID: {docuWorksViewerProcessId}", true);
											}
											catch
											{
											}
											return false;
										});
									}
								}
								catch
								{
								}
							});
							// Timeout steps run on successive loop passes: 0 logs and
							// pauses/cancels the job, 1 waits until the job is completed or
							// deleted (or unreadable), 2 kills the viewer if -ftwto is set.
							// Returns true once all steps are done.
							Func <string, bool> checkTimeout = delegate (string timeoutMessage)
							{
								switch (toStatus)
								{
									case 0:
										WriteLog (0, timeoutMessage, true);
										if (targetPrintJobInfo != null)
										{
											pausePrintJob();
										}
										toStatus++;
										break;
									case 1:
										if (targetPrintJobInfo != null)
										{
											try
											{
												targetPrintJobInfo.Refresh();
												if (targetPrintJobInfo.IsCompleted || targetPrintJobInfo.IsDeleted)
												{
													toStatus++;
												}
											}
											catch
											{
												toStatus++;
											}
										}
										else
										{
											toStatus++;
										}
										break;
									case 2:
										if (appParam.ForceTerminationWhenTimeout)
										{
											doTimeoutCommand();
										}
										toStatus++;
										break;
								}
								if (2 < toStatus)
								{
									return true;
								}
								return false;
							};
							while (true)
							{
								// The viewer's liveness is checked only before timeout handling
								// starts or after it ends, so the cancel steps still run while the
								// viewer is alive.
								if (toStatus == 0 || 2 < toStatus)
								{
									// A handle that cannot be opened, or whose image name cannot
									// be read, is taken to mean the viewer process has exited.
									var processHandle = Library.API.Process.OpenProcess (Library.API.Process.PROCESS_ACCESS_RIGHTS.VM_READ | Library.API.Process.PROCESS_ACCESS_RIGHTS.QUERY_LIMITED_INFORMATION, false, (UInt) docuWorksViewerProcessId);
									if (processHandle == IntPtr.Zero)
									{
										if (mAppInfo.Debug)
										{
											WriteLog (0, string.Join ("\t", "[DEBUG]", "プロセス終了 (プロセスハンドル取得失敗による判定)"), true);
										}
										afterDocuWorksViewerTerminated();
										break;
									}
									try
									{
										var processName = new StringBuilder() { Length = 1024 };
										var processNameLength = processName.Length;
										if (!Library.API.Process.QueryFullProcessImageName (processHandle, 0, processName, ref processNameLength))
										{
											if (mAppInfo.Debug)
											{
												WriteLog (0, string.Join ("\t", "[DEBUG]", "プロセス終了 (プロセスイメージファイル名取得失敗による判定)"), true);
											}
											afterDocuWorksViewerTerminated();
											break;
										}
									}
									finally
									{
										Library.API.Process.CloseHandle (processHandle);
									}
								}
								if (targetPrintJobInfo == null)
								{
									try
									{
										targetPrintJobInfo = getTargetPrintJobInfo();
									}
									catch (Exception err)
									{
										printerIsEnabled = false;
										exitMessage = "対象印刷ジョブ情報取得: 印刷ジョブ情報リスト取得でリトライ失敗の可能性 " + ReplaceLineFeedToSpace($"{err}");
									}
								}
								logPrintStatus();
								closeDocuWorksPdfWindow();

								var windowHandles = Library.API.Window.GetWindowHandleListFromPid (docuWorksViewerProcessId);
								if (mAppInfo.DebugDoNotCheckDocuWorksViewerWindow)
								{
									windowHandles = new IntPtr [0];
								}
								if (0 < Enumerable.Count (windowHandles))
								{
									if (mAppInfo.Debug && 0 < Enumerable.Count (windowHandles))
									{
										WriteLog (0, string.Join ("\t", "[DEBUG]", "DocuWorks Viewerがウィンドウを表示"), true);

										var parentWindowHandles = Library.API.Window.GetParentWindowHandleListFromWindowHandleList (windowHandles);
										foreach (int recount in Standard.Range (Enumerable.Count (windowHandles)))
										{
											var windowHandle = Enumerable.ElementAt (windowHandles, recount);
											var parentWindowHandle = Enumerable.ElementAt (parentWindowHandles, recount);
											WriteLog (0, string.Join ("\t", "[DEBUG]", $"{parentWindowHandle}", $"{windowHandle}", "IsWindowVisible: " + Library.API.Window.IsWindowVisible (windowHandle).ToString().ToLower(), "Title: " + Library.API.Window.GetWindowTitle (windowHandle), "Class: " + Library.API.Window.GetWindowClass (windowHandle), $"Style: 0x{((long) Library.API.Window.GetWindowLongPtr (windowHandle, Library.API.Window.GWL.STYLE) & 0xFFFFFFFFL):x8}"), true);
										}
									}
									var docuWorksViewerVisibleWindows = windowHandles.Where ((a) => Library.API.Window.IsWindowVisible (a) && ((Library.API.Window.WS) (int) Library.API.Window.GetWindowLongPtr (a, Library.API.Window.GWL.STYLE)).HasFlag (Library.API.Window.WS.POPUPWINDOW)).ToList();
									var closeTargetWindow = new Func <bool> (() =>
									{
										var sentWindow = false;
										foreach (var window in docuWorksViewerVisibleWindows)
										{
											Library.API.Window.SendMessage (window, Library.API.Window.WM.CLOSE, IntPtr.Zero, IntPtr.Zero);
											if (!sentWindow)
											{
												sentWindow = true;
											}
										}
										if (mAppInfo.Debug)
										{
											WriteLog (0, string.Join ("\t", "[DEBUG]", $"DocuWorks Viewerが表示したウィンドウを閉じた: {docuWorksViewerVisibleWindows.Count}"), true);
										}
										docuWorksViewerDisplayedDialogClosed = true;
										return sentWindow;
									});
									// A visible popup is closed only after it has stayed open for
									// TIME_TO_CHECK_IF_WINDOW_IS_VISIBLE (1000 ms); if all popups
									// vanish after TIME_TO_CHECK_IF_WINDOW_IS_HIDDEN (200 ms),
									// tracking resets so short-lived progress windows are left
									// alone.
									if (isFirstVisibleWindow_)
									{
										if (TIME_TO_CHECK_IF_WINDOW_IS_HIDDEN < stopWatch.ElapsedMilliseconds && docuWorksViewerVisibleWindows.Count == 0)
										{
											isFirstVisibleWindow_ = false;
										}
										if (TIME_TO_CHECK_IF_WINDOW_IS_VISIBLE < stopWatch.ElapsedMilliseconds && 0 < docuWorksViewerVisibleWindows.Count)
										{
											closeTargetWindowWithScreenshot (closeTargetWindow);
										}
									}
									else
									{
										if (0 < docuWorksViewerVisibleWindows.Count)
										{
											isFirstVisibleWindow_ = true;
											stopWatch.Restart();
										}
									}
								}
								else
								{
									isFirstVisibleWindow_ = false;
								}

								if (!printQueueActionCenterIsRunning)
								{
									if (IsPrintQueueActionCenterRunning() || mAppInfo.DebugPrintQueueActionCenterIsRunning)
									{
										// The print queue app counts only once this run's job has
										// been found; seen earlier, it does not stop the run.
										if (targetPrintJobInfo != null)
										{
											printQueueActionCenterIsRunning = true;
										}
									}
								}
								if ((0 < appParam.PrintingTimeout && appParam.PrintingTimeout * 1000 < printingStopWatch.ElapsedMilliseconds)
									|| (0 < appParam.PrintingPageTimeout & printPageTimeoutOccurred)
									|| printQueueActionCenterIsRunning
									|| !printerIsEnabled)
								{
									try
									{
										var exitMessage_ = string.Empty;
										if (!printerIsEnabled)
										{
											exitMessage_ = "プリンター情報の取得に失敗";
										}
										else if (printQueueActionCenterIsRunning)
										{
											exitMessage_ ="印刷キューアプリケーションを検出";
										}
										else
										{
											getTimeoutInformation (out string timeoutType, out int timeoutValue, out string printedPageInfo);
											if (!string.IsNullOrWhiteSpace (printedPageInfo))
											{
												printedPageInfo = " " + printedPageInfo;
											}
											exitMessage_ = $"DocuWorks Viewerの処理中に{timeoutType}タイムアウト発生 {timeoutValue}秒{printedPageInfo}";
										}
										if (checkTimeout (exitMessage_))
										{
											break;
										}
									}
									catch (Exception err)
									{
										printerIsEnabled = false;
										exitMessage = "DocuWorks Viewer 実行中のタイムアウト処理: 印刷ジョブ情報のメソッド呼び出しで例外発生の可能性 " + ReplaceLineFeedToSpace($"{err}");
									}
								}
								// Timeout steps also start once a viewer dialog has been tracked
								// for AFTER_DOCUWORKS_VIEWER_DISPLAYED_DIALOG_TIMEOUT (10000 ms)
								// without the viewer ending.
								if (isFirstVisibleWindow_ && AFTER_DOCUWORKS_VIEWER_DISPLAYED_DIALOG_TIMEOUT < stopWatch.ElapsedMilliseconds)
								{
									try
									{
										if (checkTimeout ("DocuWorks Viewer が表示したダイアログを閉じた後のタイムアウト発生"))
										{
											break;
										}
									}
									catch (Exception err)
									{
										printerIsEnabled = false;
										exitMessage = "DocuWorks Viewer がダイアログを表示した後のタイムアウト処理: 印刷ジョブ情報のメソッド呼び出しで例外発生の可能性 " + ReplaceLineFeedToSpace($"{err}");
									}
								}
								Task.Delay (PROCESS_STATUS_CHECK_INTERVAL).Wait();
							}
							if (docuWorksViewerDisplayedDialogClosed)
							{
								WriteLog (0, "DocuWorks Viewerが表示したダイアログを閉じました。", true);
							}
							if (mAppInfo.Debug)
							{
								Console.WriteLine ("DocuWorks Viewer プロセス終了");
								Console.WriteLine ($"printerIsEnabled: {printerIsEnabled.ToString().ToLower()}");
								Console.WriteLine ($"targetPrintJobInfo: {targetPrintJobInfo}");
								Console.WriteLine ($"docuWorksViewerDisplayedDialogClosed: {docuWorksViewerDisplayedDialogClosed.ToString().ToLower()}");
								Console.WriteLine ($"docuWorksViewerNormalTermination: {docuWorksViewerNormalTermination.ToString().ToLower()}");
								Console.WriteLine ($"docuWorksViewerTerminationInTime: {docuWorksViewerTerminationInTime.ToString().ToLower()}");
							}
						}
					}
					if (mAppInfo.DebugUnexpectedExceptionOccurred)
					{
						throw new Exception ("Unexpected exception occurred.");
					}
					if (docuWorksViewerNormalTermination)
					{
						// After a normal viewer exit, the loop waits for the spooler job to be
						// printed, completed or deleted, within the same overall and page timeouts
						// counted from viewer launch.
						while ((appParam.PrintingTimeout == 0 || printingStopWatch.ElapsedMilliseconds < appParam.PrintingTimeout * 1000)
							&& (appParam.PrintingPageTimeout == 0 || !printPageTimeoutOccurred)
							&& printerIsEnabled)
						{
							closeDocuWorksPdfWindow();
							logPrintStatus();
							var printingCompleted = true;
							// A job never found, or one whose status can no longer be read, counts
							// as completed but marks the result as -2 because the end of printing
							// could not be confirmed.
							if (targetPrintJobInfo != null)
							{
								var isInError = false;
								try
								{
									targetPrintJobInfo.Refresh();
									if (mAppInfo.Debug)
									{
										Console.WriteLine (mAppInfo.DebugSeparatorLine64);
										Console.WriteLine ($"targetPrintJobInfo.JobStatus:               {targetPrintJobInfo.JobStatus}");
										Console.WriteLine ($"targetPrintJobInfo.IsPrinting:              {targetPrintJobInfo.IsPrinting}");
										Console.WriteLine ($"targetPrintJobInfo.IsPrinted:               {targetPrintJobInfo.IsPrinted}");
										Console.WriteLine ($"targetPrintJobInfo.IsCompleted:             {targetPrintJobInfo.IsCompleted}");
										Console.WriteLine ($"targetPrintJobInfo.IsDeleted:               {targetPrintJobInfo.IsDeleted}");
										Console.WriteLine ($"targetPrintJobInfo.IsInError:               {targetPrintJobInfo.IsInError}");
										Console.WriteLine ($"targetPrintJobInfo.NumberOfPages:           {targetPrintJobInfo.NumberOfPages}");
										Console.WriteLine ($"targetPrintJobInfo.NumberOfPagesPrinted:    {targetPrintJobInfo.NumberOfPagesPrinted}");
									}
									if (targetPrintJobInfo.IsInError)
									{
										isInError = true;
									}
									printingCompleted = targetPrintJobInfo.IsPrinted || targetPrintJobInfo.IsCompleted || targetPrintJobInfo.IsDeleted;
								}
								catch
								{
									printWasIncompleteStatus = true;
								}
								if (isInError || mAppInfo.DebugPrintJobInformationIsInError)
								{
									printerIsEnabled = false;
									exitMessage = "印刷終了待ち: 印刷ジョブ情報のエラーを検出";
									break;
								}
							}
							else
							{
								printWasIncompleteStatus = true;
							}
							if (printingCompleted)
							{
								WriteLog (0, $"{printerOperation}終了 {printingStopWatch.ElapsedMilliseconds / 1000:0}秒", true);
								printingFinished = true;
								success = true;
								break;
							}
							Task.Delay (PROCESS_STATUS_CHECK_INTERVAL).Wait();
						}
						if (printerIsEnabled && !printingFinished)
						{
							// タイムアウト
							getTimeoutInformation (out string timeoutType, out int timeoutValue, out string printedPageInfo);
							if (!string.IsNullOrWhiteSpace (printedPageInfo))
							{
								printedPageInfo = " " + printedPageInfo;
							}
							try
							{
								WriteLog (0, $"{printerOperation}待機中に{timeoutType}タイムアウト発生 {timeoutValue}秒{printedPageInfo}", true);
								pausePrintJob();
							}
							catch (Exception err)
							{
								printerIsEnabled = false;
								exitMessage = err.Message;
							}
						}
					}
				}
				catch (Exception err)
				{
					exception = err;
				}

				// The PDF is copied out only on success, and the input file is filed as a success
				// only when that copy worked; otherwise the run reports failure.
				if (success)
				{
					if (convert)
					{
						File.Result resultFile = null;
						try
						{
							resultFile = File.Copy (createdApplicationFileFileName, appParam.OutputApplicationFileName, File.BehaviorWhenFileExists.SeqNo, File.DestinationType.File, mAppInfo.SequenceNoSuffixFormatWhenFileExists);
						}
						catch
						{
						}
						if (resultFile == null)
						{
							ResultWithWriteLog (24, $"作業フォルダーのPDFファイルを出力PDFフォルダーへコピーする際にエラーが発生しました。 '" + System.IO.Path.GetDirectoryName (appParam.OutputApplicationFileName) + "'");
							successCopyDocumentFile = false;
						}
						else
						{
							WriteLog (0, "PDFファイルを出力PDFフォルダーに移動しました。 '" + resultFile.DestinationFileName + "'", true);
						}
					}
					if (successCopyDocumentFile)
					{
						onSuccess();
					}
				}
				if (success && successCopyDocumentFile)
				{
					if (printWasIncompleteStatus)
					{
						ResultWithWriteLog (-2, "印刷ジョブ情報の確認中に印刷ジョブ情報が使用不可となった為、印刷終了は確認できませんでした。");
					}
					else
					{
						Result (0, "");
					}
				}
				else
				{
					// The first cause that applies decides the exit code: exception 99, printer
					// 34, queue app 35, viewer timeout 25, viewer error 26, print timeout 25,
					// printer error 26.
					string printType = convert ? "PDFファイル出力中" : "印刷中";
					onFailure();
					if (exception != null)
					{
						ResultWithWriteLog (99, "予期せぬ例外が発生しました。 " + ReplaceLineFeedToSpace ($"{exception}"));
					}
					else if (!printerIsEnabled)
					{
						if (appParam.PrintServer.LastException != null && appParam.PrintServer.LastException.InnerException != null)
						{
							ResultWithWriteLog (34, ReplaceLineFeedToSpace ($"{appParam.PrintServer.LastException.InnerException}"));
						}
						else if (!string.IsNullOrEmpty (exitMessage))
						{
							ResultWithWriteLog (34, exitMessage);
						}
						else
						{
							ResultWithWriteLog (34, appParam.PrintServer.LastException != null ? appParam.PrintServer.LastException.Message : "プリンター情報の取得に失敗しました。");
						}
					}
					else if (printQueueActionCenterIsRunning)
					{
						ResultWithWriteLog (35, "印刷キューアプリケーションが実行中です。印刷キューアプリケーションを終了してください。");
					}
					else if (!docuWorksViewerTerminationInTime)
					{
						ResultWithWriteLog (25, $"DocuWorks Viewerの処理中にタイムアウトが発生しました。 '{appParam.InputDocumentFileName}'");
					}
					else if (!docuWorksViewerNormalTermination)
					{
						ResultWithWriteLog (26, $"DocuWorks Viewerでエラーが発生しました。 '{appParam.InputDocumentFileName}'");
					}
					else if (!printingFinished)
					{
						ResultWithWriteLog (25, "プリンター " + appParam.PrinterName + " の" + printType + "にタイムアウトが発生しました。 '" + appParam.InputDocumentFileName + "'");
					}
					else if (success && !successCopyDocumentFile)
					{
						// The copy step has already written its result.
					}
					else if (successCopyDocumentFile)
					{
						ResultWithWriteLog (26, "プリンター " + appParam.PrinterName + " の" + printType + "にエラーが発生しました。 '" + appParam.InputDocumentFileName + "'");
					}
					else
					{
						ResultWithWriteLog (99, "プリンター " + appParam.PrinterName + " の" + printType + "にエラーが発生しました。 (エラー判定ミスの可能性)");
					}
				}
				// The queued copy of the input is deleted only once it has been placed at its
				// destination, and only when it really lies in this worker's queue.
				if (appParam.MoveDocumentFileToWorkFolder && inputDocumentFilePlaced)
				{
					if (IsInputDocumentFileInJobQueue (appParam))
					{
						try
						{
							if (System.IO.File.Exists (appParam.InputDocumentFileName))
							{
								System.IO.File.Delete (appParam.InputDocumentFileName);
							}
						}
						catch
						{
							// 直後の作業フォルダー削除で削除される可能性が高い。削除前にアクセスしている可能性を考えて、ここでも削除しておく
						}
					}
				}
			}
			// Waits until the work folder is gone after the SafeWorkFolder is disposed; the
			// delegate returns true to stop retrying once the folder no longer exists.
			if (!string.IsNullOrWhiteSpace (assignedWorkFolderName))
			{
				// リトライ指示と戻り値の反転が分かり難いが、戻り値が真なら作業フォルダー削除完了なので、リトライしない指示を出す。
				Library.Standard.Retry (() =>
				{
					try
					{
						if (!Directory.Exists (assignedWorkFolderName))
						{
							return true;
						}
					}
					catch
					{
					}
					return false;
				});
			}
			WriteLog (0, "ランナー終了", true);
		}

		#endregion

		private static string ReplaceLineFeedToSpace (string value)
		{
			return value.Replace ("\r\n", " ").Replace ("\r", " ").Replace ("\n", " ");
		}

		/// <summary>
		/// Writes the exit code and message to the result file in Shift_JIS and sets the process
		/// exit code. If the write keeps failing, code 5 is set and an exception is thrown so the
		/// caller stops.
		/// </summary>
		private static void Result (int exitCode, string message)
		{
			bool writeResult = true;
			if (!string.IsNullOrWhiteSpace (mAppInfo.ResultFileName))
			{
				var directoryName = System.IO.Path.GetDirectoryName (mAppInfo.ResultFileName);
				if (!string.IsNullOrWhiteSpace (directoryName) && !Directory.Exists (directoryName))
				{
					Directory.CreateDirectory (directoryName);
				}
				string resultText = $"{exitCode}\r\n";
				if (!string.IsNullOrWhiteSpace (message))
				{
					resultText += message + "\r\n";
				}
				writeResult = Standard.Retry (() =>
				{
					try
					{
						System.IO.File.WriteAllText (mAppInfo.ResultFileName, resultText, Encoding.GetEncoding ("shift_jis"));
					}
					catch
					{
						return false;
					}
					return true;
				});
			}
			if (!writeResult)
			{
				mAppInfo.ResultFileWriteError = true;
				if (!string.IsNullOrWhiteSpace (message))
				{
					Console.WriteLine (message);
				}
				message = "結果ファイルの書き込みに失敗しました。";
				exitCode = 5;
			}
			if (!string.IsNullOrWhiteSpace (message))
			{
				Console.WriteLine (message);
			}
			Environment.ExitCode = exitCode;
			if (!writeResult)
			{
				throw new Exception (message);
			}
		}

		/// <summary>
		/// A positive code is logged as error, a negative one as warning, zero as normal; errors
		/// also go to the failure log when it is a separate file.
		/// </summary>
		private static void WriteLog (int exitCode, string message, bool writeConsole = true)
		{
			var DateTimeNow = DateTime.Now;
			var status = exitCode > 0 ? "エラー" : exitCode < 0 ? "警告" : "正常";
			Action <string> writeLog = delegate (string logFileName)
			{
				var folderName = System.IO.Path.GetDirectoryName (logFileName);
				if (!string.IsNullOrWhiteSpace (folderName) && !Directory.Exists (folderName))
				{
					Directory.CreateDirectory (folderName);
				}
				Standard.Retry (() =>
				{
					try
					{
						using (StreamWriter writer = new StreamWriter (logFileName, true, new UTF8Encoding (false)))
						{
							writer.WriteLine (string.Join ("\t", $"{DateTimeNow:yyyy/MM/dd HH:mm:ss.fff}", mAppInfo.ApplicationType.ToString(), $"{mAppInfo.EntryProcess.Id}", $"{new DateTime (mAppInfo.StartDateTime):yyyy/MM/dd HH:mm:ss.fff}", status, message));
						}
					}
					catch
					{
						return false;
					}
					return true;
				});
			};
			if (!string.IsNullOrWhiteSpace (mAppInfo.StandardLogFileName))
			{
				writeLog (mAppInfo.StandardLogFileName);
			}
			if (0 < exitCode && mAppInfo.StandardLogFileName != mAppInfo.FailureLogFileName && !string.IsNullOrWhiteSpace (mAppInfo.FailureLogFileName))
			{
				writeLog (mAppInfo.FailureLogFileName);
			}
			if (writeConsole && !string.IsNullOrWhiteSpace (message))
			{
				Console.WriteLine (message);
			}
		}

		private static void ResultWithWriteLog (int exitCode, string message)
		{
			Result (exitCode, message);
			WriteLog (exitCode, message, false);
		}

		/// <summary>
		/// Uses the exe folder when a folder can be created there, otherwise
		/// LocalApplicationData\BelvoRo\&lt;exe name&gt;, falling back to the exe folder if
		/// that path is unavailable.
		/// </summary>
		private static string DefaultWorkFolderName ()
		{
			var folder = System.IO.Path.GetDirectoryName (Assembly.GetExecutingAssembly().Location);
			if (string.IsNullOrWhiteSpace (folder))
			{
				return ".";
			}
			if (CanCreateFolderIn (folder))
			{
				return folder;
			}
			var appData = Environment.GetFolderPath (Environment.SpecialFolder.LocalApplicationData);
			if (string.IsNullOrWhiteSpace (appData))
			{
				return folder;
			}
			return System.IO.Path.Combine (appData, "BelvoRo", mAppInfo.EntryProcessName);
		}

		private static bool CanCreateFolderIn (string folderName)
		{
			// The probe folder name includes the process ID and a GUID so that parallel probes
			// never collide.
			var tempFolderName = System.IO.Path.Combine (folderName, $"~wf~{mAppInfo.EntryProcess.Id}~{Guid.NewGuid():N}");
			try
			{
				Directory.CreateDirectory (tempFolderName);
			}
			catch
			{
				return false;
			}
			try
			{
				Directory.Delete (tempFolderName);
			}
			catch
			{
			}
			return true;
		}

		/// <summary>
		/// Deletes work folders whose "~id~" part, read as hex, names no running process; folders
		/// of live processes and names without an ID are kept.
		/// </summary>
		private static void CleanUpWorkFolder (string jobWorkFolderName)
		{
			if (!Directory.Exists (jobWorkFolderName))
			{
				return;
			}
			var orderForDeletionFolderNameList = new List <string>();
			var reProcessId = new Regex ("~([^~]+)~");
			foreach (var folderInfo in Library.IO.Folder.EnumerateGlobFileInfos (jobWorkFolderName, Library.IO.SearchOption.TargetFolder))
			{
				var folderName = folderInfo.FolderFileName;
				if (mAppInfo.Debug)
				{
					Console.WriteLine ("folderName: " + folderName);
				}
				var matchForProcessId = reProcessId.Match (folderInfo.FileName);
				if (matchForProcessId.Success)
				{
					if (mAppInfo.Debug)
					{
						Console.WriteLine ("マッチした: " + matchForProcessId.Groups [1].Value);
					}
					int processId;
					if (int.TryParse (matchForProcessId.Groups [1].Value, NumberStyles.HexNumber, CultureInfo.InvariantCulture, out processId))
					{
						if (mAppInfo.Debug)
						{
							Console.WriteLine ($"プロセスID: {processId}");
						}
						try
						{
							using (var tempProcess = Process.GetProcessById (processId))
							{
							}
							if (mAppInfo.Debug)
							{
								Console.WriteLine ($"プロセスが存在するので何もしない");
							}
							continue;
						}
						catch
						{
						}
						if (mAppInfo.Debug)
						{
							Console.WriteLine ($"プロセスは見つからなかった");
						}
						orderForDeletionFolderNameList.Add (folderName);
					}
				}
			}
			if (0 < orderForDeletionFolderNameList.Count)
			{
				WriteLog (0, "残存している作業フォルダーを削除します。", true);
				int folderCounter = 0;
				foreach (string orderForDeletionFolderName in orderForDeletionFolderNameList)
				{
					if (mAppInfo.Debug)
					{
						System.Console.WriteLine ("作業フォルダーを削除: " + orderForDeletionFolderName);
					}
					if (Directory.Exists (orderForDeletionFolderName))
					{
						try
						{
							Library.IO.Folder.Delete (orderForDeletionFolderName);
							WriteLog (0, "作業フォルダーを削除しました。 '" + orderForDeletionFolderName + "'", true);
							++folderCounter;
						}
						catch
						{
						}
					}
				}
			}
		}

		/// <summary>
		/// Captures the bounding rectangle of all monitors into one image; the file name gets
		/// ".&lt;pid&gt;.&lt;yyyyMMdd_HHmmss.fff&gt;" before the extension, and an unknown
		/// extension is saved as PNG.
		/// </summary>
		internal static string SaveTemporaryDesktopScreenshotImageFile (string screenshotFileName_)
		{
			string directoryName = System.IO.Path.GetDirectoryName (screenshotFileName_);
			string fileNameWithoutExtension = System.IO.Path.GetFileNameWithoutExtension (screenshotFileName_);
			string extension = System.IO.Path.GetExtension (screenshotFileName_);
			var imageFormat = System.Drawing.Imaging.ImageFormat.Png;
			switch (extension.ToLower())
			{
				case ".png":
					imageFormat = System.Drawing.Imaging.ImageFormat.Png;
					break;
				case ".jpeg":
				case ".jpg":
					imageFormat = System.Drawing.Imaging.ImageFormat.Jpeg;
					break;
				case ".tiff":
				case ".tif":
					imageFormat = System.Drawing.Imaging.ImageFormat.Tiff;
					break;
				case ".bmp":
					imageFormat = System.Drawing.Imaging.ImageFormat.Bmp;
					break;
				default:
					extension = ".png";
					break;
			}
			if (string.IsNullOrEmpty (directoryName))
			{
				directoryName = ".";
			}
			var outputFileName = Path.Combine (directoryName, $"{fileNameWithoutExtension}.{mAppInfo.EntryProcess.Id}.{DateTime.Now:yyyyMMdd_HHmmss.fff}{extension}");
			if (!Directory.Exists (directoryName))
			{
				Directory.CreateDirectory (directoryName);
			}
			var allScreens = System.Windows.Forms.Screen.AllScreens;
			int left = allScreens.Min (s => s.Bounds.Left);
			int top = allScreens.Min (s => s.Bounds.Top);
			int right = allScreens.Max (s => s.Bounds.Right);
			int bottom = allScreens.Max (s => s.Bounds.Bottom);
			var screenBounds= new System.Drawing.Rectangle (left, top, right - left, bottom - top);

			using (var bitmap = new Bitmap (screenBounds.Width, screenBounds.Height))
			{
				using (var graphics = Graphics.FromImage (bitmap))
				{
					graphics.CopyFromScreen (screenBounds.Location, Point.Empty, screenBounds.Size);
					bitmap.Save (outputFileName, imageFormat);
				}
			}
			return outputFileName;
		}

		#endregion

		#region enum

		private enum ApplicationType
		{
			Worker	= 0,
			Runner	= 1,
			Async	= 2,
			Sync	= 3,
		}

		#endregion

		#region クラス

		class ApplicationInformation
		{
			public ApplicationType ApplicationType {get; set;}
			public bool ResultFileWriteError {get; set;}
			public Mutex WorkerMutex {get; set;}
			public MemoryMappedFile JobEntryMemoryMappedFile {get; set;}
			public string JobMessageMemoryMappedFileNameTemplate {get; set;}
			public int JobEntryProcessId;
			public long StartDateTime {get; set;} = DateTime.Now.Ticks;
			public string MachineName {get;}
			public string EntryFileName {get;}
			public string EntryProcessName {get;}
			public Process EntryProcess {get;}
			public string ParentProcessName {get;}
			public string JobBaseFolderName {get;}
			public string JobQueueFolderName {get;}
			public string JobWorkFolderName {get;}
			public string ResultFileName {get; set;} = string.Empty;
			public string StandardLogFileName {get; set;} = string.Empty;
			public string FailureLogFileName {get; set;} = string.Empty;
			public bool Debug
			{
				get
				{
					return mDebug;
				}
				set
				{
					mDebug = value;
					DebugSeparatorLine64 = Debug ? new string ('-', 64) : string.Empty;
					DebugSeparatorLine32 = Debug ? new string ('-', 32) : string.Empty;
					DebugSeparatorLine16 = Debug ? new string ('-', 16) : string.Empty;
				}
			}
			public bool DebugDoNotCheckDocuWorksFile {get; set;}
			public bool DebugDoNotCheckDocuWorksViewerWindow {get; set;}
			public bool DebugPrintQueueActionCenterIsRunning {get; set;}
			public bool DebugPrintJobInformationIsInError {get; set;}
			public bool DebugUnexpectedExceptionOccurred {get; set;}
			/// <summary>
			/// Serial suffix for name clashes, e.g. "a.xdw" becomes "a_0001.xdw" when the serial is
			/// 1.
			/// </summary>
			public string SequenceNoSuffixFormatWhenFileExists {get; set;} = "_{1:D4}";
			public string DebugSeparatorLine64 {get; private set;} = string.Empty;
			public string DebugSeparatorLine32 {get; private set;} = string.Empty;
			public string DebugSeparatorLine16 {get; private set;} = string.Empty;

			private bool mDebug;

			public ApplicationInformation()
			{
				MachineName = Environment.MachineName;
				EntryFileName = System.Reflection.Assembly.GetEntryAssembly().Location;
				EntryProcessName = System.IO.Path.GetFileNameWithoutExtension (EntryFileName);
				EntryProcess = Process.GetCurrentProcess();
				JobMessageMemoryMappedFileNameTemplate = EntryProcessName + ".IPC.JobMessage.{0}";
				ParentProcessName = Library.API.Process.ParentProcessName (EntryProcess.Id);
				// Job folders are keyed by machine name, so several PCs sharing one work folder
				// keep separate queues.
				JobBaseFolderName = "job~" + MachineName;
				JobQueueFolderName = Path.Combine (JobBaseFolderName, JOB_QUEUE_FOLDER_NAME);
				JobWorkFolderName = Path.Combine (JobBaseFolderName, JOB_WORK_FOLDER_NAME);
			}

		}

		class ApplicationParameter
		{
			public int InputDocumentPageCount {get; set;}
			public string DocuWorksViewerFileName {get; set;} = string.Empty;
			public string InputDocumentFileName {get; set;} = string.Empty;
			public string PrinterName {get; set;} = string.Empty;
			public string DriverName {get; set;} = string.Empty;
			public string PortName {get; set;} = string.Empty;
			public string OutputApplicationFileName {get; set;} = string.Empty;
			public string SuccessDocumentFolder {get; set;} = string.Empty;
			public string FailureDocumentFolder {get; set;} = string.Empty;
			public Library.Printing.PrintServer PrintServer {get; set;}
			public bool SuccessRemoveDocumentFile {get; set;}
			public bool MoveDocumentFileToWorkFolder {get; set;}
			public int PrintingTimeout {get; set;}
			public int PrintingPageTimeout {get; set;}
			public int AsyncStartPrintMaxCount {get; set;} = 1;
			public bool ForceTerminationWhenTimeout {get; set;}
			public string ScreenshotFileName {get; set;}
			public string WorkFolderName {get; set;}
		}

		#endregion
	}
}
