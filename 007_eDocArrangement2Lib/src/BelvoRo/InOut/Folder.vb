' Folder utilities for Windows: creating a folder only if it is new (also with a 7-digit
' serial-number suffix), deleting a folder tree with retries, sending a folder to the Recycle Bin
' or deleting it through the shell, and adding an allow rule to a folder tree. The core is a lazy
' FindFirstFile/FindNextFile walk. It wraps each entry in the nested FileInfo, filters names with
' case-insensitive regexes built from * and ? patterns, and recurses into subfolders when
' AllFolders is set. The path-only overloads split a path that is not an existing folder into a
' folder and a file-name pattern. The glob overloads first expand wildcard folder parts, including
' **, into concrete folders and then run the walk in each one. List overloads chain the results
' for each path, and EnumerateNormalizeUniqueFullPath can then resolve full paths and drop
' repeats.
Imports eDocArrangement2Lib
Imports System.Runtime.InteropServices
Imports System.Runtime.ConstrainedExecution
Imports System.Security.Permissions
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Win32.SafeHandles
Namespace Global.BelvoRo.InOut
''' <summary>
''' フォルダーの操作を行う機能を提供します.
''' </summary>
Public Class Folder
	Inherits Base
	''' <summary>
	''' Flag for FormatMessage that looks up the text of a system error code. EnumerateFileInfos
	''' uses it to turn a failed FindFirstFile into a readable exception message.
	''' </summary>
	Private Const FORMAT_MESSAGE_FROM_SYSTEM As Integer = &H1000
	''' <summary>
	''' Native CreateDirectory fails when the target already exists, which is what makes
	''' CreateFolderExclusive exclusive. SetLastError lets Marshal.GetLastWin32Error read the
	''' failure code afterwards.
	''' </summary>
	<DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
	Private Shared Function CreateDirectory(ByVal lpPathName As String, ByVal lpSecurityAttributes As IntPtr) As Boolean
	End Function

	''' <summary>
	''' Opens a search for a pattern such as folder\* and fills findData with the first entry. The
	''' returned handle must be closed, which SafeFindHandle does through FindClose.
	''' </summary>
	<DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
	Private Shared Function FindFirstFile(ByVal fileName As String, <[In](), Out()> ByRef findData As WIN32_FIND_DATA) As SafeFindHandle
	End Function

	''' <summary>
	''' Moves the search handle to the next entry and overwrites findData. It returns False when no
	''' entries remain, which ends the Do loop in EnumerateFileInfos.
	''' </summary>
	<DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
	Private Shared Function FindNextFile(ByVal hndFindFile As SafeFindHandle, <[In](), Out()> ByRef findData As WIN32_FIND_DATA) As Boolean
	End Function

	''' <summary>
	''' Writes the text for a system error code into lpBuffer. With no source and language id 0, the
	''' system chooses the language of the text.
	''' </summary>
	<DllImport("Kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
	Private Shared Function FormatMessage(ByVal dwFlags As Integer, ByRef lpSource As IntPtr, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer,
										  ByVal lpBuffer As StringBuilder, ByVal nSize As Integer, ByRef Arguments As IntPtr) As Integer
	End Function
	''' <summary>
	''' WIN32_FIND_DATA構造体にアクセスする際必要なハンドルを保持します.
	''' </summary>
	Private NotInheritable Class SafeFindHandle
		Inherits SafeHandleZeroOrMinusOneIsInvalid
		''' <summary>
		''' The interop marshaler creates this handle object itself when FindFirstFile returns, and
		''' it needs this parameterless constructor to do so.
		''' </summary>
		<SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode:=True)>
		Friend Sub New()
			' True marks the handle as owned, so ReleaseHandle runs when the handle is disposed or
			' finalized.
			MyBase.New(True)
		End Sub
		''' <summary>
		''' FindClose is declared inside the handle class so that ReleaseHandle can call it. The
		''' reliability contract declares that the call does not corrupt state during release.
		''' </summary>
		<DllImport("kernel32.dll", SetLastError:=True)>
		<ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)>
		Private Shared Function FindClose(ByVal handle As IntPtr) As Boolean
		End Function

		''' <summary>
		''' Returns FindClose's success flag; False tells the runtime the release failed. The base
		''' class treats handle values 0 and -1 as invalid, and those are never released through
		''' this method.
		''' </summary>
		Protected Overrides Function ReleaseHandle() As Boolean
			Return FindClose(Me.handle)
		End Function
	End Class ' SafeFindHandle
	''' <summary>
	''' Managed mirror of the native record that FindFirstFile and FindNextFile fill in. Sequential
	''' layout means the fields must keep exactly this order and these sizes, or every later field
	''' is read from the wrong offset.
	''' </summary>
	<Serializable(), System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Auto), System.Runtime.InteropServices.BestFitMapping(False)>
	Friend Structure WIN32_FIND_DATA
		Public fileAttributes As System.IO.FileAttributes
		''' <summary>
		''' Each timestamp arrives as the two 32-bit halves of a FILETIME, low half first.
		''' FileInfo.ConvertDateTime joins them again.
		''' </summary>
		Public creationTime_lowDateTime As UInt32
		Public creationTime_highDateTime As UInt32
		Public lastAccessTime_lowDateTime As UInt32
		Public lastAccessTime_highDateTime As UInt32
		Public lastWriteTime_lowDateTime As UInt32
		Public lastWriteTime_highDateTime As UInt32
		''' <summary>
		''' The native size is split with the high half first, unlike the timestamps. FileInfo
		''' passes the halves to CombineHighLow in high, low order.
		''' </summary>
		Public fileSizeHigh As UInt32
		Public fileSizeLow As UInt32
		''' <summary>
		''' The reserved fields are never read, but they keep the following strings at the correct
		''' offsets.
		''' </summary>
		Public reserved0 As UInt32
		Public reserved1 As UInt32
		''' <summary>
		''' The name is an inline buffer of 260 characters, the classic maximum path length. It
		''' holds only the entry name, without its folder.
		''' </summary>
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)>
		Public fileName As String
		''' <summary>
		''' Inline 14-character buffer for the short 8.3 alias. Nothing here reads it, but it
		''' completes the native layout.
		''' </summary>
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=14)>
		Public alternateFileName As String
	End Structure ' WIN32_FIND_DATA
	''' <summary>
	'''  フォルダーを 1 つ排他的に作成します.
	'''  フォルダーがすでに存在する場合は, 例外を発生します.
	''' </summary>
	''' <param name="path">
	''' フォルダーの絶対パス
	''' </param>
	''' <exception cref="System.IO.IOException">
	''' フォルダーの作成に失敗しました. フォルダーが存在します. <br/>
	''' Folder.CreateFolderExclusiveAddSerialNumber で使う場合の条件としては都合がいいです.
	''' </exception>
	''' <exception cref="System.ComponentModel.Win32Exception">
	''' フォルダーの作成に失敗しました. <br/>
	''' </exception>
	Public Shared Sub CreateFolderExclusive(ByVal path As String)
		' A False result means creation failed. The error code is read at once, before another
		' native call can replace the saved last error.
		If Not CreateDirectory(path, IntPtr.Zero) Then
			Dim errorNumber = Marshal.GetLastWin32Error()
			' Error 0xB7 is the already-exists code. It becomes an IOException, which
			' CreateFolderExclusiveAddSerialNumber treats as "try the next number". Every other
			' failure becomes a Win32Exception, which that caller lets escape.
			If &HB7 = errorNumber Then
				Throw New System.IO.IOException(String.Format("フォルダーの作成に失敗しました。指定されたフォルダーは存在します。 {0}", path))
			Else
				Throw New System.ComponentModel.Win32Exception(errorNumber)
			End If
		End If
	End Sub
	''' <summary>
	''' フォルダーを 1 つ作成します.
	''' 作成できるフォルダー数は 1M 個までです.
	''' </summary>
	''' <param name="path">
	''' フォルダーの絶対パス
	''' </param>
	''' <returns>作成したフォルダー名. 実際に作成されたフォルダーは 必ず終端に ~0000000 のように 連番が付与されます. 連番は常に 7 桁になります.</returns>
	''' <exception cref="System.IO.IOException">
	''' フォルダーの作成に失敗しました. <br/>
	''' </exception>
	Public Shared Function CreateFolderExclusiveAddSerialNumber(ByVal path As String) As String
		' Serial numbers are zero-padded to this many digits, enough for the largest serial below.
		Const MAX_SERIAL_NUMBER_DEGIT As Integer = 7
		' Integer.MaxValue is 2^31-1, and shifting it right by 11 leaves 2^20-1 = 1,048,575. The
		' loop therefore tries 1,048,576 names, serials 0 through 1,048,575.
		Const MAX_SERIAL_NUMBER As Integer = Integer.MaxValue >> 11 ' 1,048,575 (1024x1024-1) (1M)
		Dim result As String = Nothing
		Dim isSuccess As Boolean = False

		For serialNumber As Integer = 0 To MAX_SERIAL_NUMBER
			Try
				' The inner Format builds the template {0}~{1:D7}. For path C:\work\job and serial
				' 42 the candidate is C:\work\job~0000042. Serials are tried in ascending order,
				' so the lowest free number is used.
				result = String.Format(String.Format("{{0}}~{{1:D{0}}}", MAX_SERIAL_NUMBER_DEGIT), path, serialNumber)
				' The code tries to create the folder directly instead of checking existence
				' first. If two callers race for one name, only one creation succeeds; the other
				' gets the already-exists IOException and moves on.
				CreateFolderExclusive(result)
				isSuccess = True
				Exit For
			Catch ex As Exception When ex.GetType() <> GetType(ComponentModel.Win32Exception)
				Continue For
			End Try
		Next

		' Reached only after every candidate failed with an exception other than Win32Exception.
		If isSuccess = False Then
			Throw New System.IO.IOException(String.Format("連番付きフォルダーの作成に失敗しました。 {0}", path))
		End If

		' Returns the full path actually created, including the ~ suffix, not the path passed in.
		Return result
	End Function
	''' <summary>
	''' 指定されたフォルダーとそのフォルダーの下にある全てのフォルダーとファイルを削除する機能を提供します.
	''' </summary>
	''' <param name="sourceFolderName">
	''' 削除するフォルダーの名前
	''' </param>
	Public Shared Sub Delete(ByVal sourceFolderName As String)
		' Holds the most recent exception from the delegate, so the final message describes the
		' last failed attempt.
		Dim lastError As Exception = Nothing

		' Standard.Retry receives a delegate that returns True on success. Any exception from the
		' recursive delete is recorded and turned into False instead of escaping. Only an overall
		' False from Retry leads to the throw below.
		If Not Standard.Retry(Function()
								  Try
									  System.IO.Directory.Delete(sourceFolderName, True)
								  Catch ex As Exception
									  lastError = ex
									  Return False
								  End Try
								  Return True
							  End Function) Then
			' The ?. operators keep the message buildable if no exception was recorded; those
			' parts are then left empty.
			Throw New Exception(String.Format("フォルダーの削除リトライに失敗しました。 {0} ({1}: {2})", sourceFolderName, lastError?.GetType().FullName, lastError?.Message))
		End If
	End Sub
	''' <summary>
	''' 指定されたフォルダーを確認ダイアログを表示せずにごみ箱に移動するか、またはゴミ箱に移動せずに完全に削除する機能を提供します.
	''' </summary>
	''' <param name="handle">親ウィンドウのハンドル</param>
	''' <param name="sourceFolderName">
	''' 移動するか、または完全に削除するフォルダーの名前
	''' </param>
	''' <param name="allowUndo">
	''' true の場合、指定されたフォルダーを削除せずにごみ箱に移動します.それ以外の場合、フォルダーはごみ箱に移動せずに完全に削除されます
	''' </param>
	Public Shared Sub Remove(handle As IntPtr, sourceFolderName As String, Optional ByVal allowUndo As Boolean = True)
		' Silent, no confirmations and no error UI, so the shell operation never waits on a
		' dialog. Failures show only through the return code checked below.
		Dim fileops = FOFlags.FOF_SILENT Or FOFlags.FOF_NOCONFIRMATION Or FOFlags.FOF_NOCONFIRMMKDIR Or FOFlags.FOF_NOERRORUI
		If allowUndo Then
			' FOF_ALLOWUNDO sends the folder to the Recycle Bin instead of deleting it
			' permanently.
			fileops = fileops Or FOFlags.FOF_ALLOWUNDO
		End If
		' pFrom is a list of names that the shell expects to end with an extra null. One null
		' character is appended here, and string marshaling adds the final one. pTo is not used
		' for deletes.
		Dim frmOperation As New SHFILEOPSTRUCT With {.hwnd = handle, .wFunc = FOFunc.FO_DELETE, .pFrom = String.Format("{0}" & vbNullChar, sourceFolderName), .pTo = Nothing,
													.fFlags = fileops, .fAnyOperationsAborted = False, .hNameMappings = IntPtr.Zero, .lpszProgressTitle = "Remove Folder"}
		' Any non-zero result from SHFileOperation counts as failure. The message lists typical
		' causes but does not include the returned code.
		If SHFileOperation(frmOperation) <> 0 Then
			Throw New Exception(String.Format("Windows API SHFileOperation でエラーが発生しました。指定されたファイルやフォルダーが存在しない。指定されたファイルやフォルダーに対するアクセス権が無い。指定されたフォルダーをカレントフォルダーにしているプロセスが存在する。指定されたファイルをオープンしているプロセスが存在する。などが考えられます。 {0}", sourceFolderName))
		End If
	End Sub
	''' <summary>
	''' 指定されたフォルダーを確認ダイアログを表示せずにごみ箱に移動するか、またはゴミ箱に移動せずに完全に削除する機能を提供します.
	''' </summary>
	''' <param name="sourceFileName">
	''' 移動するか、または完全に削除するフォルダーの名前
	''' </param>
	''' <param name="allowUndo">
	''' true の場合、指定されたフォルダーを削除せずにごみ箱に移動します.それ以外の場合、フォルダーはごみ箱に移動せずに完全に削除されます
	''' </param>
	Public Shared Sub Remove(ByVal sourceFileName As String, Optional ByVal allowUndo As Boolean = True)
		' Passes a zero window handle, so the shell operation has no owner window.
		Remove(IntPtr.Zero, sourceFileName, allowUndo)
	End Sub
	''' <summary>
	''' 指定したフォルダーのアクセス制御セキュリティに指定したユーザーかグループの権限を追加する機能を提供します.
	''' </summary>
	''' <param name="userOrGroup">
	''' 追加するユーザーかグループ名
	''' </param>
	''' <param name="rights">
	''' 付与する権限
	''' </param>
	''' <param name="folderName">
	''' 指定したフォルダー名
	''' </param>
	Public Shared Sub AddRightsToAccessControl(ByVal userOrGroup As String, ByVal rights As System.Security.AccessControl.FileSystemRights, ByVal folderName As String)

		' One allow rule is built in advance and reused for every folder. ContainerInherit and
		' ObjectInherit let subfolders and files created later inherit it, and
		' PropagationFlags.None leaves that inheritance unrestricted.
		Dim accessRule = New System.Security.AccessControl.FileSystemAccessRule(userOrGroup, rights,
																		 (System.Security.AccessControl.InheritanceFlags.ContainerInherit Or
																		  System.Security.AccessControl.InheritanceFlags.ObjectInherit), System.Security.AccessControl.PropagationFlags.None,
																		 System.Security.AccessControl.AccessControlType.Allow)

		' Per-folder worker. It reads the folder's ACL and looks for an allow rule for the same
		' account that already covers every requested right. It writes the ACL back only when a
		' rule had to be added. A folder that does not exist is skipped without error.
		Dim changeOrAddAccessRule As Action(Of String) = Sub(ByVal _folderName As String)
															 Dim directorySecurity As System.Security.AccessControl.DirectorySecurity = Nothing

															 If System.IO.Directory.Exists(_folderName) Then
																 directorySecurity = System.IO.Directory.GetAccessControl(_folderName)

																 Dim directoryHasSomeRights As Boolean = False
																 Dim directoryHasRights As Boolean = False

																 ' フォルダーはある場合 
																 ' 
																 ' 今のグループがすでに権限を持っているかどうか確認する 
																 For Each item As System.Security.AccessControl.FileSystemAccessRule In directorySecurity.GetAccessRules(True, True, GetType(System.Security.Principal.NTAccount))

																	 ' An error while inspecting one rule, such as a
																	 ' failed cast of its identity, is swallowed, and
																	 ' that rule is simply ignored.
																	 Try

																		 ' Only allow rules count, and account names are
																		 ' compared case-insensitively as whole strings.
																		 ' Inherited rules are included because
																		 ' GetAccessRules was asked for both explicit and
																		 ' inherited entries. Example: requesting Modify when
																		 ' the account holds only ReadAndExecute makes (rule
																		 ' And Modify) differ from Modify, so a rule is
																		 ' added.
																		 If item.AccessControlType = System.Security.AccessControl.AccessControlType.Allow AndAlso CType(item.IdentityReference, System.Security.Principal.NTAccount).Value.ToLower() = userOrGroup.ToLower() Then
																			 ' 指定されたフォルダーには今のグループが存在し
																			 directoryHasSomeRights = True

																			 ' 要求権限は含まれている場合 
																			 If (item.FileSystemRights And rights) = rights Then
																				 ' 修正の必要はない
																				 directoryHasRights = True

																				 ' One covering rule is enough to leave the folder
																				 ' unchanged, so the scan stops here.
																				 Exit For
																			 End If
																		 End If
																	 Catch
																	 End Try

																 Next

																 ' Records whether the in-memory ACL was changed and
																 ' must be written back. Unchanged folders are not
																 ' rewritten.
																 Dim hasChangeDirectoryRights As Boolean = False

																 ' The partial-rights case and the no-rule case end
																 ' the same way: the rule is added and the ACL is
																 ' marked for writing.
																 If directoryHasSomeRights Then
																	 If directoryHasRights Then
																		 ' 修正の必要はない
																	 Else

																		 ' 権限を追加する
																		 If directorySecurity IsNot Nothing Then
																			 ' AddAccessRule merges this rule into the
																			 ' account's existing Allow rules, so rights
																			 ' already granted are kept.
																			 directorySecurity.AddAccessRule(accessRule)
																		 End If

																		 hasChangeDirectoryRights = True
																	 End If
																 Else

																	 ' 権限を追加する
																	 If directorySecurity IsNot Nothing Then
																		 directorySecurity.AddAccessRule(accessRule)
																	 End If

																	 hasChangeDirectoryRights = True
																 End If

																 ' Only SetAccessControl changes the folder on disk.
																 ' AddAccessRule alone changes just the in-memory
																 ' copy.
																 If hasChangeDirectoryRights Then
																	 ' 設定を反映する
																	 If directorySecurity IsNot Nothing Then
																		 System.IO.Directory.SetAccessControl(_folderName, directorySecurity)
																	 End If
																 End If

															 End If
														 End Sub

		' When the top folder does not exist, nothing is done, not even for files below it.
		If System.IO.Directory.Exists(folderName) Then

			changeOrAddAccessRule(folderName)

			' Every subfolder at any depth gets the rule explicitly, not only through inheritance
			' from the top folder.
			For Each subFolder As String In System.IO.Directory.EnumerateDirectories(folderName, "*", System.IO.SearchOption.AllDirectories)
				changeOrAddAccessRule(subFolder)
			Next

			' Files at every depth go to File.AddRightsToAccessControl with the same account and
			' rights.
			For Each fileName As String In System.IO.Directory.EnumerateFiles(folderName, "*", System.IO.SearchOption.AllDirectories)
				File.AddRightsToAccessControl(userOrGroup, rights, fileName)
			Next
		End If

	End Sub
	''' <summary>
	''' Matches any regex metacharacter, so a wildcard pattern can be escaped before * and ? are
	''' translated.
	''' </summary>
	Private Shared ReadOnly mReEscape As New Regex("([\.\$\^\{\[\(\|\)\*\+\?\\])")
	''' <summary>
	''' Recognizes a bare drive such as C: (in either case) as the fixed root of a glob path.
	''' </summary>
	Private Shared ReadOnly mReDriveLetter As New Regex("^(?i)[A-Z]:$")
	''' <summary>
	''' Matches exactly . or .. and nothing else. It is used to skip the self and parent entries
	''' during enumeration and to keep such parts literal in glob paths.
	''' </summary>
	Private Shared ReadOnly mReDotToken As New Regex("^\.{1,2}$")
	''' <summary>
	''' Turns a wildcard pattern into an anchored, case-insensitive regex. Metacharacters are
	''' escaped first, then the escaped \* becomes .* and \? becomes a single dot. Example: *.txt
	''' becomes \*\.txt and then ^(?i).*\.txt$, which matches Report.TXT but not a.txt.bak.
	''' </summary>
	Private Shared Function searchPatternStringToRegex(ByVal pattern As String) As Regex
		Return New Regex(String.Format("^(?i){0}$",
									   mReEscape.Replace(pattern, "\$1").Replace("\*", ".*").Replace("\?", ".")))
	End Function
	''' <summary>
	''' ファイルの情報を保有するクラス
	''' <para>Win32 API を使用してファイル情報を取得します.</para>
	''' </summary>
	<Serializable>
	Public Class FileInfo

		''' <summary>
		''' Backing fields for properties with private setters, so only the constructors and
		''' NormalizeFolderName fill an instance.
		''' </summary>
		Private mAttributes As System.IO.FileAttributes
		Private mCreationTimeUtc As Date
		Private mLastAccessTimeUtc As Date
		Private mLastWriteTimeUtc As Date
		Private mSize As Long
		Private mFolderFileName As String
		Private mFolderName As String
		Private mFileName As String

		''' <summary>
		'''  ファイル属性を取得します.
		''' </summary>
		Public Property Attributes As System.IO.FileAttributes
			Get
				Return mAttributes
			End Get
			Private Set(value As System.IO.FileAttributes)
				mAttributes = value
			End Set
		End Property

		''' <summary>
		'''  ファイルまたはディレクトリの作成時刻 (ローカル時刻) を取得します.
		''' </summary>
		Public ReadOnly Property CreationTime As Date
			Get
				' The local-time variants are computed on each read from the stored UTC value, so
				' they follow the machine's current time zone.
				Return Me.CreationTimeUtc.ToLocalTime
			End Get
		End Property

		''' <summary>
		'''  ファイルまたはディレクトリの作成時刻 (協定世界時 (UTC)) を取得します.
		''' </summary>
		Public Property CreationTimeUtc As Date
			Get
				Return mCreationTimeUtc
			End Get
			Private Set(value As Date)
				mCreationTimeUtc = value
			End Set
		End Property

		''' <summary>
		'''  ファイルまたはディレクトリへの最終アクセス時刻 (ローカル時刻) を取得します.
		''' </summary>
		Public ReadOnly Property LastAccessTime As Date
			Get
				Return Me.LastAccessTimeUtc.ToLocalTime
			End Get
		End Property

		''' <summary>
		'''  ファイルまたはディレクトリへの最終アクセス時刻 (協定世界時 (UTC)) を取得します.
		''' </summary>
		Public Property LastAccessTimeUtc As Date
			Get
				Return mLastAccessTimeUtc
			End Get
			Private Set(value As Date)
				mLastAccessTimeUtc = value
			End Set
		End Property

		''' <summary>
		'''  ファイルまたはディレクトリへの最終書き込み時刻 (ローカル時刻) を取得します.
		''' </summary>
		Public ReadOnly Property LastWriteTime As Date
			Get
				Return Me.LastWriteTimeUtc.ToLocalTime
			End Get
		End Property

		''' <summary>
		'''  ファイルまたはディレクトリへの最終書き込み時刻 (協定世界時 (UTC)) を取得します.
		''' </summary>
		Public Property LastWriteTimeUtc As Date
			Get
				Return mLastWriteTimeUtc
			End Get
			Private Set(value As Date)
				mLastWriteTimeUtc = value
			End Set
		End Property

		''' <summary>
		'''  現在のファイルのサイズを取得します.
		''' </summary>
		Public Property Size As Long
			Get
				Return mSize
			End Get
			Private Set(value As Long)
				mSize = value
			End Set
		End Property

		''' <summary>
		'''  フルパスファイル名を取得します.
		''' </summary>
		Public Property FolderFileName As String
			Get
				Return mFolderFileName
			End Get
			Private Set(value As String)
				mFolderFileName = value
			End Set
		End Property

		''' <summary>
		'''  フォルダー名を取得します.
		''' </summary>
		Public Property FolderName As String
			Get
				Return mFolderName
			End Get
			Private Set(value As String)
				mFolderName = value
			End Set
		End Property

		''' <summary>
		''' ファイル名を取得します.
		''' </summary>
		Public Property FileName As String
			Get
				Return mFileName
			End Get
			Private Set(value As String)
				mFileName = value
			End Set
		End Property

		''' <summary>
		''' 対象がファイルを示しているかを返します.
		''' </summary>
		Public ReadOnly Property IsFile As Boolean
			Get
				' Anything without the Directory attribute counts as a file, so IsFile and
				' IsFolder always give opposite answers.
				Return Not (Me.Attributes).HasFlag(System.IO.FileAttributes.Directory)
			End Get
		End Property

		''' <summary>
		''' 対象がフォルダーを指しているかを返します.
		''' </summary>
		Public ReadOnly Property IsFolder As Boolean
			Get
				Return (Me.Attributes).HasFlag(System.IO.FileAttributes.Directory)
			End Get
		End Property

		''' <summary>
		''' 対象のフルパスを返します.
		''' </summary>
		''' <returns>フルパスを返します.</returns>
		Public Overrides Function ToString() As String
			' The string form of a FileInfo is the combined path built at enumeration time.
			Return FolderFileName
		End Function

		''' <summary>
		''' Parameterless constructor used only by the object initializer in NormalizeFolderName. It
		''' leaves every field at its default.
		''' </summary>
		Private Sub New()

		End Sub

		''' <summary>
		''' Built from one find record plus the folder that was searched, because the record holds
		''' only the entry name.
		''' </summary>
		Friend Sub New(ByVal dir As String, ByVal findData As WIN32_FIND_DATA)
			Attributes = findData.fileAttributes
			CreationTimeUtc = ConvertDateTime(findData.creationTime_highDateTime, findData.creationTime_lowDateTime)
			LastAccessTimeUtc = ConvertDateTime(findData.lastAccessTime_highDateTime, findData.lastAccessTime_lowDateTime)
			LastWriteTimeUtc = ConvertDateTime(findData.lastWriteTime_highDateTime, findData.lastWriteTime_lowDateTime)
			' Sizes of 4 GB and more need the high half. For example, high 1 and low 0 give
			' 4,294,967,296 bytes.
			Size = CombineHighLow(findData.fileSizeHigh, findData.fileSizeLow)
			' The searched folder is joined with the entry name, so FolderFileName is relative
			' whenever dir was relative.
			FolderFileName = InOut.Path.Combine(dir, findData.fileName)
			FolderName = dir
			FileName = findData.fileName
		End Sub

		''' <summary>
		''' Returns a new copy and leaves this instance unchanged. Both paths are resolved by
		''' GetFullPath against the current directory. EnumerateNormalizeUniqueFullPath detects
		''' duplicates by the resulting FolderFileName.
		''' </summary>
		Friend Function NormalizeFolderName() As FileInfo
			Return New FileInfo With {.Attributes = Attributes, .CreationTimeUtc = CreationTimeUtc, .LastAccessTimeUtc = LastAccessTimeUtc, .LastWriteTimeUtc = LastWriteTimeUtc, .Size = Size, .FolderFileName = System.IO.Path.GetFullPath(FolderFileName), .FolderName = System.IO.Path.GetFullPath(FolderName), .FileName = FileName}
		End Function

		Private Shared Function CombineHighLow(ByVal high As UInteger, ByVal low As UInteger) As Long
			' The high half is widened to Long before shifting. VB masks a shift of a 32-bit
			' UInteger by 32 to a shift of 0. Example: high 1 and low 5 give 4,294,967,296 + 5 =
			' 4,294,967,301.
			Return (CType(high, Long) << 32) Or low
		End Function

		Private Shared Function ConvertDateTime(ByVal high As UInteger, ByVal low As UInteger) As Date
			' The joined value counts 100-nanosecond intervals since 1601 UTC, and FromFileTimeUtc
			' converts it to a UTC Date.
			Return Date.FromFileTimeUtc(CombineHighLow(high, low))
		End Function

	End Class

	''' <summary>
	''' 指定されたディレクトリにある条件に一致するすべてのファイルの FileInfo クラスを返します.
	''' </summary>
	''' <param name="path">条件に一致するファイルを検索するディレクトリのパス</param>
	''' <param name="searchPattern"> パスの条件をサポートしていない検索パターン</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Iterator Function EnumerateFileInfos(ByVal path As String, ByVal searchPattern As String, Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of Folder.FileInfo)

		' FindFirstFile fills findData in place, and each FindNextFile call reuses it.
		Dim findData As New WIN32_FIND_DATA
		Dim handle As SafeFindHandle
		Dim isFile As Boolean = False
		Dim isFolder As Boolean = False
		Dim isAllFolder As Boolean = False
		Dim ignoreError As Boolean = False
		Dim searchPatternList As New List(Of Regex)
		Dim isMultiPattern As Boolean = False

		' A private Cancel replaces Nothing, so the checks below need no null test. Recursive
		' calls share this same object.
		If cancel Is Nothing Then
			cancel = New Cancel()
		End If

		' A request that is already set ends the iterator before any search handle is opened.
		If cancel.Request Then
			Exit Function
		End If

		' The search always asks for every entry (*), and names are matched in managed code. This
		' way subfolders are seen for recursion even when their names do not match, and several
		' patterns can apply. Because this is an iterator, nothing runs until the caller starts
		' enumerating.
		handle = FindFirstFile(InOut.Path.Combine(path, "*"), findData)

		Try

			' SearchOption here is a flags value, and each aspect is read separately, so any
			' combination is allowed.
			isFile = searchOption.HasFlag(SearchOption.TargetFile)
			isFolder = searchOption.HasFlag(SearchOption.TargetFolder)
			isAllFolder = searchOption.HasFlag(SearchOption.AllFolders)

			isMultiPattern = searchOption.HasFlag(SearchOption.EnableMultiPattern)
			' IgnoreErrors affects only a failed FindFirstFile. If neither TargetFile nor
			' TargetFolder is set, files are searched by default.
			ignoreError = searchOption.HasFlag(SearchOption.IgnoreErrors)

			' ターゲットの指定がない場合
			If (isFile = False AndAlso isFolder = False) Then
				'ファイル
				isFile = True
			End If

			If isMultiPattern Then
				' With EnableMultiPattern the pattern is split at semicolons, with surrounding
				' spaces removed. For example, "*.csv ; *.txt;" gives *.csv and *.txt, and the
				' trailing empty piece is skipped. An entry that matches several patterns is still
				' yielded only once.
				For Each _searchPattern As String In Regex.Split(searchPattern, "\s*;\s*")

					If String.IsNullOrEmpty(_searchPattern) Then
						Continue For
					End If

					searchPatternList.Add(searchPatternStringToRegex(_searchPattern))
				Next
			Else
				' Without EnableMultiPattern the whole string is one pattern, so a semicolon is
				' matched literally.
				searchPatternList.Add(searchPatternStringToRegex(searchPattern))
			End If

			' Do…Loop While handles the entry that FindFirstFile already loaded before asking
			' FindNextFile for the next one. Skipping an entry with Continue Do still goes through
			' that call.
			Do
				' handle が無効の場合
				If handle.IsInvalid Then
					' With IgnoreErrors, Continue Do jumps to the FindNextFile test, which fails
					' on the invalid handle. A missing or unreadable folder then yields nothing
					' instead of throwing.
					If ignoreError Then
						Continue Do
					End If

					' GetLastWin32Error returns the code saved after the last native call with
					' SetLastError, here FindFirstFile. Up to 255 characters of the system text
					' become the exception message.
					Dim errorNumber As Integer = Marshal.GetLastWin32Error()
					Dim message As StringBuilder = New StringBuilder(255)

					FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM, IntPtr.Zero, errorNumber, 0, message, message.Capacity, IntPtr.Zero)
					Throw New Exception(message.ToString())
				End If

				' Cancellation is checked once per entry, after the handle check and before the
				' entry is examined.
				If cancel.Request Then
					Exit Do
				End If

				If (findData.fileAttributes.HasFlag(System.IO.FileAttributes.Directory)) Then

					' Skipping . and .. is required, because recursing into them would revisit the
					' same folder or climb to the parent without end.
					If mReDotToken.IsMatch(findData.fileName) Then
						Continue Do
					End If

					' Folders are yielded only when TargetFolder is set. A matching folder is
					' yielded before its contents, giving a pre-order listing.
					If isFolder Then
						' フォルダー候補
						For Each _regex In searchPatternList
							If _regex.IsMatch(findData.fileName) Then
								' ディレクトリ
								Yield New FileInfo(path, findData)
								Exit For
							End If
						Next
					End If


					' Recursion enters every subfolder, whether or not its name matched. It passes
					' the same pattern, options and Cancel, so one cancel request stops every
					' level.
					If isAllFolder Then
						' 全体の一覧を列挙
						For Each fi In EnumerateFileInfos(InOut.Path.Combine(path, findData.fileName), searchPattern, searchOption, cancel)

							' Exit Do leaves the outer loop directly from the inner For Each,
							' which runs the Finally that closes this level's handle.
							If cancel.Request Then
								Exit Do
							End If
							Yield fi

						Next

					End If
				Else

					' Files are tested against the same list of regexes, and only the entry name
					' is tested, not the path.
					If isFile Then

						' ファイル候補
						For Each _regex In searchPatternList
							If _regex.IsMatch(findData.fileName) Then
								Yield New FileInfo(path, findData)
								Exit For
							End If
						Next
					End If

				End If

			Loop While FindNextFile(handle, findData)

		Finally
			' The Finally runs when enumeration completes, when the consumer stops early and
			' disposes the enumerator, or when an exception escapes. Disposing the handle closes
			' the search through FindClose.
			If handle IsNot Nothing Then
				handle.Dispose()
			End If
		End Try
	End Function

	''' <summary>
	''' 指定されたパスにある条件に一致するすべてのファイルの FileInfo クラスを返します.
	''' </summary>
	''' <param name="path">条件に一致するファイルを検索するパス (ファイル名部分に検索パターンを含めることができます)</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Function EnumerateFileInfos(ByVal path As String, Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of Folder.FileInfo)
		' パスマッチング拡張
		Dim _path = path
		' When path is an existing directory, every entry matches. Otherwise the last path part
		' becomes the pattern: C:\data\*.csv searches C:\data for *.csv. A blank path is passed on
		' unchanged with pattern *.
		Dim _searchPattern = "*"
		' フォルダーとして存在しない場合はファイル名部分を検索パターンとして扱う
		If Not System.IO.Directory.Exists(path) Then
			If Not String.IsNullOrWhiteSpace(path) Then
				_path = System.IO.Path.GetDirectoryName(path)
				_searchPattern = System.IO.Path.GetFileName(path)
			End If
		End If

		Return EnumerateFileInfos(_path, _searchPattern, searchOption, cancel)
	End Function

	''' <summary>
	'''  指定されたファイルとディレクトリの一覧についてある条件に一致するすべてのファイルの FileInfo クラスを返します.
	''' </summary>
	''' <param name="paths">条件に一致するファイルを検索するパスの一覧</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Iterator Function EnumerateFileInfos(ByVal paths As IEnumerable(Of String), Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of Folder.FileInfo)
		' Results for each path are chained in the given order with the same options and Cancel.
		' An entry reached through more than one path appears more than once.
		For Each pathInfo In paths
			For Each info In EnumerateFileInfos(pathInfo, searchOption, cancel)
				Yield info
			Next
		Next
	End Function

	''' <summary>
	''' 指定されたディレクトリにある条件に一致するすべてのファイルの FileInfo クラスを返します.
	''' </summary>
	''' <param name="path">条件に一致するファイルを検索するディレクトリのパス</param>
	''' <param name="searchPattern"> パスの条件をサポートしていない検索パターン</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Function GetFileInfos(ByVal path As String, ByVal searchPattern As String, Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of Folder.FileInfo)
		' The Get* functions forward directly to their Enumerate* counterparts and are just as
		' lazy: nothing is searched until the result is enumerated.
		Return EnumerateFileInfos(path, searchPattern, searchOption, cancel)
	End Function

	''' <summary>
	''' 指定されたディレクトリにある条件に一致するすべてのファイルの FileInfo クラスを返します.
	''' </summary>
	''' <param name="path">条件に一致するファイルを検索するディレクトリのパス</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Function GetFileInfos(ByVal path As String, Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of Folder.FileInfo)
		Return EnumerateFileInfos(path, searchOption, cancel)
	End Function

	''' <summary>
	'''  指定されたファイルとディレクトリの一覧についてある条件に一致するすべてのファイルの FileInfo クラスを返します.
	''' </summary>
	''' <param name="paths">条件に一致するファイルを検索するパスの一覧</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Function GetFileInfos(ByVal paths As IEnumerable(Of String), Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of Folder.FileInfo)
		Return EnumerateFileInfos(paths, searchOption, cancel)
	End Function

	''' <summary>
	'''  指定されたパス (ワイルドカードを含むフォルダー階層を含む) にある条件に一致するすべてのファイルの FileInfo クラスを返します.
	''' </summary>
	''' <param name="path">条件に一致するファイルを検索するディレクトリのパス</param>
	''' <param name="searchPattern"> パスの条件をサポートしていない検索パターン</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Iterator Function EnumerateGlobFileInfos(ByVal path As String, ByVal searchPattern As String, Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of Folder.FileInfo)
		' segments holds the path parts between backslashes. enumerateSegments is declared before
		' it is assigned so that its lambda can call itself.
		Dim segments As List(Of String)
		Dim enumerateSegments As Func(Of String, Integer, IEnumerable(Of String))

		' Only a path that contains wildcard characters is expanded. Any other path goes straight
		' to the plain folder search.
		If Not String.IsNullOrEmpty(path) AndAlso InOut.Path.FileNameContainsWildcardChar(path) Then
			' This is checked before splitting, because dropping empty parts erases the leading \\
			' of a UNC path.
			Dim isUnc As Boolean = path.StartsWith("\\")

			' Empty parts from leading or doubled backslashes are dropped. For example,
			' \\srv\share\in\2* becomes srv, share, in, 2*.
			segments = path.Split("\"c).Where(Function(p) Not String.IsNullOrEmpty(p)).ToList()

			' 末尾が ** の場合はサブフォルダーも対象にする
			If segments(segments.Count - 1) = "**" AndAlso Not searchOption.HasFlag(SearchOption.AllFolders) Then
				searchOption = searchOption Or SearchOption.AllFolders
			End If

			' パスの各階層を展開してフォルダーを列挙する
			enumerateSegments = Iterator Function(segment As String, segmentIndex As Integer) As IEnumerable(Of String)
									' All segments are used up, so the folder built so far is a
									' result.
									If segments.Count <= segmentIndex Then
										Yield segment
										Return
									End If

									' Folder expansion lists only folders and skips any it cannot
									' open instead of failing.
									Dim folderOption As SearchOption = SearchOption.TargetFolder Or SearchOption.IgnoreErrors

									For Each index As Integer In Standard.Range(segmentIndex, segments.Count)
										If mReDotToken.IsMatch(segments(index)) Then
											segment = InOut.Path.Combine(segment, segments(index))
											segmentIndex += 1
										Else
											' A normal segment ends the literal run and becomes
											' the pattern for the folder search after the loop.
											If segments(index) <> "**" Then
												Exit For
											End If

											' ** matches no name itself. It makes the next pattern
											' search every depth below the current folder. A path
											' ending in ** yields the current folder, whose final
											' search was already widened to all folders.
											If Not folderOption.HasFlag(SearchOption.AllFolders) Then
												folderOption = folderOption Or SearchOption.AllFolders
											End If
											segmentIndex += 1
										End If

										' If the literal run used up the remaining segments, the
										' built folder is the result and no search is needed.
										If segments.Count <= segmentIndex Then
											Yield segment
											Return
										End If
									Next

									' No Cancel is passed here, so folder expansion does not see
									' the caller's request; only the final per-folder searches do.
									' Example: for C:\in\2*\out, in is found by a name search
									' under C:, then every folder under it starting with 2, then
									' the out folder in each.
									For Each folderInfo In EnumerateFileInfos(segment, segments(segmentIndex), folderOption, Nothing)
										For Each subFolderName In enumerateSegments(folderInfo.FolderFileName, segmentIndex + 1)
											Yield subFolderName
										Next
									Next
								End Function

			' startFolder and startIndex choose a fixed root that the expansion does not search
			' for: a leading . or .., a drive such as C:, or for UNC paths the \\server\share
			' pair. Otherwise the walk starts at the empty string, with the first segment used as
			' a pattern.
			Dim startFolder As String = ""
			Dim startIndex As Integer = 0

			If 0 < segments.Count Then
				If mReDotToken.IsMatch(segments(0)) OrElse mReDriveLetter.IsMatch(segments(0)) Then
					startFolder = segments(0)
					startIndex = 1
				ElseIf isUnc Then
					startFolder = String.Format("\\{0}", segments(0))
					startIndex = 1
					If 1 < segments.Count Then
						startFolder = InOut.Path.Combine(startFolder, segments(1))
						startIndex += 1
					End If
				End If
			End If

			' Each folder produced by the expansion is then searched with the file pattern and
			' options, using the caller's Cancel.
			For Each folderName In enumerateSegments(startFolder, startIndex)
				For Each info In EnumerateFileInfos(folderName, searchPattern, searchOption, cancel)
					Yield info
				Next
			Next
		Else
			For Each info In EnumerateFileInfos(path, searchPattern, searchOption, cancel)
				Yield info
			Next
		End If
	End Function

	''' <summary>
	'''  指定されたディレクトリにある条件に一致するすべてのファイルの FileInfo クラスを返します.
	''' </summary>
	''' <param name="path">条件に一致するファイルを検索するディレクトリのパス</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Function EnumerateGlobFileInfos(ByVal path As String, Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of Folder.FileInfo)
		' パスマッチング拡張
		Dim _path = path
		' Same split as the non-glob overload. For C:\logs\2*\*.txt, the glob folder C:\logs\2* is
		' expanded and *.txt is the file pattern.
		Dim _searchPattern = "*"
		' * を含む場合は展開する必要あり
		If Not System.IO.Directory.Exists(path) Then
			If Not String.IsNullOrWhiteSpace(path) Then
				_path = System.IO.Path.GetDirectoryName(path)
				_searchPattern = System.IO.Path.GetFileName(path)
			End If
		End If

		Return EnumerateGlobFileInfos(_path, _searchPattern, searchOption, cancel)
	End Function

	''' <summary>
	'''  指定されたファイルとディレクトリの一覧についてある条件に一致するすべてのファイルの FileInfo クラスを返します.
	''' </summary>
	''' <param name="paths">条件に一致するファイルを検索するパスの一覧</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Iterator Function EnumerateGlobFileInfos(ByVal paths As IEnumerable(Of String), Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of Folder.FileInfo)
		' Each path is expanded separately with the shared options and Cancel, and the results are
		' chained, not merged.
		For Each pathInfo In paths
			For Each info In EnumerateGlobFileInfos(pathInfo, searchOption, cancel)
				Yield info
			Next
		Next
	End Function

	''' <summary>
	''' 指定されたディレクトリにある条件に一致するすべてのファイルの FileInfo クラスを返します.
	''' </summary>
	''' <param name="path">条件に一致するファイルを検索するディレクトリのパス</param>
	''' <param name="searchPattern"> パスの条件をサポートしていない検索パターン</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Function GetGlobFileInfos(ByVal path As String, ByVal searchPattern As String, Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of Folder.FileInfo)
		Return EnumerateGlobFileInfos(path, searchPattern, searchOption, cancel)
	End Function

	''' <summary>
	''' 指定されたディレクトリにある条件に一致するすべてのファイルの FileInfo クラスを返します.
	''' </summary>
	''' <param name="path">条件に一致するファイルを検索するディレクトリのパス</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Function GetGlobFileInfos(ByVal path As String, Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of Folder.FileInfo)
		Return EnumerateGlobFileInfos(path, searchOption, cancel)
	End Function

	''' <summary>
	'''  指定されたファイルとディレクトリの一覧についてある条件に一致するすべてのファイルの FileInfo クラスを返します.
	''' </summary>
	''' <param name="paths">条件に一致するファイルを検索するパスの一覧</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Iterator Function GetGlobFileInfos(ByVal paths As IEnumerable(Of String), Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of Folder.FileInfo)
		For Each pathInfo In paths
			For Each info In EnumerateGlobFileInfos(pathInfo, searchOption, cancel)
				Yield info
			Next
		Next
	End Function

	''' <summary>
	'''  指定されたディレクトリおよびサブディレクトリに存在するすべてのファイルの一覧を返します.
	''' </summary>
	''' <param name="path">条件に一致するファイルを検索するディレクトリのパス</param>
	''' <param name="searchPattern"> パスの条件をサポートしていない検索パターン</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Function EnumerateGlobFiles(ByVal path As String, ByVal searchPattern As String, Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of String)
		' Maps each result to its FolderFileName, so callers receive path strings in the same lazy
		' order.
		Return EnumerateGlobFileInfos(path, searchPattern, searchOption, cancel).Select(Function(fileInfo) fileInfo.FolderFileName)
	End Function

	''' <summary>
	'''  指定したディレクトリおよびサブディレクトリに存在するすべてのファイルの一覧を返します.
	''' </summary>
	''' <param name="path">条件に一致するファイルを検索するディレクトリのパス</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Function EnumerateGlobFiles(ByVal path As String, Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of String)
		Return EnumerateGlobFileInfos(path, searchOption, cancel).Select(Function(fileInfo) fileInfo.FolderFileName)
	End Function

	''' <summary>
	'''  指定されたファイルとディレクトリの一覧についてある条件に一致するすべてのファイルの FileInfo クラスを返します.
	''' </summary>
	''' <param name="paths">条件に一致するファイルを検索するパスの一覧</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Function EnumerateGlobFiles(ByVal paths As IEnumerable(Of String), Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of String)
		Return EnumerateGlobFileInfos(paths, searchOption, cancel).Select(Function(fileInfo) fileInfo.FolderFileName)
	End Function

	''' <summary>
	'''  指定されたディレクトリおよびサブディレクトリに存在するすべてのファイルの一覧を返します.
	''' </summary>
	''' <param name="path">条件に一致するファイルを検索するディレクトリのパス</param>
	''' <param name="searchPattern"> パスの条件をサポートしていない検索パターン</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Function GetGlobFiles(ByVal path As String, ByVal searchPattern As String, Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of String)
		Return EnumerateGlobFiles(path, searchPattern, searchOption, cancel)
	End Function

	''' <summary>
	'''  指定されたディレクトリおよびサブディレクトリに存在するすべてのファイルの一覧を返します.
	''' </summary>
	''' <param name="path">条件に一致するファイルを検索するディレクトリのパス</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Function GetGlobFiles(ByVal path As String, Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of String)
		Return EnumerateGlobFiles(path, searchOption, cancel)
	End Function

	''' <summary>
	'''  指定されたファイルとディレクトリの一覧についてある条件に一致するすべてのファイルの FileInfo クラスを返します.
	''' </summary>
	''' <param name="paths">条件に一致するファイルを検索するパスの一覧</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Function GetGlobFiles(ByVal paths As IEnumerable(Of String), Optional ByVal searchOption As SearchOption = SearchOption.TargetFile, Optional cancel As Cancel = Nothing) As IEnumerable(Of String)
		Return EnumerateGlobFiles(paths, searchOption, cancel)
	End Function

	''' <summary>
	''' 　指定されたディレクトリおよびサブディレクトリ内のすべてのファイルの名前を返します.
	''' </summary>
	''' <param name="path">ファイル検索を行うディレクトリのパス</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Function EnumerateFiles(ByVal path As String, Optional ByVal searchOption As System.IO.SearchOption =
											System.IO.SearchOption.TopDirectoryOnly, Optional cancel As Cancel = Nothing) As IEnumerable(Of String)

		' パスマッチング拡張
		Dim _path = path
		' Same split as above, but the search that follows uses
		' System.IO.Directory.EnumerateFiles. The pattern therefore follows that API's wildcard
		' rules, and the option is System.IO.SearchOption, not this library's flags.
		Dim _searchPattern = "*"
		' * を含む場合は展開する必要あり
		If Not System.IO.Directory.Exists(path) Then
			If Not String.IsNullOrWhiteSpace(path) Then
				_path = System.IO.Path.GetDirectoryName(path)
				_searchPattern = System.IO.Path.GetFileName(path)
			End If
		End If

		Return EnumerateFiles(_path, _searchPattern, searchOption, cancel)
	End Function

	''' <summary>
	''' 　指定されたディレクトリおよびサブディレクトリ内のすべてのファイルの名前を返します.
	''' </summary>
	''' <param name="path">ファイル検索を行うディレクトリのパス</param>
	''' <param name="searchPattern">パスの条件をサポートしていない検索パターン</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Function GetFiles(ByVal path As String, ByVal searchPattern As String, Optional ByVal searchOption As System.IO.SearchOption =
											  System.IO.SearchOption.TopDirectoryOnly, Optional cancel As Cancel = Nothing) As IEnumerable(Of String)
		Return EnumerateFiles(path, searchPattern, searchOption, cancel)
	End Function

	''' <summary>
	''' 　指定されたディレクトリおよびサブディレクトリ内のすべてのファイルの名前を返します.
	''' </summary>
	''' <param name="path">ファイル検索を行うディレクトリのパス</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Function GetFiles(ByVal path As String, Optional ByVal searchOption As System.IO.SearchOption =
											  System.IO.SearchOption.TopDirectoryOnly, Optional cancel As Cancel = Nothing) As IEnumerable(Of String)
		Return EnumerateFiles(path, searchOption, cancel)
	End Function


	''' <summary>
	''' 　指定されたファイルとディレクトリの一覧についてある条件に一致するすべてのファイルの名前を返します.
	''' </summary>
	''' <param name="paths">ファイル検索を行うファイルとディレクトリの一覧</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Function GetFiles(ByVal paths As IEnumerable(Of String), Optional ByVal searchOption As System.IO.SearchOption =
											  System.IO.SearchOption.TopDirectoryOnly, Optional cancel As Cancel = Nothing) As IEnumerable(Of String)
		Return EnumerateFiles(paths, searchOption, cancel)
	End Function


	''' <summary>
	''' 　指定されたディレクトリおよびサブディレクトリ内のすべてのファイルの名前を返します.
	''' </summary>
	''' <param name="path">ファイル検索を行うディレクトリのパス</param>
	''' <param name="searchPattern">パスの条件をサポートしていない検索パターン</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Iterator Function EnumerateFiles(ByVal path As String, ByVal searchPattern As String, Optional ByVal searchOption As System.IO.SearchOption =
											System.IO.SearchOption.TopDirectoryOnly, Optional cancel As Cancel = Nothing) As IEnumerable(Of String)

		' A local Cancel replaces Nothing, so the per-file check needs no null test.
		If cancel Is Nothing Then
			cancel = New Cancel()
		End If
		' The default filter returns names exactly as Directory.EnumerateFiles produces them.
		Dim osDependSelector As Func(Of String, String) =
			Function(fileName)
				Return fileName
			End Function
		' Used only when the search runs on ".". Results then start with .\, and Substring(2)
		' removes those two characters, so .\sub\a.txt becomes sub\a.txt.
		Dim osDependTrimmer As Func(Of String, String) =
			Function(fileName)
				' カレントディレクトリを示す先頭の ".\" を取り除く
				Return fileName.Substring(2)
			End Function
		Dim filter As Func(Of String, String) = osDependSelector

		Dim currentPath As String = path
		' A blank path searches the current directory. Example: EnumerateFiles("report.txt") has
		' no directory part, so the search runs in . and yields report.txt rather than
		' .\report.txt.
		If (String.IsNullOrWhiteSpace(currentPath)) Then
			currentPath = "."
			filter = osDependTrimmer
		End If

		' Directory.EnumerateFiles is itself lazy, so cancellation is checked between files as
		' they arrive.
		For Each fileName As String In System.IO.Directory.EnumerateFiles(currentPath, searchPattern, searchOption)

			If cancel.Request Then
				Exit For
			End If
			Yield filter(fileName)
		Next

	End Function

	''' <summary>
	''' 指定されたディレクトリにある条件に一致するすべてのファイルの名前を返します.
	''' </summary>
	''' <param name="paths">条件に一致するファイルを検索するパスの一覧</param>
	''' <param name="searchOption">
	''' 検索操作に、現在のディレクトリだけを含めるか、サブディレクトリも含めるかを
	''' 指定する SearchOption 値のひとつ
	''' </param>
	''' <param name="cancel">検索を途中中止する要求を行う.</param>
	''' <returns></returns>
	Public Shared Iterator Function EnumerateFiles(ByVal paths As IEnumerable(Of String), Optional ByVal searchOption As System.IO.SearchOption =
											System.IO.SearchOption.TopDirectoryOnly, Optional cancel As Cancel = Nothing) As IEnumerable(Of String)

		' パスマッチング拡張
		For Each pathInfo In paths
			' Each path goes through the splitting overload, and the results are chained in list
			' order.
			For Each info In EnumerateFiles(pathInfo, searchOption, cancel)
				Yield info
			Next
		Next
	End Function

	''' <summary>
	''' 指定されたパスリストおよびサブフォルダーに存在するすべてのファイル・フォルダー情報を正規化し,一意の一覧を返します.
	''' </summary>
	''' <param name="fileInfos">正規化し,一意の一覧を取得するフォルダー一覧</param>
	''' <returns></returns>
	Public Shared Iterator Function EnumerateNormalizeUniqueFullPath(ByVal fileInfos As IEnumerable(Of Folder.FileInfo)) As IEnumerable(Of Folder.FileInfo)
		' The Dictionary serves as a set of full paths already yielded. Its default comparer is
		' case-sensitive, so paths that differ only in letter case are both kept.
		Dim hashCodeList As New Dictionary(Of String, Boolean)

		For Each item In fileInfos
			' Duplicates are detected on the normalized copy, so a relative path and an absolute
			' path to the same entry collapse into the first one seen. Later items with the same
			' full path are dropped, and first occurrences keep their order.
			Dim info = item.NormalizeFolderName()
			If hashCodeList.ContainsKey(info.FolderFileName) Then
				Continue For
			End If
			hashCodeList(info.FolderFileName) = True
			Yield info
		Next

	End Function

	''' <summary>
	''' 指定されたパスリストおよびサブフォルダーに存在するすべてのファイル・フォルダー情報を正規化し,一意の一覧を返します.
	''' </summary>
	''' <param name="paths">正規化し,一意の一覧を取得するフォルダー一覧</param>
	''' <returns></returns>
	Public Shared Iterator Function EnumerateNormalizeUniqueFullPath(ByVal paths As IEnumerable(Of String)) As IEnumerable(Of String)
		Dim hashCodeList As New Dictionary(Of String, Boolean)

		For Each item In paths
			' GetFullPath resolves relative paths against the current directory and removes . and
			' .. parts, so .\a and a give the same key.
			Dim fullPath = System.IO.Path.GetFullPath(item)
			If hashCodeList.ContainsKey(fullPath) Then
				Continue For
			End If
			hashCodeList(fullPath) = True
			' The normalized path is yielded, not the original string.
			Yield fullPath
		Next

	End Function

End Class
End Namespace
