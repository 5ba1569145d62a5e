/*
 * Wraps Win32 directory search and a few folder operations in static helpers. EnumerateFileInfos
 * opens a search on "path\*" with FindFirstFile, walks the entries with FindNextFile, matches each
 * name against wildcard patterns turned into case-insensitive regexes, and lazily yields FileInfo
 * snapshots built from WIN32_FIND_DATA. When AllFolders is set it recurses into each subfolder,
 * passing down the same Cancel object, which every level checks between entries. Other overloads
 * split a single path into folder and file pattern or chain several paths, and the glob methods
 * expand wildcards in each path segment through EnumerateGlobSegments before enumerating the
 * folders found. Separate helpers create folders exclusively or with a serial suffix, delete with
 * retries, send folders to the recycle bin, and grant ACL rights down a folder tree.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using Microsoft.Win32.SafeHandles;

namespace Library.IO {
	/// <summary>
	/// Every member declared in this class is static or a nested type, so callers use it without an
	/// instance.
	/// </summary>
	public class Folder : Base {

		#region Windows API
		#region Stractures

		/// <summary>
		/// WIN32_FIND_DATA structure
		/// </summary>
		/// <remarks>
		/// http://www.pinvoke.net/default.aspx/Structures.WIN32_FIND_DATA
		/// https://msdn.microsoft.com/ja-jp/library/cc234740.aspx
		/// </remarks>
		[System.Serializable()]
		[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto)]
		[BestFitMapping(false)]
		internal struct WIN32_FIND_DATA {
			/// <summary>
			/// The fields follow the native WIN32_FIND_DATA layout in order, because
			/// LayoutKind.Sequential marshals them by position; reordering or removing one would
			/// shift every later field.
			/// </summary>
			public System.IO.FileAttributes fileAttributes;
			/// <summary>
			/// Each time is a FILETIME split into two 32-bit halves, low half first; FileInfo joins
			/// them with CombineHighLow.
			/// </summary>
			public uint creationTime_lowDateTime;
			public uint creationTime_highDateTime;
			public uint lastAccessTime_lowDateTime;
			public uint lastAccessTime_highDateTime;
			public uint lastWriteTime_lowDateTime;
			public uint lastWriteTime_highDateTime;
			/// <summary>
			/// The native struct stores the high half of the size before the low half, the reverse
			/// of the time fields.
			/// </summary>
			public uint fileSizeHigh;
			public uint fileSizeLow;
			/// <summary>
			/// Reserved words carry no data here but keep fileName at its native offset.
			/// </summary>
			public uint reserved0;
			public uint reserved1;
			/// <summary>
			/// ByValTStr with SizeConst 260 marshals the name as an inline fixed buffer of 260
			/// characters rather than as a pointer.
			/// </summary>
			[MarshalAs(UnmanagedType.ByValTStr, SizeConst=260)]
			public string fileName;
			/// <summary>
			/// The short 8.3 alternate name gets a fixed 14-character buffer; it is not read by
			/// FileInfo.
			/// </summary>
			[MarshalAs(UnmanagedType.ByValTStr, SizeConst=14)]
			public string alternateFileName;
		}

		#endregion
		#region Constance Definitions

		/// <summary>
		/// Flag for FormatMessage that makes it look up the text of a system error code, used when
		/// FindFirstFile fails.
		/// </summary>
		private const int FORMAT_MESSAGE_FROM_SYSTEM=0x1000;
		#endregion

		#region API Methods

		/// <summary>
		/// <para>指定されたファイルやフォルダーを列挙します。</para>
		/// <para>最初に見付かったファイルやディレクトリーのパスを返し、searchHandle パラメーターを設定して後続の呼び出しを行うための値を提供します。</para>
		/// <para><see href="https://msdn.microsoft.com/library/cc429932"/></para>
		/// <para><see href="http://www.pinvoke.net/default.aspx/kernel32/FindFirstFile.html"/></para>
		/// </summary>
		/// <param name="fileName">列挙対象のディレクトリーを指定します。パスの後に「探索文字列」を指定して列挙するファイルを指定できます。例えば「"c:\*.txt"」と指定すると拡張子「.txt」のファイルが列挙されます。"ファイルのみ"をサポートしていますが、ワイルドカードを含められない。「..」もサポートしていない。</param>
		/// <param name="findData"></param>
		/// <returns>
		/// <returns>指定されたファイルやディレクトリーのハンドルを返します。1個目のファイルのハンドルと見做せるかもしれません。</returns>
		/// </returns>
		[DllImport("kernel32.dll", SetLastError=true, CharSet=CharSet.Unicode)]
		private static extern bool CreateDirectory(string lpPathName, IntPtr lpSecurityAttributes);

		/// <summary>
		/// Returns the search handle wrapped in SafeFindHandle so FindClose runs when it is
		/// disposed, and fills findData with the first entry; SetLastError lets the caller read the
		/// failure code through Marshal.GetLastWin32Error.
		/// </summary>
		[DllImport("kernel32.dll", SetLastError=true, CharSet=CharSet.Unicode)]
		private static extern SafeFindHandle FindFirstFile(string fileName, [In, Out] ref WIN32_FIND_DATA findData);

		/// <summary>
		/// <para>次のエントリを見付けます。</para>
		/// <para><see href="https://msdn.microsoft.com/library/cc429931"/></para>
		/// <para><see href="http://www.pinvoke.net/default.aspx/kernel32.FindNextFile"/></para>
		/// </summary>
		/// <param name="hndFindFile"></param>
		/// <param name="findData"></param>
		/// <returns></returns>
		[DllImport("kernel32.dll", SetLastError=true, CharSet=CharSet.Unicode)]
		private static extern bool FindNextFile(SafeFindHandle hndFindFile, [In, Out] ref WIN32_FIND_DATA findData);

		/// <summary>
		/// <para>指定されたメッセージとメッセージ表などのメッセージ定義をフォーマットして対象メッセージを受け取るバッファーを取得します。</para>
		/// </summary>
		/// <param name="dwFlags"></param>
		/// <param name="lpSource"></param>
		/// <param name="dwMessageId"></param>
		/// <param name="dwLanguageId"></param>
		/// <param name="lpBuffer"></param>
		/// <param name="nSize"></param>
		/// <param name="Arguments"></param>
		/// <returns></returns>
		[DllImport("Kernel32.dll", SetLastError=true, CharSet=CharSet.Unicode)]
		private static extern int FormatMessage(
			int dwFlags,
			IntPtr lpSource,
			int dwMessageId,
			int dwLanguageId,
			System.Text.StringBuilder lpBuffer,
			int nSize,
			IntPtr Arguments
			);
		#endregion

		#region Windows API Support
		#region Internal Class SafeFindHandle

		/// <summary>
		/// FindFirstFile と FindNextFile を使用するクラスのインスタンスはこのクラスから派生してください。
		/// </summary>
		/// <remarks>
		/// http://www.pinvoke.net/default.aspx/Klasses.SafeFindHandle
		/// http://www.pinvoke.net/default.aspx/kernel32.FindClose
		/// </remarks>
		private sealed class SafeFindHandle : SafeHandleZeroOrMinusOneIsInvalid {

			#region Windows API

			/// <summary>
			/// Releases a handle obtained from FindFirstFile; ReleaseHandle is its only caller.
			/// </summary>
			[DllImport("kernel32.dll")]
			[ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
			private static extern bool FindClose(IntPtr handle);
			#endregion

			#region Constance Definitions
			#endregion

			#region Constructor and Destructor

			/// <summary>
			/// Passing true to the base marks the handle as owned, so the SafeHandle machinery
			/// releases it through ReleaseHandle.
			/// </summary>
			[System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.LinkDemand, UnmanagedCode=true)]
			internal SafeFindHandle() : base(true) {
			}
			#endregion
			#region Member Variant Definitions
			#endregion

			#region Method
			/// <summary>
			/// SafeHandle calls this once, on Dispose or finalization, only for a handle that is
			/// neither 0 nor -1; the return value reports whether FindClose succeeded.
			/// </summary>
			protected override bool ReleaseHandle() {
				return FindClose(handle);
			}
			#endregion
		}
		#endregion
		#endregion
		#endregion

		#region Internal Class System.IO.FileInfo

		/// <summary>
		/// ファイルハンドルをキャッシュしませんが、ディレクトリーを内部的にキャッシュします。
		/// </summary>
		/// <remarks>
		/// https://msdn.microsoft.com/ja-jp/library/system.io.fileinfo.aspx
		/// https://referencesource.microsoft.com/#mscorlib/system/io/fileinfo.cs	Microsoft Reference Source
		/// </remarks>
		[System.Serializable()]
		public class FileInfo {
			/// <summary>
			/// Unlike the other timestamps this is a public field, so it stays writable after
			/// construction.
			/// </summary>
			public System.DateTime LastWriteTimeUtc;
			/// <summary>
			/// ファイルやフォルダーの属性です。
			/// </summary>
			public System.IO.FileAttributes Attributes {
				// The get-only properties are set only in the internal constructor, so each
				// FileInfo is a fixed snapshot of one search entry.
				get;
			}
			/// <summary>
			/// ファイルやフォルダーが作成された時刻（ローカルタイム）
			/// </summary>
			/// <value></value>
			/// <returns></returns>
			/// <remarks></remarks>
			public System.DateTime CreationTime {
				// The local-time variants are converted from the stored UTC value on every read.
				get {
					return this.CreationTimeUtc.ToLocalTime();
				}
			}
			/// <summary>
			/// ファイルやフォルダーが作成された時刻（UTC）
			/// </summary>
			/// <value></value>
			/// <returns></returns>
			/// <remarks></remarks>
			public System.DateTime CreationTimeUtc {
				get;
			}
			/// <summary>
			/// ファイルやフォルダーがアクセスされた時刻（ローカルタイム）
			/// </summary>
			/// <value></value>
			/// <returns></returns>
			/// <remarks></remarks>
			public System.DateTime LastAccessTime {
				get {
					return this.LastAccessTimeUtc.ToLocalTime();
				}
			}
			/// <summary>
			/// ファイルやフォルダーがアクセスされた時刻（UTC）
			/// </summary>
			/// <value></value>
			/// <returns></returns>
			/// <remarks></remarks>
			public System.DateTime LastAccessTimeUtc {
				get;
			}
			/// <summary>
			/// ファイルやフォルダーが前回書き込みされた時刻（ローカルタイム）
			/// </summary>
			/// <value></value>
			/// <returns></returns>
			/// <remarks></remarks>
			public System.DateTime LastWriteTime {
				get {
					return this.LastWriteTimeUtc.ToLocalTime();
				}
			}
			/// <summary>
			/// ファイルサイズ（バイト単位）。フォルダーのサイズは 0。
			/// </summary>
			public long Size {
				// Combined from fileSizeHigh and fileSizeLow, so sizes above 4 GB are kept.
				get;
			}
			/// <summary>
			/// ファイル名の前にフォルダー名が付加されたファイル名です。
			/// </summary>
			public string FolderFileName {
				get;
			}
			/// <summary>
			/// フォルダー名
			/// </summary>
			public string FolderName {
				get;
			}
			/// <summary>
			/// ファイル名
			/// </summary>
			public string FileName {
				get;
			}
			/// <summary>
			/// true ならファイル、false ならフォルダーです。
			/// </summary>
			public bool IsFile {
				get {
					// IsFile and IsFolder are always opposites, both read from the Directory
					// attribute bit.
					return !Attributes.HasFlag(System.IO.FileAttributes.Directory);
				}
			}
			/// <summary>
			/// true ならフォルダー、false ならファイルです。
			/// </summary>
			public bool IsFolder {
				get {
					return Attributes.HasFlag(System.IO.FileAttributes.Directory);
				}
			}

			/// <summary>
			/// Returns the full path so a FileInfo prints as its folder plus name.
			/// </summary>
			public override string ToString() {
				return this.FolderFileName;
			}

			/// <summary>
			/// フォルダー列挙で取得されるファイルやフォルダーのファイル情報を返すコンストラクタです。
			/// </summary>
			/// <param name="dir"></param>
			/// <param name="findData"></param>
			/// <remarks></remarks>
			internal FileInfo(string dir, WIN32_FIND_DATA findData) {
				// findData arrives by value, so the yielded object keeps its values even after the
				// caller's next FindNextFile overwrites its own struct.
				this.Attributes = findData.fileAttributes;

				// Each timestamp is rebuilt from its high and low halves and read as UTC.
				this.CreationTimeUtc = ConvertDateTime(findData.creationTime_highDateTime, findData.creationTime_lowDateTime);
				this.LastAccessTimeUtc = ConvertDateTime(findData.lastAccessTime_highDateTime, findData.lastAccessTime_lowDateTime);
				this.LastWriteTimeUtc = ConvertDateTime(findData.lastWriteTime_highDateTime, findData.lastWriteTime_lowDateTime);

				this.Size = CombineHighLow(findData.fileSizeHigh, findData.fileSizeLow);
				// FolderFileName is built from the folder passed by the enumerator, not from
				// anything in findData, so it is relative whenever that folder is relative.
				this.FolderFileName = Path.Combine(new string[] { dir, findData.fileName });
				this.FolderName = dir;
				this.FileName = findData.fileName;
			}
			/// <summary>
			/// ２個の32ビット整数を１個の64ビット整数に統合します。
			/// </summary>
			/// <param name="high"></param>
			/// <param name="low"></param>
			/// <returns></returns>
			/// <remarks></remarks>
			private static long CombineHighLow(uint high, uint low) {
				// Casting high to long before the shift keeps its bits; low is a uint, so it
				// widens without sign extension. Example: high 1 and low 5 give 4294967296 + 5 =
				// 4294967301.
				return ((long)high << 32 | low);
			}
			/// <summary>
			/// ファイル時間構造体（UTC）を DateTime 型に変換します。
			/// </summary>
			/// <param name="high"></param>
			/// <param name="low"></param>
			/// <returns></returns>
			/// <remarks></remarks>
			private static System.DateTime ConvertDateTime(uint high, uint low) {
				// FromFileTimeUtc reads the value as 100-nanosecond ticks since 1601-01-01 UTC, so
				// an all-zero time becomes that date and a value beyond the DateTime range throws.
				return System.DateTime.FromFileTimeUtc(CombineHighLow(high, low));
			}
		}
		#endregion

		#region Method
		#region Static Method

		/// <summary>
		/// フォルダーを 1 つ作成します。既に存在する場合は IOException、その他の失敗は Win32Exception を投げます。
		/// </summary>
		public static void CreateFolderExclusive(string path) {
			// CreateDirectory fails when the folder already exists, so when two callers race for
			// the same name only one succeeds.
			if (!CreateDirectory(path, IntPtr.Zero)) {
				// The error code is read at once, before any other call can overwrite the thread's
				// last-error value.
				var errorNumber = Marshal.GetLastWin32Error();
				// 0xB7 (183) は ERROR_ALREADY_EXISTS
				if (errorNumber == 0xB7) {
					// Only the already-exists case becomes an IOException;
					// CreateFolderExclusiveAddSerialNumber relies on this to move on to the next
					// number.
					throw new System.IO.IOException("フォルダーの作成に失敗しました。指定されたフォルダーは存在します。 " + path);
				}
				// Win32Exception does not derive from IOException, so any other failure ends the
				// serial-number loop instead of being retried.
				throw new System.ComponentModel.Win32Exception(errorNumber);
			}
		}

		/// <summary>
		/// フォルダーを 1 つ作成します。作成されたフォルダーは終端に ~0000000 のように 7 桁の連番が付与されます。
		/// </summary>
		/// <returns>作成したフォルダー名</returns>
		public static string CreateFolderExclusiveAddSerialNumber(string path) {
			// The limit is 2147483647 / 2048 = 1048575, which still fits in the seven digits of
			// the D7 format.
			const int MAX_SERIAL_NUMBER = int.MaxValue >> 11; // 1,048,575 (1M)
			for (int serialNumber = 0; serialNumber <= MAX_SERIAL_NUMBER; serialNumber++) {
				// Example: path "C:\work\out" and serial 12 give "C:\work\out~0000012".
				string result = string.Format("{0}~{1:D7}", path, serialNumber);
				try {
					// The first name that does not exist yet is created and returned, so each
					// caller gets a folder no one else holds.
					CreateFolderExclusive(result);
					return result;
				}
				catch (System.IO.IOException) {
				}
			}
			// Reached only after all 1048576 names from ~0000000 to ~1048575 already existed.
			throw new System.IO.IOException("連番付きフォルダーの作成に失敗しました。 " + path);
		}

		/// <summary>
		/// フォルダーを削除します。アクセス拒否状態も回避します。
		/// </summary>
		/// <param name="sourceFolderName">削除したいフォルダー名</param>
		public static void Delete(string sourceFolderName) {
			// The lambda stores each failure here, so the final message can name the last
			// exception.
			System.Exception lastException = null;
			// The lambda turns an exception into false, so Standard.Retry sees failure as a return
			// value instead of an exception.
			bool result = Standard.Retry(() => {
				try {
					// The true argument deletes the folder's files and subfolders as well.
					System.IO.Directory.Delete(sourceFolderName, true);
				}
				catch (Exception ex) {
					lastException = ex;
					return(false);
				}
				return(true);
			});
			if (result == false) {
				// The null-conditional operators keep the message buildable if lastException was
				// never set.
				throw(new Exception("フォルダーの削除リトライに失敗しました。 " + sourceFolderName + " (" + lastException?.GetType().FullName + ": " + lastException?.Message + ")"));
			}
		}

		/// <summary>
		/// <para>指定されたフォルダー名のフォルダーを削除し、削除したフォルダーをごみ箱に捨てます。</para>
		/// <para>エラー発生時は ShFileOperation が 0 以外の値を返します。ファイルがオープンされていたりフォルダー内に削除できないファイルがあるなど標準的な処理で失敗する処理は無視される点が VB と異なる挙動です。</para>
		/// </summary>
		/// <param name="handle"></param>
		/// <param name="sourceFolderName"></param>
		/// <param name="allowUndo"></param>
		/// <exception cref="Exception">Windows API エラー</exception>
		public static void Remove(IntPtr handle, string sourceFolderName, bool allowUndo = true) {
			// These flags turn off progress, confirmation and error dialogs, so the call runs
			// without user interaction.
			var flag = FOFlags.FOF_SILENT | FOFlags.FOF_NOCONFIRMATION | FOFlags.FOF_NOCONFIRMMKDIR | FOFlags.FOF_NOERRORUI;
			if (allowUndo) {
				// FOF_ALLOWUNDO is what sends the folder to the recycle bin; without it the
				// deletion is permanent.
				flag |= FOFlags.FOF_ALLOWUNDO;
			}
			// pFrom is a list of names that SHFileOperation expects to end in two null characters;
			// marshalling adds one and the appended "\0" supplies the second.
			var shFileOperation = new SHFILEOPSTRUCT {
				hwnd = handle,
				wFunc = FOFunc.FO_DELETE,
				pFrom = sourceFolderName + "\0",
				pTo = null,
				fFlags = flag,
				fAnyOperationsAborted = false,
				hNameMappings = IntPtr.Zero,
				lpszProgressTitle = "Remove Folder"
			};
			// Any nonzero return counts as failure; the specific code is not included in the
			// exception.
			if (SHFileOperation(ref shFileOperation) != 0) {
				throw (new global::System.Exception("Windows API SHFileOperation でエラーが発生しました。指定されたファイルやフォルダーが存在しない。指定されたファイルやフォルダーに対するアクセス権が無い。指定されたフォルダーをカレントフォルダーにしているプロセスが存在する。指定されたファイルをオープンしているプロセスが存在する。などが考えられます。 " + sourceFolderName));
			}
		}
		/// <summary>
		/// 指定されたフォルダー名のフォルダーを削除し、削除したフォルダーをごみ箱に捨てます。
		/// </summary>
		/// <param name="sourceFileName"></param>
		/// <param name="allowUndo"></param>
		/// <returns></returns>
		/// <exception cref="Exception"></exception>
		public static void Remove(string sourceFileName, bool allowUndo = true) {
			// IntPtr.Zero means the operation has no owner window.
			Remove(System.IntPtr.Zero, sourceFileName, allowUndo);
		}

		/// <summary>
		/// 指定されたユーザーまたはグループにフォルダーのアクセス権を追加します。サブフォルダーまたはファイルにも同じアクセス権を追加します。アクセス権を拒否モードで設定している場合は「無し」とみなし、明示的に追加します。
		/// 該当ユーザーまたはグループが不明な場合は 例外が発生することがありますが無視しています。
		/// </summary>
		/// <param name="userOrGroup"></param>
		/// <param name="rights"></param>
		/// <param name="folderName"></param>
		/// <exception cref="PlatformNotSupportedException">NET Core</exception>
		public static void AddRightsToAccessControl(string userOrGroup, global::System.Security.AccessControl.FileSystemRights rights, string folderName) {
			//	参考：https://stackoverflow.com/questions/23340970/adding-modifying-acl-of-a-folder-recursively-using-c-sharp

			global::System.Security.AccessControl.FileSystemAccessRule folderAccessRule = new global::System.Security.AccessControl.FileSystemAccessRule(
				userOrGroup,
				rights,
				global::System.Security.AccessControl.InheritanceFlags.ContainerInherit | global::System.Security.AccessControl.InheritanceFlags.ObjectInherit,
				global::System.Security.AccessControl.PropagationFlags.None,
				global::System.Security.AccessControl.AccessControlType.Allow
				);

			// Applied to the root folder and then to every subfolder, so each folder's ACL is
			// checked and changed on its own.
			Action<string>	method = (_folderName) => {
				System.Security.AccessControl.DirectorySecurity sec = null;
				// A folder that no longer exists is skipped without an error.
				if (System.IO.Directory.Exists(_folderName)) {
					sec = System.IO.Directory.GetAccessControl(_folderName);
				}
				else {
					return;
				}
				var existanceOfUserOrGroup = false;
				var existanceOfFullControl = false;
				// Account names are compared ignoring case. The loop stops at the first allow rule for
				// the account that already holds every requested right bit. A rule whose identity
				// cannot be read as an NTAccount is skipped.
				foreach (global::System.Security.AccessControl.FileSystemAccessRule rule in sec.GetAccessRules(true, true, typeof(global::System.Security.Principal.NTAccount))) {
					try {
						if (((global::System.Security.Principal.NTAccount)rule.IdentityReference).Value.ToLower() == userOrGroup.ToLower()) {
							existanceOfUserOrGroup = true;
							// A rule counts only if it is an allow rule holding every requested
							// bit; a rule with only some of the bits leaves existanceOfFullControl
							// false.
							if (rule.AccessControlType == global::System.Security.AccessControl.AccessControlType.Allow && (rule.FileSystemRights & rights) == rights) {
								existanceOfFullControl = true;
								break;
							}
						}
					}
					catch {
					}
				}
				// processing stays false when the account already has all the rights, so
				// SetAccessControl is called only when the ACL actually changed.
				var processing = false;
				// If the account has rules lacking some bits, AddAccessRule merges this rule into
				// its allow rules, so rights already granted are kept. If it has no rules,
				// AddAccessRule adds one.
				if (existanceOfUserOrGroup) {
					if (existanceOfFullControl == false) {
						sec?.AddAccessRule(folderAccessRule);
						processing = true;
					}
				}
				else {
					sec?.AddAccessRule(folderAccessRule);
					processing = true;
				}
				if (processing) {
					if (sec != null) {
						// The changed ACL is written back to the same folder it was read from.
						System.IO.Directory.SetAccessControl(_folderName, sec);
					}
				}
			};
			// If the root folder does not exist, nothing is changed and no exception is thrown.
			if (System.IO.Directory.Exists(folderName)) {
				method(folderName);
				// Subfolders are walked with AllDirectories, so the whole tree below folderName is
				// covered.
				foreach (var directory in System.IO.Directory.EnumerateDirectories(folderName, "*", System.IO.SearchOption.AllDirectories)) {
					method(directory);
				}
				foreach (var file in System.IO.Directory.EnumerateFiles(folderName, "*", System.IO.SearchOption.AllDirectories)) {
					// Files are passed on to File.AddRightsToAccessControl with the same account
					// and rights.
					File.AddRightsToAccessControl(userOrGroup, rights, file);
				}
			}
		}
		#endregion

		#region Local Method

		/// <summary>
		/// Matches one regex metacharacter at a time so searchPatternStringToRegex can put a
		/// backslash in front of it.
		/// </summary>
		private static readonly System.Text.RegularExpressions.Regex	mReEscape = new System.Text.RegularExpressions.Regex(@"([\.\$\^\{\[\(\|\)\*\+\?\\])");
		/// <summary>
		/// Matches a bare drive such as "C:" or "d:", which glob paths keep as a literal starting
		/// folder.
		/// </summary>
		private static readonly System.Text.RegularExpressions.Regex	mReDriveLetter = new System.Text.RegularExpressions.Regex(@"^(?i)[A-Z]:$");
		/// <summary>
		/// Matches exactly "." or ".."; glob paths join these segments literally instead of
		/// searching for them.
		/// </summary>
		private static readonly System.Text.RegularExpressions.Regex	mReDotToken = new System.Text.RegularExpressions.Regex(@"^\.{1,2}$");
		#endregion

		#region Static Method
		/// <summary>
		/// System.IO.Directory.GetFiles や System.IO.Directory.EnumerateFiles のパターン文字列を
		/// System.Text.RegularExpressions.Regex で使用可能な正規表現に変換する処理を行います。
		/// </summary>
		/// <param name="pattern"></param>
		/// <returns></returns>
		/// <remarks></remarks>
		private static System.Text.RegularExpressions.Regex	searchPatternStringToRegex(string pattern) {
			// Example: "*.txt" is escaped to "\*\.txt", then "\*" becomes ".*", giving
			// "^(?i).*\.txt$"; "a?b" becomes "^(?i)a.b$". The anchors force a whole-name,
			// case-insensitive match.
			return (new System.Text.RegularExpressions.Regex("^(?i)" + mReEscape.Replace(pattern, @"\$1").Replace(@"\*", ".*").Replace(@"\?", ".") + "$"));
		}
		/// <summary>
		/// ファイル列挙とフォルダー列挙を速く行うフォルダー列挙処理です。
		/// </summary>
		/// <param name="path">列挙対象のディレクトリーを指定します。パスの後に「探し文字列」を指定して列挙するファイルを指定できます。例えば「"c:\*.txt"」と指定すると拡張子「.txt」のファイルが列挙されます。searchPattern で指定したファイル名のみ対象にできます。ワイルドカード、".." もサポートしています。</param>
		/// <param name="searchPattern">列挙対象のファイル名を指定します。path 引数に指定したディレクトリーを正規表現を用いて検索し、一致したフルパスファイル名を返します。"*"(「0 文字以上」)と "?"(「任意の 1 文字」)のワイルドカードを使用できます。空文字、null、空白は "*" に置き換えられます。</param>
		/// <param name="searchOption">TopDirectoryOnly、AllDirectories、TargetFile、TargetFolder、IgnoreErrors などを指定することができます。IgnoreErrors を指定すると、ディレクトリーが存在しない時などの標準的な処理を例外とみなさずに無視して継続するようになる点が標準処理と異なります。enableMultiSearchPatterns を指定すると列挙対象のファイル名を複数指定できます。;(セミコロン) で searchPatterns を分割し、１個以上の正規表現を設定できます。ファイル名を指定せずフォルダー名だけ指定した場合は、最後の「\」がある所で自動的にファイル名とフォルダー名を分離してファイル・フォルダーを列挙します。</param>
		/// <param name="cancel"></param>
		/// <returns></returns>
		/// <exception cref="Exception">Windows API エラー</exception>
		public static System.Collections.Generic.IEnumerable<FileInfo>	EnumerateFileInfos(string path, string searchPattern, SearchOption searchOption = SearchOption.TargetFile, Cancel cancel = null) {
			// A fresh Cancel stands in for a missing one so later checks need no null test, and
			// the same object is passed down to every recursive call.
			if (cancel == null) {
				cancel = new Cancel();
			}
			// As an iterator, this body runs only when enumeration starts, and a request already
			// made ends it before any handle is opened.
			if (cancel.Request) {
				yield break;
			}
			WIN32_FIND_DATA	findData;
			findData = new WIN32_FIND_DATA();
			// The search always asks for every entry with "*"; name filtering happens afterwards
			// with the regexes. The using block closes the handle when enumeration ends or is
			// abandoned early, since disposing the iterator runs it.
			using (var safeFileHandle = FindFirstFile(Path.Combine(new string[] { path, "*" }), ref findData)) {
				bool	targetIsFile = searchOption.HasFlag(SearchOption.TargetFile);
				bool	targetIsFolder = searchOption.HasFlag(SearchOption.TargetFolder);
				bool	searchAllDirectories = searchOption.HasFlag(SearchOption.AllFolders);
				bool	enableMultiSearchPatterns = searchOption.HasFlag(SearchOption.EnableMultiPattern);
				bool	ignoreErrors = searchOption.HasFlag(SearchOption.IgnoreErrors);

				// When neither TargetFile nor TargetFolder is set, files are listed.
				if (targetIsFile == false && targetIsFolder == false) {	// 指定がなければファイルのみ列挙します。
					targetIsFile = true;
				}

				// A null, empty or blank pattern matches every name.
				if (string.IsNullOrWhiteSpace(searchPattern)) {
					searchPattern = "*";
				}
				var	patterns = new System.Collections.Generic.List<System.Text.RegularExpressions.Regex>();
				if (enableMultiSearchPatterns) {
					// Example: "*.txt ; *.log;" splits into "*.txt", "*.log" and an empty piece,
					// and the empty piece is dropped.
					foreach (string pattern in System.Text.RegularExpressions.Regex.Split(searchPattern, @"\s*;\s*")) {
						if (string.IsNullOrEmpty(pattern) == false) {
							patterns.Add(searchPatternStringToRegex(pattern));
						}
					}
				}
				else {
					// Without EnableMultiPattern a semicolon is just an ordinary character in the
					// pattern.
					patterns.Add(searchPatternStringToRegex(searchPattern));
				}
				// A do-while is used because FindFirstFile has already loaded the first entry into
				// findData.
				do {
					// An invalid handle is caught on the first pass; with IgnoreErrors, a missing
					// or unreadable folder simply yields nothing.
					if (safeFileHandle.IsInvalid) {
						if (ignoreErrors == false) {
							// The error is read before any other API call can replace it.
							var win32Error = Marshal.GetLastWin32Error();
							var sb = new System.Text.StringBuilder(255);
							// Fills sb with the system's text for the error code, in the default
							// language.
							FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM, IntPtr.Zero, win32Error, 0, sb, sb.Capacity, IntPtr.Zero);
							throw new Exception(sb.ToString());
						}
						break;
					}
					// Checked before each entry, so a request stops enumeration at the next entry.
					if (cancel.Request) {
						break;
					}
					// Folders go through this branch even when only files are wanted, because they
					// may still need to be searched.
					if (findData.fileAttributes.HasFlag(System.IO.FileAttributes.Directory)) {
						// フォルダーの場合は除外処理が必要です。
						if (findData.fileName != "." && findData.fileName != "..") {
							// A folder matching several patterns is yielded once, since the loop
							// breaks at the first match.
							if (targetIsFolder) {
								foreach (var pattern in patterns) {
									if (pattern.IsMatch(findData.fileName)) {
										yield return new FileInfo(path, findData);
										break;
									}
								}
							}
							// Subfolders are descended into whether or not their own names match
							// the pattern.
							if (searchAllDirectories) {
								// Each nesting level keeps its own find handle open while the
								// deeper level runs.
								foreach (var info in EnumerateFileInfos(Path.Combine(new string[] { path, findData.fileName }), searchPattern, searchOption, cancel)) {
									// Checked again per item so a request made while a deep level
									// is running stops every outer level too.
									if (cancel.Request) {
										yield break;
									}
									yield return info;
								}
							}
						}
					}
					else {
						// A file matching several patterns is also yielded only once.
						if (targetIsFile) {
							foreach (var pattern in patterns) {
								if (pattern.IsMatch(findData.fileName)) {
									yield return new FileInfo(path, findData);
									break;
								}
							}
						}
					}
				}
				while (FindNextFile(safeFileHandle, ref findData));
			}
		}
		/// <summary>
		/// ファイル列挙とフォルダー列挙を速く行うフォルダー列挙処理です。
		/// </summary>
		/// <param name="path">列挙対象のディレクトリーを指定します。パスの後に「探し文字列」を指定して列挙するファイルを指定できます。例えば「"c:\*.txt"」と指定すると拡張子「.txt」のファイルが列挙されます。searchPattern で指定したファイル名のみ対象にできます。ワイルドカード、".." もサポートしています。</param>
		/// <param name="searchOption">TopDirectoryOnly、AllDirectories、TargetFile、TargetFolder、IgnoreErrors などを指定することができます。IgnoreErrors を指定すると、ディレクトリーが存在しない時などの標準的な処理を例外とみなさずに無視して継続するようになる点が標準処理と異なります。enableMultiSearchPatterns を指定すると列挙対象のファイル名を複数指定できます。;(セミコロン) で searchPatterns を分割し、１個以上の正規表現を設定できます。ファイル名を指定せずフォルダー名だけ指定した場合は、最後の「\」がある所で自動的にファイル名とフォルダー名を分離してファイル・フォルダーを列挙します。</param>
		/// <param name="cancel"></param>
		/// <returns></returns>
		/// <exception cref="Exception">Windows API エラー</exception>
		public static System.Collections.Generic.IEnumerable<FileInfo>	EnumerateFileInfos(string path, SearchOption searchOption = SearchOption.TargetFile, Cancel cancel = null) {
			// Example: "C:\data\*.txt" is not an existing folder, so it is split into dir
			// "C:\data" and filter "*.txt"; an existing folder or a blank path is used as is with
			// "*".
			var	dir = path;
			var	filter = "*";
			if ((global::System.IO.Directory.Exists(path) == false) && string.IsNullOrWhiteSpace(path) == false) {
				dir = System.IO.Path.GetDirectoryName(path);
				filter = System.IO.Path.GetFileName(path);
			}
			// The path without its final segment is not checked here, so a missing folder surfaces
			// in EnumerateFileInfos, which throws unless IgnoreErrors is set.
			return(EnumerateFileInfos(dir, filter, searchOption, cancel));
		}
		/// <summary>
		/// ファイル列挙とフォルダー列挙を速く行うフォルダー列挙処理です。
		/// </summary>
		/// <param name="paths">IEnumerable string</param>
		/// <param name="searchOption">TopDirectoryOnly、AllDirectories、TargetFile、TargetFolder、IgnoreErrors などを指定することができます。IgnoreErrors を指定すると、ディレクトリーが存在しない時などの標準的な処理を例外とみなさずに無視して継続するようになる点が標準処理と異なります。enableMultiSearchPatterns を指定すると列挙対象のファイル名を複数指定できます。;(セミコロン) で searchPatterns を分割し、１個以上の正規表現を設定できます。ファイル名を指定せずフォルダー名だけ指定した場合は、最後の「\」がある所で自動的にファイル名とフォルダー名を分離してファイル・フォルダーを列挙します。</param>
		/// <param name="cancel"></param>
		/// <returns></returns>
		/// <exception cref="Exception">Windows API エラー</exception>
		public static System.Collections.Generic.IEnumerable<FileInfo>	EnumerateFileInfos(System.Collections.Generic.IEnumerable<string> paths, SearchOption searchOption = SearchOption.TargetFile, Cancel cancel = null) {
			// Paths are enumerated one after another and lazily; a later path is not touched until
			// the earlier ones are exhausted.
			foreach (var path in paths) {
				foreach (var fileInfo in EnumerateFileInfos(path, searchOption, cancel)) {
					yield return fileInfo;
				}
			}
		}
		/// <summary>
		/// ファイル列挙とフォルダー列挙を速く行うフォルダー列挙処理です。
		/// </summary>
		/// <param name="path">列挙対象のディレクトリーを指定します。パスの後に「探し文字列」を指定して列挙するファイルを指定できます。例えば「"c:\*.txt"」と指定すると拡張子「.txt」のファイルが列挙されます。searchPattern で指定したファイル名のみ対象にできます。ワイルドカード、".." もサポートしています。</param>
		/// <param name="searchPattern">列挙対象のファイル名を指定します。path 引数に指定したディレクトリーを正規表現を用いて検索し、一致したフルパスファイル名を返します。"*"(「0 文字以上」)と "?"(「任意の 1 文字」)のワイルドカードを使用できます。空文字、null、空白は "*" に置き換えられます。</param>
		/// <param name="searchOption">TopDirectoryOnly、AllDirectories、TargetFile、TargetFolder、IgnoreErrors などを指定することができます。IgnoreErrors を指定すると、ディレクトリーが存在しない時などの標準的な処理を例外とみなさずに無視して継続するようになる点が標準処理と異なります。enableMultiSearchPatterns を指定すると列挙対象のファイル名を複数指定できます。;(セミコロン) で searchPatterns を分割し、１個以上の正規表現を設定できます。ファイル名を指定せずフォルダー名だけ指定した場合は、最後の「\」がある所で自動的にファイル名とフォルダー名を分離してファイル・フォルダーを列挙します。</param>
		/// <param name="cancel"></param>
		/// <returns></returns>
		/// <exception cref="Exception">Windows API エラー</exception>
		public static System.Collections.Generic.IEnumerable<FileInfo>	GetFileInfos(string path, string searchPattern, SearchOption searchOption = SearchOption.TargetFile, Cancel cancel = null) {
			// Same as EnumerateFileInfos with a separate search pattern.
			return(EnumerateFileInfos(path, searchPattern, searchOption, cancel));
		}
		/// <summary>
		/// ファイル列挙とフォルダー列挙を速く行うフォルダー列挙処理です。
		/// </summary>
		/// <param name="path">列挙対象のディレクトリーを指定します。パスの後に「探し文字列」を指定して列挙するファイルを指定できます。例えば「"c:\*.txt"」と指定すると拡張子「.txt」のファイルが列挙されます。searchPattern で指定したファイル名のみ対象にできます。ワイルドカード、".." もサポートしています。</param>
		/// <param name="searchOption">TopDirectoryOnly、AllDirectories、TargetFile、TargetFolder、IgnoreErrors などを指定することができます。IgnoreErrors を指定すると、ディレクトリーが存在しない時などの標準的な処理を例外とみなさずに無視して継続するようになる点が標準処理と異なります。enableMultiSearchPatterns を指定すると列挙対象のファイル名を複数指定できます。;(セミコロン) で searchPatterns を分割し、１個以上の正規表現を設定できます。ファイル名を指定せずフォルダー名だけ指定した場合は、最後の「\」がある所で自動的にファイル名とフォルダー名を分離してファイル・フォルダーを列挙します。</param>
		/// <param name="cancel"></param>
		/// <returns></returns>
		/// <exception cref="Exception">Windows API エラー</exception>
		public static System.Collections.Generic.IEnumerable<FileInfo>	GetFileInfos(string path, SearchOption searchOption = SearchOption.TargetFile, Cancel cancel = null) {
			// Same as EnumerateFileInfos with one combined path, split on its last segment.
			return(EnumerateFileInfos(path, searchOption, cancel));
		}
		/// <summary>
		/// ファイル列挙とフォルダー列挙を速く行うフォルダー列挙処理です。
		/// </summary>
		/// <param name="paths">IEnumerable string</param>
		/// <param name="searchOption">TopDirectoryOnly、AllDirectories、TargetFile、TargetFolder、IgnoreErrors などを指定することができます。IgnoreErrors を指定すると、ディレクトリーが存在しない時などの標準的な処理を例外とみなさずに無視して継続するようになる点が標準処理と異なります。enableMultiSearchPatterns を指定すると列挙対象のファイル名を複数指定できます。;(セミコロン) で searchPatterns を分割し、１個以上の正規表現を設定できます。ファイル名を指定せずフォルダー名だけ指定した場合は、最後の「\」がある所で自動的にファイル名とフォルダー名を分離してファイル・フォルダーを列挙します。</param>
		/// <param name="cancel"></param>
		/// <returns></returns>
		/// <exception cref="Exception">Windows API エラー</exception>
		public static System.Collections.Generic.IEnumerable<FileInfo>	GetFileInfos(System.Collections.Generic.IEnumerable<string> paths, SearchOption searchOption = SearchOption.TargetFile, Cancel cancel = null) {
			// Repeats the multi-path EnumerateFileInfos loop instead of calling it, with the same
			// behaviour.
			foreach (var path in paths) {
				foreach (var fileInfo in EnumerateFileInfos(path, searchOption, cancel)) {
					yield return fileInfo;
				}
			}
		}
		#endregion

		#region Static Method
		/// <summary>
		/// <see cref="System.IO.Directory.EnumerateFiles(string, string, System.IO.SearchOption)"/> の機能拡張版メソッド。
		/// <para>指定フォルダーからファイル名を取得し、フルパス付きファイル名を return (yield) します。</para>
		/// <pare/>
		/// <para>キャンセル可能。</para>
		/// </summary>
		/// <param name="path"></param>
		/// <param name="searchPattern"></param>
		/// <param name="searchOption"></param>
		/// <param name="cancel"></param>
		/// <returns></returns>
		public static System.Collections.Generic.IEnumerable<string> EnumerateFiles(string path, string searchPattern, System.IO.SearchOption searchOption = System.IO.SearchOption.TopDirectoryOnly, Cancel cancel = null) {
			// Missing cancel is replaced so the loop below can test Request without a null check.
			if (cancel == null) {
				cancel = new Cancel();
			}
			// By default names are returned exactly as System.IO.Directory.EnumerateFiles produces
			// them.
			System.Func<string, string>	returnFileNameMethod = (fileName) => { return(fileName); };
			// A blank path means the current folder; the results then start with ".\" or "./", and
			// the two characters are cut off so names come back relative, for example ".\a.txt"
			// becoming "a.txt".
			if (string.IsNullOrWhiteSpace(path)) {
				path = ".";
				returnFileNameMethod = (fileName) => {
					return(fileName.Substring(2));	// 最初の２文字は ./ や .\ なので除去する
				};
			}
			// Pattern matching here follows System.IO.Directory.EnumerateFiles rules, not the
			// regex conversion used by EnumerateFileInfos.
			foreach (var fileName in System.IO.Directory.EnumerateFiles(path, searchPattern, searchOption)) {
				// Checked before each name is yielded, so a request ends the loop without
				// returning the pending name.
				if (cancel.Request) {
					break;
				}
				yield return(returnFileNameMethod(fileName));
			}
		}
		/// <summary>
		/// <see cref="System.IO.Directory.EnumerateFiles(string, string, System.IO.SearchOption)"/> の機能拡張版メソッド。
		/// <para>指定フォルダーからファイル名を取得し、フルパス付きファイル名を return (yield) します。</para>
		/// <pare/>
		/// <para>キャンセル可能。</para>
		/// </summary>
		/// <param name="path"></param>
		/// <param name="searchOption"></param>
		/// <param name="cancel"></param>
		/// <returns></returns>
		public static System.Collections.Generic.IEnumerable<string> EnumerateFiles(string path, System.IO.SearchOption searchOption = System.IO.SearchOption.TopDirectoryOnly, Cancel cancel = null) {
			// Splits a path that is not an existing folder into folder and file pattern, the same
			// way as the EnumerateFileInfos overload.
			var	dir = path;
			var	filter = "*";
			if ((global::System.IO.Directory.Exists(path) == false) && string.IsNullOrWhiteSpace(path) == false) {
				dir = System.IO.Path.GetDirectoryName(path);
				filter = System.IO.Path.GetFileName(path);
			}
			return(EnumerateFiles(dir, filter, searchOption, cancel));
		}
		/// <summary>
		/// <para><see cref="System.IO.Directory.EnumerateFiles(string, string, System.IO.SearchOption)"/> の機能拡張版メソッド。</para>
		/// <pare/>
		/// <para>paths に指定された1個以上のフォルダーからファイル列挙を後行い、フルパス付きファイル名を return (yield) します。</para>
		/// <pare/>
		/// <para>キャンセル可能。</para>
		/// </summary>
		/// <param name="paths"></param>
		/// <param name="searchOption"></param>
		/// <param name="cancel"></param>
		/// <returns></returns>
		public static System.Collections.Generic.IEnumerable<string> EnumerateFiles(System.Collections.Generic.IEnumerable<string> paths, System.IO.SearchOption searchOption = System.IO.SearchOption.TopDirectoryOnly, Cancel cancel = null) {
			// Each path is split and enumerated on its own, and the results are concatenated
			// lazily.
			foreach (var path in paths) {
				foreach (var fileName in EnumerateFiles(path, searchOption, cancel)) {
					yield return(fileName);
				}
			}
		}
		/// <summary>
		/// <para><see cref="System.IO.Directory.EnumerateFiles(string, string, System.IO.SearchOption)"/> の機能を借用し、キャンセル可能にさせたメソッド。</para>
		/// </summary>
		/// <param name="path"></param>
		/// <param name="searchPattern"></param>
		/// <param name="searchOption"></param>
		/// <param name="cancel"></param>
		/// <returns></returns>
		public static System.Collections.Generic.IEnumerable<string> GetFiles(string path, string searchPattern, System.IO.SearchOption searchOption = System.IO.SearchOption.TopDirectoryOnly, Cancel cancel = null) {
			// Pass-through to EnumerateFiles with the same arguments.
			return(EnumerateFiles(path, searchPattern, searchOption, cancel));
		}
		/// <summary>
		/// <para><see cref="System.IO.Directory.EnumerateFiles(string, string, System.IO.SearchOption)"/> の機能を借用し、キャンセル可能にさせたメソッド。</para>
		/// </summary>
		/// <param name="path"></param>
		/// <param name="searchOption"></param>
		/// <param name="cancel"></param>
		/// <returns></returns>
		public static System.Collections.Generic.IEnumerable<string> GetFiles(string path, System.IO.SearchOption searchOption = System.IO.SearchOption.TopDirectoryOnly, Cancel cancel = null) {
			// Pass-through to the EnumerateFiles overload that splits the path.
			return(EnumerateFiles(path, searchOption, cancel));
		}
		/// <summary>
		/// <para><see cref="System.IO.Directory.EnumerateFiles(string, string, System.IO.SearchOption)"/> の機能を借用し、キャンセル可能にさせたメソッド。</para>
		/// </summary>
		/// <param name="paths"></param>
		/// <param name="searchOption"></param>
		/// <param name="cancel"></param>
		/// <returns></returns>
		public static System.Collections.Generic.IEnumerable<string> GetFiles(System.Collections.Generic.IEnumerable<string> paths, System.IO.SearchOption searchOption = System.IO.SearchOption.TopDirectoryOnly, Cancel cancel = null) {
			// Pass-through to the multi-path EnumerateFiles.
			return(EnumerateFiles(paths, searchOption, cancel));
		}
		/// <summary>
		/// パスの各階層のワイルドカード（"*"、"?"、"**" はサブフォルダーも対象）を展開し、条件に一致するファイルの FileInfo を列挙します。
		/// </summary>
		public static IEnumerable<FileInfo> EnumerateGlobFileInfos(string path, string searchPattern, SearchOption searchOption = SearchOption.TargetFile, Cancel cancel = null) {
			// With an empty path or one the wildcard check rejects, the path is used as a single
			// folder with no expansion.
			if (string.IsNullOrEmpty(path) || !Path.FileNameContainsWildcardChar(path)) {
				foreach (var info in EnumerateFileInfos(path, searchPattern, searchOption, cancel)) {
					yield return info;
				}
				yield break;
			}
			// The leading backslashes are lost in the split below, so whether the path is UNC is
			// recorded first.
			bool isUnc = path.StartsWith(@"\\");
			// Both separators are accepted and empty pieces are dropped; for example
			// "\\srv\share\a*\**" becomes "srv", "share", "a*", "**".
			var segments = new List<string>(path.Split('\\', '/'));
			segments.RemoveAll(string.IsNullOrEmpty);

			// 末尾が ** の場合はサブフォルダーも対象にする
			if (segments[segments.Count - 1] == "**") {
				// A trailing "**" makes the final search also cover every subfolder of each
				// expanded folder.
				searchOption |= SearchOption.AllFolders;
			}

			string startFolder = "";
			int startIndex = 0;
			// A leading ".", ".." or drive such as "C:" is kept literally as the starting folder
			// instead of being searched for.
			if (mReDotToken.IsMatch(segments[0]) || mReDriveLetter.IsMatch(segments[0])) {
				startFolder = segments[0];
				startIndex = 1;
			}
			else if (path.StartsWith("/")) {
				// Unix の絶対パスはルート直下の階層から始める
				startFolder = "/" + segments[0];
				startIndex = 1;
			}
			else if (isUnc) {
				// The "\\" prefix is restored and the server name is taken literally, not
				// searched.
				startFolder = @"\\" + segments[0];
				startIndex = 1;
				// When present, the share name is also taken literally, so expansion begins below
				// "\\server\share".
				if (1 < segments.Count) {
					startFolder = Path.Combine(startFolder, segments[1]);
					startIndex++;
				}
			}

			// Each folder produced by the segment expansion is searched with the caller's pattern
			// and options.
			foreach (var folderName in EnumerateGlobSegments(segments, startFolder, startIndex)) {
				foreach (var info in EnumerateFileInfos(folderName, searchPattern, searchOption, cancel)) {
					yield return info;
				}
			}
		}
		/// <summary>
		/// パスの階層を 1 つずつ展開してフォルダーを列挙します。
		/// </summary>
		private static IEnumerable<string> EnumerateGlobSegments(List<string> segments, string segment, int segmentIndex) {
			// 途中の階層はフォルダーのみ、読めないフォルダーは無視して検索する
			var folderOption = SearchOption.TargetFolder | SearchOption.IgnoreErrors;
			// "." と ".." はそのまま連結し、"**" は直後の階層をサブフォルダーまで検索する指示とする
			while (segmentIndex < segments.Count && (mReDotToken.IsMatch(segments[segmentIndex]) || segments[segmentIndex] == "**")) {
				// "**" sets AllFolders only for the search of the next real segment in this call;
				// the recursive calls start again from the plain folder options.
				if (segments[segmentIndex] == "**") {
					folderOption |= SearchOption.AllFolders;
				}
				else {
					// Dot segments are joined to the current folder without a search.
					segment = Path.Combine(segment, segments[segmentIndex]);
				}
				segmentIndex++;
			}
			// When no segments remain, the folder built so far is one of the final results.
			if (segments.Count <= segmentIndex) {
				yield return segment;
				yield break;
			}
			// Intermediate levels use a new Cancel, so a caller's cancellation only takes effect
			// in the final enumeration. Example: "C:\a\**\b*" searches C:\a and all its subfolders
			// for folders matching "b*".
			foreach (var folderInfo in EnumerateFileInfos(segment, segments[segmentIndex], folderOption, null)) {
				// Each matching folder's full path becomes the base for expanding the remaining
				// segments.
				foreach (var subFolderName in EnumerateGlobSegments(segments, folderInfo.FolderFileName, segmentIndex + 1)) {
					yield return subFolderName;
				}
			}
		}
		/// <summary>
		/// パスのワイルドカードを展開し、条件に一致するファイルの FileInfo を列挙します（パスの最後の部分を検索パターンとします）。
		/// </summary>
		public static IEnumerable<FileInfo> EnumerateGlobFileInfos(string path, SearchOption searchOption = SearchOption.TargetFile, Cancel cancel = null) {
			// Example: "C:\logs*\*.log" is not an existing folder, so dir "C:\logs*" is expanded
			// and "*.log" is used as the file pattern.
			var dir = path;
			var filter = "*";
			if ((global::System.IO.Directory.Exists(path) == false) && string.IsNullOrWhiteSpace(path) == false) {
				dir = System.IO.Path.GetDirectoryName(path);
				filter = System.IO.Path.GetFileName(path);
			}
			// The glob overload then handles any wildcards left in dir.
			return EnumerateGlobFileInfos(dir, filter, searchOption, cancel);
		}
		/// <summary>
		/// Same results as EnumerateGlobFileInfos, reduced to each entry's full path and still
		/// produced lazily.
		/// </summary>
		public static IEnumerable<string> EnumerateGlobFiles(string path, string searchPattern, SearchOption searchOption = SearchOption.TargetFile, Cancel cancel = null) {
			return EnumerateGlobFileInfos(path, searchPattern, searchOption, cancel).Select(fileInfo => fileInfo.FolderFileName);
		}
		#endregion

		#endregion

	}
}
