' Copies and moves single files, with a chosen policy for a destination that already exists: pick
' a numbered free name, overwrite through a renamed backup, skip, or fail. It also grants an
' account file system rights on a file, on wildcard matches, or on a whole folder tree. The string
' overloads of CopyFile and MoveFile turn case-insensitive option words into the enums and pass
' them to the enum overloads. Those overloads validate, create the destination folder, settle name
' conflicts and run each create, move, copy and delete through CommonLibClass.Retry, taking its
' Boolean result as success. A Finally block then deletes the backup after success, or removes the
' new destination and restores the backup after failure. In each method, the local thrownException
' is shared by the retry lambdas so the last captured error can be quoted in the thrown message.
Imports System.IO
Imports System.Security.AccessControl

''' <summary>
''' Every member outside the nested Result class is Shared, so callers use these operations without
''' creating an instance.
''' </summary>
Public Class FileSystem2

  ''' <summary>
  ''' 「コピー先ファイル既存時の挙動」列挙型。
  ''' </summary>
  Public Enum BehaviorWhenFileExists
    ''' <summary>
    ''' 連番を付ける。
    ''' </summary>
    SeqNo = 0

    ''' <summary>
    ''' 上書きする。
    ''' </summary>
    Overwrite = 1

    ''' <summary>
    ''' 何もしない。
    ''' </summary>
    DoNothing = 2

    ''' <summary>
    ''' エラー。
    ''' </summary>
    [Error] = 3
  End Enum

  ''' <summary>
  ''' 「コピー先タイプ」列挙型。
  ''' </summary>
  Public Enum DestinationType
    ''' <summary>
    ''' ファイル。
    ''' </summary>
    File = 0

    ''' <summary>
    ''' フォルダ。
    ''' </summary>
    Folder = 1
  End Enum

  ''' <summary>
  ''' 「移動方式」列挙型。
  ''' </summary>
  Public Enum MoveMethod
    ''' <summary>
    ''' 直ちに移動する。
    ''' </summary>
    Move = 0

    ''' <summary>
    ''' コピー後に削除する。
    ''' </summary>
    CopyDelete = 1
  End Enum

  ''' <summary>
  ''' ファイルコピー結果クラス。
  ''' </summary>
  Public Class Result
    ''' <summary>
    ''' コピー先ファイル名。
    ''' </summary>
    Private _DestinationFileName As String

    ''' <summary>
    ''' メッセージ。
    ''' </summary>
    Private _Message As String

    ''' <summary>
    ''' コピー先ファイル名を返す。
    ''' </summary>
    ''' <returns>コピー先ファイル名</returns>
    Public ReadOnly Property DestinationFileName() As String
      Get
        Return _DestinationFileName
      End Get
    End Property

    ''' <summary>
    ''' メッセージを返す。
    ''' </summary>
    ''' <returns>メッセージ</returns>
    Public ReadOnly Property Message() As String
      Get
        Return _Message
      End Get
    End Property

    ''' <summary>
    ''' コンストラクタ。
    ''' </summary>
    ''' <param name="destinationFileName">コピー先ファイル名</param>
    ''' <param name="message">メッセージ</param>
    Public Sub New(destinationFileName As String, message As String)
      ' Both values are set only here and exposed through read-only properties, so a Result never
      ' changes after it is returned.
      _DestinationFileName = destinationFileName
      _Message = message
    End Sub
  End Class

  ''' <summary>
  ''' ファイルをコピーする。
  ''' </summary>
  ''' <param name="sourceFileName">コピー元ファイル名</param>
  ''' <param name="destinationFileName">コピー先ファイル名もしくはフォルダ名</param>
  ''' <param name="behaviorWhenFileExists">コピー先ファイル既存時の挙動。seqno:連番を付ける（デフォルト）。overwrite:上書きする。donothing:何もしない。error:エラー。</param>
  ''' <param name="destinationType">コピー先タイプ。file:ファイル（デフォルト）。folder:フォルダ。</param>
  ''' <returns>コピー先ファイル名</returns>
  Public Shared Function CopyFile(sourceFileName As String, destinationFileName As String, behaviorWhenFileExists As String, destinationType As String) As Result
    ' 共通情報。
    Dim _behaviorWhenFileExists As BehaviorWhenFileExists = FileSystem2.BehaviorWhenFileExists.SeqNo
    Dim _destinationType As DestinationType = FileSystem2.DestinationType.File

    ' Matching is case-insensitive, so "OverWrite" selects Overwrite, and an empty string falls
    ' back to SeqNo. The argument must not be Nothing, because calling ToLower on Nothing throws
    ' NullReferenceException.
    Select Case behaviorWhenFileExists.ToLower()
      Case "seqno", "" '空文字列は初期値(SeqNo)とする。
        _behaviorWhenFileExists = FileSystem2.BehaviorWhenFileExists.SeqNo
      Case "overwrite"
        _behaviorWhenFileExists = FileSystem2.BehaviorWhenFileExists.Overwrite
      Case "donothing"
        _behaviorWhenFileExists = FileSystem2.BehaviorWhenFileExists.DoNothing
      Case "error"
        _behaviorWhenFileExists = FileSystem2.BehaviorWhenFileExists.Error
      Case Else
        ' Any other word, for example "skip", throws here before anything on disk is touched.
        Throw New Exception(String.Format("「移動先ファイル既存時の挙動」に使用できない値が指定されています。 {0}", behaviorWhenFileExists))
    End Select

    ' Parsed the same way as above. For example, "FOLDER" selects Folder and "" selects File.
    Select Case destinationType.ToLower()
      Case "file", "" '空文字列は初期値(file)とする。
        _destinationType = FileSystem2.DestinationType.File
      Case "folder"
        _destinationType = FileSystem2.DestinationType.Folder
      Case Else
        Throw New Exception(String.Format("「移動先タイプ」に使用できない値が指定されています。 {0}", destinationType))
    End Select

    ' All file handling happens in the enum overload; this overload only translates the option
    ' text.
    Return CopyFile(sourceFileName, destinationFileName, _behaviorWhenFileExists, _destinationType)
  End Function

  ''' <summary>
  ''' ファイルをコピーする。
  ''' </summary>
  ''' <param name="sourceFileName">コピー元ファイル名</param>
  ''' <param name="destinationFileName">コピー先ファイル名もしくはフォルダ名</param>
  ''' <param name="behaviorWhenFileExists">コピー先ファイル既存時の挙動</param>
  ''' <param name="destinationType">コピー先タイプ</param>
  ''' <returns>コピー先ファイル名</returns>
  Public Shared Function CopyFile(sourceFileName As String, destinationFileName As String, Optional behaviorWhenFileExists As BehaviorWhenFileExists = FileSystem2.BehaviorWhenFileExists.SeqNo, Optional destinationType As DestinationType = FileSystem2.DestinationType.File) As Result
    ' 共通情報。
    Dim thrownException As Exception = Nothing
    ' _needOverwrite is set only by the Overwrite case. _moveToCopy stays "" unless an existing
    ' destination was renamed to a backup, and the Finally block relies on that empty value to
    ' know that there is no backup to delete or restore.
    Dim _needOverwrite As Boolean = False
    Dim _moveToCopy As String = ""

    ' IsDefined rejects integers cast into the enum that have no named member. For example,
    ' CType(7, BehaviorWhenFileExists) throws here.
    If Not [Enum].IsDefined(GetType(BehaviorWhenFileExists), behaviorWhenFileExists) Then
      Throw New Exception(String.Format("「コピー先ファイル既存時の挙動」に使用できない値が指定されています。 {0}", behaviorWhenFileExists.ToString()))
    End If

    If Not [Enum].IsDefined(GetType(DestinationType), destinationType) Then
      Throw New Exception(String.Format("「コピー先タイプ」に使用できない値が指定されています。 {0}", destinationType.ToString()))
    End If

    ' An empty source is a quiet no-op rather than an error. Callers can recognise it by the empty
    ' DestinationFileName in the returned Result.
    If 0 = sourceFileName.Length Then
      ' コピー元ファイル名が空文字列だった場合は何もしない。
      Return New Result("", "コピー元ファイル名が空文字列だった為、ファイルコピーは行いません。")
    End If

    ' A missing source throws before the destination folder is created, so this failure leaves
    ' nothing behind on disk.
    If Not File.Exists(sourceFileName) Then
      ' コピー元ファイル存在無し。
      Throw New Exception(String.Format("コピー元ファイルが存在しません。 {0}", sourceFileName))
    End If

    ' For example, source "C:\in\a.txt" with destination "D:\out" becomes "D:\out\a.txt". Every
    ' later step works on this rebuilt path.
    If FileSystem2.DestinationType.Folder = destinationType Then
      ' 「コーピー先タイプ」がフォルダ指定だった場合は、コピー元ファイルのファイル名を使用する。
      destinationFileName = String.Format("{0}\{1}", destinationFileName, Path.GetFileName(sourceFileName))
    End If

    ' For a bare name such as "a.txt", GetDirectoryName gives "". In that case no folder is
    ' created, and the later name building adds no folder prefix, so the relative name is kept.
    Dim folder As String = Path.GetDirectoryName(destinationFileName)
    If 0 < folder.Length Then
      If Not Directory.Exists(folder) Then
        ' フォルダ無し。
        If Not CommonLibClass.Retry(
          Function() As Boolean
            ' フォルダを作成。
            Try
              Directory.CreateDirectory(folder)
            Catch ex As Exception
              thrownException = ex
              Return False
            End Try

            Return True
          End Function) Then
          ' The ?. operators keep the message buildable even if thrownException was never set, in
          ' which case the type and message parts come out empty.
          Throw New Exception(String.Format("コピー先フォルダの作成に失敗しました。 {0} ({1}: {2})", folder, thrownException?.GetType().FullName, thrownException?.Message))
        End If
      End If
    End If

    Select Case behaviorWhenFileExists
      ' For "D:\out\a.txt": if it exists and "D:\out\a_0001.txt" also exists, the loop settles on
      ' "D:\out\a_0002.txt". The D4 format pads to four digits, and numbers from 10000 on simply
      ' print with five digits.
      Case FileSystem2.BehaviorWhenFileExists.SeqNo
        ' 「コピー先ファイル既存時の挙動」が連番を付ける場合は連番処理。
        Dim _destinationFileName As String = Path.GetFileNameWithoutExtension(destinationFileName)
        Dim ext As String = Path.GetExtension(destinationFileName)
        Dim newDestinationFileName As String = ""
        If 0 < folder.Length Then
          ' GetFileNameWithoutExtension drops the directory, so the folder is put back before the
          ' suffix is appended.
          _destinationFileName = String.Format("{0}\{1}", folder, _destinationFileName)
        End If
        Dim i As Integer = 0
        Do
          If 0 < i Then
            newDestinationFileName = String.Format("{0}_{1:D4}{2}", _destinationFileName, i, ext)
          Else
            newDestinationFileName = destinationFileName
          End If
          If Not File.Exists(newDestinationFileName) Then
            Exit Do
          End If
          i += 1
        Loop

        destinationFileName = newDestinationFileName

      ' Only the flag is set here; the existing file is renamed after this Select, once the final
      ' destination name is fixed.
      Case FileSystem2.BehaviorWhenFileExists.Overwrite
        ' 「コピー先ファイル既存時の挙動」が上書きする場合はコピー先を退避する為のフラグを立てる。
        _needOverwrite = True

      ' The existing file is left alone, and its path is still returned as DestinationFileName, so
      ' only the Message tells a skip apart from a real copy.
      Case FileSystem2.BehaviorWhenFileExists.DoNothing
        ' 「コピー先ファイル既存時の挙動」が何もしない場合はコピー先ファイル存在チェック。
        If File.Exists(destinationFileName) Then
          ' コピー先ファイル存在。
          Return New Result(destinationFileName, String.Format("コピー先ファイルが存在する為、ファイルコピーは行いません。 {0} → {1}", sourceFileName, destinationFileName))
        End If

      ' This throws after the destination folder may already have been created, but before any
      ' file is changed.
      Case FileSystem2.BehaviorWhenFileExists.Error
        ' 「コピー先ファイル既存時の挙動」がエラーの場合もコピー先ファイル存在チェック。
        If File.Exists(destinationFileName) Then
          ' コピー先ファイル存在。
          Throw New Exception(String.Format("コピー先ファイルが存在します。 {0} → {1}", sourceFileName, destinationFileName))
        End If
    End Select

    If _needOverwrite Then
      ' 上書きフラグが立っている場合はコピー先ファイルを、
      ' コピー先ファイル + "_copy_" + 連番 に退避する。
      If File.Exists(destinationFileName) Then
        ' The backup name is built like the SeqNo name but with "_copy_". Because i = 0 tests the
        ' destination itself, which exists, the first usable candidate is normally
        ' "a_copy_0001.txt" for "a.txt".
        Dim _destinationFileName As String = Path.GetFileNameWithoutExtension(destinationFileName)
        Dim ext As String = Path.GetExtension(destinationFileName)
        Dim newDestinationFileName As String = ""
        If 0 < folder.Length Then
          _destinationFileName = String.Format("{0}\{1}", folder, _destinationFileName)
        End If
        Dim i As Integer = 0
        Do
          If 0 < i Then
            newDestinationFileName = String.Format("{0}_copy_{1:D4}{2}", _destinationFileName, i, ext)
          Else
            newDestinationFileName = destinationFileName
          End If
          If Not File.Exists(newDestinationFileName) Then
            Exit Do
          End If
          i += 1
        Loop

        _moveToCopy = newDestinationFileName

        ' The existing destination must be moved away first, because File.Copy with two arguments
        ' refuses to overwrite. An exception thrown here comes before the Try below, so none of
        ' the Finally cleanup runs for this failure.
        If Not CommonLibClass.Retry(
          Function() As Boolean
            ' コピー先ファイルが既存の場合は一旦退避。
            Try
              File.Move(destinationFileName, _moveToCopy)
            Catch ex As Exception
              thrownException = ex
              Return False
            End Try

            Return True
          End Function) Then
          Throw New Exception(String.Format("コピー先ファイルの退避リトライに失敗しました。 {0} → {1} ({2}: {3})", sourceFileName, destinationFileName, thrownException?.GetType().FullName, thrownException?.Message))
        End If
      End If
    End If

    ' isSucceed starts False, so any exception inside the Try leaves it False and the Finally
    ' block takes the rollback branch.
    Dim isSucceed As Boolean = False
    Try
      ' コピー元ファイル → コピー先ファイル。
      isSucceed = CommonLibClass.Retry(
       Function() As Boolean
         ' コピー元ファイル → コピー先ファイル。
         Try
           ' The name is free at this point: SeqNo chose an unused name, DoNothing and Error
           ' returned or threw if it existed, and Overwrite renamed the old file.
           File.Copy(sourceFileName, destinationFileName)
         Catch ex As Exception
           thrownException = ex
           Return False
         End Try

         Return True
       End Function)
      If Not isSucceed Then
        Throw New Exception(String.Format("ファイルのコピーリトライに失敗しました。 {0} → {1} ({2}: {3})", sourceFileName, destinationFileName, thrownException?.GetType().FullName, thrownException?.Message))
      End If
      ' The Return still passes through Finally, so on success the backup is deleted before the
      ' Result reaches the caller.
      Return New Result(destinationFileName, String.Format("{0} から {1} へコピーしました。", sourceFileName, destinationFileName))
    Finally
      ' The empty Catch at the end stops a cleanup error from replacing the copy exception or the
      ' returned Result. The Boolean results of the cleanup Retry calls are likewise ignored.
      Try
        If isSucceed Then
          ' コピーに成功。
          If 0 < _moveToCopy.Length AndAlso File.Exists(_moveToCopy) Then
            ' （コピー先ファイル退避済の場合は）退避したコピー先ファイルを削除。
            CommonLibClass.Retry(
            Function() As Boolean
              ' 退避したコピー先ファイルを削除。
              Try
                File.Delete(_moveToCopy)
              Catch ex As Exception
                thrownException = ex
                Return False
              End Try

              Return True
            End Function)
          End If
        Else
          ' コピーに失敗。
          ' コピー先ファイルの退避で失敗した場合でもここに来ることが有り得る。
          If File.Exists(destinationFileName) Then
            ' （コピー先ファイルの退避で失敗している場合でも、コピー先ファイル退避前に失敗していた可能性があるので）
            ' コピー先ファイルが存在している場合はコピー先ファイルを削除。
            CommonLibClass.Retry(
            Function() As Boolean
              ' コピー先ファイルを削除。
              Try
                ' This Catch keeps no exception, so thrownException still holds the cause of the
                ' copy failure.
                File.Delete(destinationFileName)
              Catch
                Return False
              End Try

              Return True
            End Function)
          End If

          ' The restore runs only when the destination name is free, so it never overwrites a
          ' file. For example, after a failed copy to "a.txt", "a_copy_0001.txt" is renamed back
          ' to "a.txt".
          If 0 < _moveToCopy.Length AndAlso File.Exists(_moveToCopy) AndAlso Not File.Exists(destinationFileName) Then
            ' （コピー先ファイル退避済で）退避したコピー先ファイルがあり、コピー先ファイルが存在しない場合は、
            ' 退避したコピー先ファイルをコピー先ファイル名に戻す。
            CommonLibClass.Retry(
            Function() As Boolean
              ' コピー先ファイル名に戻す。
              Try
                File.Move(_moveToCopy, destinationFileName)
              Catch ex As Exception
                thrownException = ex
                Return False
              End Try

              Return True
            End Function)
          End If
        End If
      Catch
      End Try
    End Try
  End Function

  ''' <summary>
  ''' ファイルを移動する。
  ''' </summary>
  ''' <param name="sourceFileName">移動元ファイル名</param>
  ''' <param name="destinationFileName">移動先ファイル名もしくはフォルダ名</param>
  ''' <param name="behaviorWhenFileExists">移動先ファイル既存時の挙動。seqno:連番を付ける（デフォルト）。overwrite:上書きする。donothing:何もしない。error:エラー。</param>
  ''' <param name="destinationType">移動先タイプ。file:ファイル（デフォルト）。folder:フォルダ。</param>
  ''' <param name="moveMethod">移動方式。copydelete:コピー後に削除する（デフォルト）。move:直ちに移動する。</param>
  ''' <returns>移動先ファイル名</returns>
  Public Shared Function MoveFile(sourceFileName As String, destinationFileName As String, behaviorWhenFileExists As String, destinationType As String, moveMethod As String) As Result
    ' 共通情報。
    Dim _behaviorWhenFileExists As BehaviorWhenFileExists = FileSystem2.BehaviorWhenFileExists.SeqNo
    Dim _destinationType As DestinationType = FileSystem2.DestinationType.File
    ' This initial Move value is never used: every accepted word below assigns _moveMethod, and ""
    ' maps to CopyDelete, matching the enum overload's default.
    Dim _moveMethod As MoveMethod = FileSystem2.MoveMethod.Move

    Select Case behaviorWhenFileExists.ToLower()
      Case "seqno", "" '空文字列は初期値(SeqNo)とする。
        _behaviorWhenFileExists = FileSystem2.BehaviorWhenFileExists.SeqNo
      Case "overwrite"
        _behaviorWhenFileExists = FileSystem2.BehaviorWhenFileExists.Overwrite
      Case "donothing"
        _behaviorWhenFileExists = FileSystem2.BehaviorWhenFileExists.DoNothing
      Case "error"
        _behaviorWhenFileExists = FileSystem2.BehaviorWhenFileExists.Error
      Case Else
        Throw New Exception(String.Format("「移動先ファイル既存時の挙動」に使用できない値が指定されています。 {0}", behaviorWhenFileExists))
    End Select

    Select Case destinationType.ToLower()
      Case "file", "" '空文字列は初期値(file)とする。
        _destinationType = FileSystem2.DestinationType.File
      Case "folder"
        _destinationType = FileSystem2.DestinationType.Folder
      Case Else
        Throw New Exception(String.Format("「移動先タイプ」に使用できない値が指定されています。 {0}", destinationType))
    End Select

    ' "MOVE" selects an in-place File.Move; "copydelete" or "" copies first and deletes the source
    ' afterwards.
    Select Case moveMethod.ToLower()
      Case "copydelete", "" '空文字列は初期値(copydelete)とする。
        _moveMethod = FileSystem2.MoveMethod.CopyDelete
      Case "move"
        _moveMethod = FileSystem2.MoveMethod.Move
      Case Else
        Throw New Exception(String.Format("「移動方式」に使用できない値が指定されています。 {0}", moveMethod))
    End Select

    ' Hands all file work to the enum overload, just as the CopyFile string overload does.
    Return MoveFile(sourceFileName, destinationFileName, _behaviorWhenFileExists, _destinationType, _moveMethod)
  End Function

  ''' <summary>
  ''' ファイルを移動する。
  ''' </summary>
  ''' <param name="sourceFileName">移動元ファイル名</param>
  ''' <param name="destinationFileName">移動先ファイル名もしくはフォルダ名</param>
  ''' <param name="behaviorWhenFileExists">移動先ファイル既存時の挙動</param>
  ''' <param name="destinationType">移動先タイプ</param>
  ''' <param name="moveMethod">移動方式。コピー後に削除する、もしくは、直ちに移動する。デフォルト＝コピー後に削除する。</param>
  ''' <returns>移動先ファイル名</returns>
  Public Shared Function MoveFile(sourceFileName As String, destinationFileName As String, Optional behaviorWhenFileExists As BehaviorWhenFileExists = FileSystem2.BehaviorWhenFileExists.SeqNo, Optional destinationType As DestinationType = FileSystem2.DestinationType.File, Optional moveMethod As MoveMethod = FileSystem2.MoveMethod.CopyDelete) As Result
    ' 共通情報。
    Dim thrownException As Exception = Nothing
    ' These play the same roles as in CopyFile, including the empty _moveToCopy meaning "no
    ' backup".
    Dim _needOverwrite As Boolean = False
    Dim _moveToCopy As String = ""

    If Not [Enum].IsDefined(GetType(BehaviorWhenFileExists), behaviorWhenFileExists) Then
      Throw New Exception(String.Format("「移動先ファイル既存時の挙動」に使用できない値が指定されています。 {0}", behaviorWhenFileExists.ToString()))
    End If

    If Not [Enum].IsDefined(GetType(DestinationType), destinationType) Then
      Throw New Exception(String.Format("「移動先タイプ」に使用できない値が指定されています。 {0}", destinationType.ToString()))
    End If

    ' The third enum is checked the same way as the other two, so an undefined MoveMethod value
    ' throws before any disk access.
    If Not [Enum].IsDefined(GetType(MoveMethod), moveMethod) Then
      Throw New Exception(String.Format("「移動方式」に使用できない値が指定されています。 {0}", moveMethod.ToString()))
    End If

    If 0 = sourceFileName.Length Then
      ' 移動元ファイル名が空文字列だった場合は何もしない。
      Return New Result("", "移動元ファイル名が空文字列だった為、ファイル移動は行いません。")
    End If

    If Not File.Exists(sourceFileName) Then
      ' 移動元ファイル存在無し。
      Throw New Exception(String.Format("移動元ファイルが存在しません。 {0}", sourceFileName))
    End If

    ' As in CopyFile: "D:\out" with source "C:\in\a.txt" becomes "D:\out\a.txt".
    If FileSystem2.DestinationType.Folder = destinationType Then
      ' 「移動先タイプ」がフォルダ指定だった場合は、移動元ファイルのファイル名を使用する。
      destinationFileName = String.Format("{0}\{1}", destinationFileName, Path.GetFileName(sourceFileName))
    End If

    Dim folder As String = Path.GetDirectoryName(destinationFileName)
    If 0 < folder.Length Then
      If Not Directory.Exists(folder) Then
        ' フォルダ無し。
        If Not CommonLibClass.Retry(
          Function() As Boolean
            ' フォルダを作成。
            Try
              Directory.CreateDirectory(folder)
            Catch ex As Exception
              thrownException = ex
              Return False
            End Try

            Return True
          End Function) Then
          Throw New Exception(String.Format("コピー先フォルダの作成に失敗しました。 {0} ({1}: {2})", folder, thrownException?.GetType().FullName, thrownException?.Message))
        End If
      End If
    End If

    Select Case behaviorWhenFileExists
      ' Same numbering as CopyFile. For example, "b.pdf" becomes "b_0001.pdf" when "b.pdf" is
      ' taken.
      Case FileSystem2.BehaviorWhenFileExists.SeqNo
        ' 「移動先ファイル既存時の挙動」が連番を付ける場合は連番処理。
        Dim _destinationFileName As String = Path.GetFileNameWithoutExtension(destinationFileName)
        Dim ext As String = Path.GetExtension(destinationFileName)
        Dim newDestinationFileName As String = ""
        If 0 < folder.Length Then
          _destinationFileName = String.Format("{0}\{1}", folder, _destinationFileName)
        End If
        Dim i As Integer = 0
        Do
          If 0 < i Then
            newDestinationFileName = String.Format("{0}_{1:D4}{2}", _destinationFileName, i, ext)
          Else
            newDestinationFileName = destinationFileName
          End If
          If Not File.Exists(newDestinationFileName) Then
            Exit Do
          End If
          i += 1
        Loop

        destinationFileName = newDestinationFileName

      Case FileSystem2.BehaviorWhenFileExists.Overwrite
        ' 「移動先ファイル既存時の挙動」が上書きする場合は移動先を退避する為のフラグを立てる。
        _needOverwrite = True

      Case FileSystem2.BehaviorWhenFileExists.DoNothing
        ' 「移動先ファイル既存時の挙動」が何もしない場合は移動先ファイル存在チェック。
        If File.Exists(destinationFileName) Then
          ' 移動先ファイル存在。
          Return New Result(destinationFileName, String.Format("移動先ファイルが存在する為、ファイル移動は行いません。 {0} → {1}", sourceFileName, destinationFileName))
        End If

      Case FileSystem2.BehaviorWhenFileExists.Error
        ' 「移動先ファイル既存時の挙動」がエラーの場合も移動先ファイル存在チェック。
        If File.Exists(destinationFileName) Then
          ' 移動先ファイル存在。
          Throw New Exception(String.Format("移動先ファイルが存在します。 {0} → {1}", sourceFileName, destinationFileName))
        End If
    End Select

    If _needOverwrite Then
      ' 上書きフラグが立っている場合は移動先ファイルを、
      ' 移動先ファイル + "_move_" + 連番 に退避する。
      If File.Exists(destinationFileName) Then
        ' Backups use "_move_" here. For example, an existing "b.pdf" is renamed to
        ' "b_move_0001.pdf" if that name is free.
        Dim _destinationFileName As String = Path.GetFileNameWithoutExtension(destinationFileName)
        Dim ext As String = Path.GetExtension(destinationFileName)
        Dim newDestinationFileName As String = ""
        If 0 < folder.Length Then
          _destinationFileName = String.Format("{0}\{1}", folder, _destinationFileName)
        End If
        Dim i As Integer = 0
        Do
          If 0 < i Then
            newDestinationFileName = String.Format("{0}_move_{1:D4}{2}", _destinationFileName, i, ext)
          Else
            newDestinationFileName = destinationFileName
          End If
          If Not File.Exists(newDestinationFileName) Then
            Exit Do
          End If
          i += 1
        Loop

        _moveToCopy = newDestinationFileName

        ' A failure here throws before the Try below, so the Finally rollback does not run for it.
        If Not CommonLibClass.Retry(
          Function() As Boolean
            ' 移動先ファイルが既存の場合は、移動先ファイル名から退避ファイル名へ一旦移動。
            Try
              File.Move(destinationFileName, _moveToCopy)
            Catch ex As Exception
              thrownException = ex
              Return False
            End Try

            Return True
          End Function) Then
          Throw New Exception(String.Format("移動先ファイルの退避リトライに失敗しました。 {0} → {1} ({2}: {3})", sourceFileName, destinationFileName, thrownException?.GetType().FullName, thrownException?.Message))
        End If
      End If
    End If

    Dim isSucceed As Boolean = False
    Try
      ' 移動元ファイル → 移動先ファイル。
      If FileSystem2.MoveMethod.Move = moveMethod Then
        ' 移動方式が「直ちに移動する。」の場合。
        isSucceed = CommonLibClass.Retry(
         Function() As Boolean
           ' 移動元ファイル → 移動先ファイル。
           Try
             File.Move(sourceFileName, destinationFileName)
           Catch ex As Exception
             thrownException = ex
             Return False
           End Try

           Return True
         End Function)
        If Not isSucceed Then
          Throw New Exception(String.Format("ファイルの移動リトライに失敗しました。 {0} → {1} ({2}: {3})", sourceFileName, destinationFileName, thrownException?.GetType().FullName, thrownException?.Message))
        End If
      Else
        ' 移動方式が「コピー後に削除する。」の場合。
        ' コピー先ファイルを作成。
        isSucceed = CommonLibClass.Retry(
         Function() As Boolean
           ' 移動元ファイル → 移動先ファイル。
           Try
             File.Copy(sourceFileName, destinationFileName)
           Catch ex As Exception
             thrownException = ex
             Return False
           End Try

           Return True
         End Function)
        If Not isSucceed Then
          Throw New Exception(String.Format("ファイルのコピーリトライに失敗しました。 {0} → {1} ({2}: {3})", sourceFileName, destinationFileName, thrownException?.GetType().FullName, thrownException?.Message))
        End If
        ' 移動元ファイルを削除。
        ' 削除に失敗した場合は "エラー" とする。
        isSucceed = CommonLibClass.Retry(
          Function() As Boolean
            ' 移動元を削除。
            Try
              File.Delete(sourceFileName)
            Catch ex As Exception
              thrownException = ex
              Return False
            End Try

            Return True
          End Function)
        If Not isSucceed Then
          Throw New Exception(String.Format("ファイルの削除リトライに失敗しました。 {0} → {1} ({2}: {3})", sourceFileName, destinationFileName, thrownException?.GetType().FullName, thrownException?.Message))
        End If
      End If

      ' As in CopyFile, the Finally block runs before this Result is returned, deleting any backup
      ' first.
      Return New Result(destinationFileName, String.Format("{0} から {1} へ移動しました。", sourceFileName, destinationFileName))
    Finally
      Try
        ' The cleanup mirrors CopyFile: delete the backup on success; on failure, clear the
        ' destination and move the backup back if the name is free.
        If isSucceed Then
          ' 移動に成功。
          If 0 < _moveToCopy.Length AndAlso File.Exists(_moveToCopy) Then
            ' （移動先ファイル退避済の場合は）退避したコピー先ファイルを削除。
            CommonLibClass.Retry(
            Function() As Boolean
              ' 退避したコピー先ファイルを削除。
              Try
                File.Delete(_moveToCopy)
              Catch ex As Exception
                thrownException = ex
                Return False
              End Try

              Return True
            End Function)
          End If
        Else
          ' 移動に失敗。
          ' 移動先ファイルの退避で失敗した場合でもここに来ることが有り得る。
          If File.Exists(destinationFileName) Then
            ' （移動先ファイルの退避で失敗している場合でも、移動先ファイル退避前に失敗していた可能性があるので）
            ' 移動先ファイルが存在している場合はコピー先ファイルを削除。
            CommonLibClass.Retry(
            Function() As Boolean
              ' コピー先ファイルを削除。
              Try
                ' Exceptions here are discarded without being recorded, so thrownException keeps
                ' the original cause.
                File.Delete(destinationFileName)
              Catch
                Return False
              End Try

              Return True
            End Function)
          End If

          If 0 < _moveToCopy.Length AndAlso File.Exists(_moveToCopy) AndAlso Not File.Exists(destinationFileName) Then
            ' （移動先ファイル退避済で）退避したコピー先ファイルがあり、移動先ファイルが存在しない場合は、
            ' 退避したコピー先ファイルをコピー先ファイル名に戻す。
            CommonLibClass.Retry(
            Function() As Boolean
              ' コピー先ファイル名に戻す。
              Try
                File.Move(_moveToCopy, destinationFileName)
              Catch ex As Exception
                thrownException = ex
                Return False
              End Try

              Return True
            End Function)
          End If
        End If
      Catch
      End Try
    End Try
  End Function

  ''' <summary>
  ''' ファイルもしくはフォルダに対象ユーザー（もしくは対象グループ）へのアクセス権を適用する。
  ''' 対象がフォルダの場合はサブフォルダおよびフォルダに含まれるファイルに再帰的にアクセス権を適用する。
  ''' </summary>
  ''' <param name="userOrGroup">ユーザーもしくはグループ名</param>
  ''' <param name="rights">アクセス権</param>
  ''' <param name="fileName">対象ファイル名もしくはフォルダ名</param>
  Public Shared Sub AddRightsToAccessControl(userOrGroup As String, rights As FileSystemRights, fileName As String)
    ' 共通情報。
    Dim fileAccessRule As FileSystemAccessRule = New FileSystemAccessRule(userOrGroup, rights, InheritanceFlags.None, PropagationFlags.None, AccessControlType.Allow)
    ' Files get a rule with no inheritance. Folders get one that ContainerInherit and
    ' ObjectInherit pass down to newly created subfolders and files.
    Dim folderAccessRule As FileSystemAccessRule = New FileSystemAccessRule(userOrGroup, rights, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow)

    ' Handles one path. A path that is neither an existing file nor an existing directory is
    ' skipped silently. Exactly one of fileACL and directoryACL ends up non-Nothing.
    Dim _addRightsToAccessControl As Action(Of String) =
      Sub(_fileName As String)
        Dim fileACL As FileSecurity = Nothing
        Dim directoryACL As DirectorySecurity = Nothing
        If File.Exists(_fileName) Then
          fileACL = File.GetAccessControl(_fileName)
        ElseIf Directory.Exists(_fileName) Then
          directoryACL = Directory.GetAccessControl(_fileName)
        Else
          Return
        End If

        Dim exists As Boolean = False
        Dim rain As Boolean = False
        ' Explicit and inherited rules are both read, with identities translated to NTAccount, so
        ' they can be compared by account name.
        Dim accessRules As AuthorizationRuleCollection = If(fileACL IsNot Nothing, fileACL.GetAccessRules(True, True, GetType(System.Security.Principal.NTAccount)), directoryACL.GetAccessRules(True, True, GetType(System.Security.Principal.NTAccount)))
        For Each accessRule As FileSystemAccessRule In accessRules
          Try
            If accessRule.AccessControlType = AccessControlType.Allow AndAlso DirectCast(accessRule.IdentityReference, System.Security.Principal.NTAccount).Value.ToLower() = userOrGroup.ToLower() Then
              exists = True
              ' A single Allow rule must hold every requested bit. For example, asking for Read Or
              ' Write is satisfied by a FullControl rule, but not by two rules that hold Read and
              ' Write separately.
              If (accessRule.FileSystemRights And rights) = rights Then
                rain = True
                Exit For
              End If
            End If
          Catch
          End Try
        Next

        ' Both branches add the same rule, so in effect the rule is added unless one matching
        ' Allow rule already covers all the requested rights.
        Dim result As Boolean = False
        If exists Then
          'ファイルもしくはフォルダにユーザー（もしくはグループ）が含まれていた場合、
          If Not rain Then
            '(アクセス権が十分でない場合)与えられたアクセス権を設定
            If fileACL IsNot Nothing Then
              ' AddAccessRule merges the given rights into the account's existing Allow rules.
              fileACL.AddAccessRule(fileAccessRule)
            End If
            If directoryACL IsNot Nothing Then
              directoryACL.AddAccessRule(folderAccessRule)
            End If
            result = True
          End If
        Else
          'ユーザー（もしくはグループ）が含まれていない場合はアクセス権を追加
          If fileACL IsNot Nothing Then
            fileACL.AddAccessRule(fileAccessRule)
          End If
          If directoryACL IsNot Nothing Then
            directoryACL.AddAccessRule(folderAccessRule)
          End If
          result = True
        End If

        ' The ACL is written back only when a rule was added, so paths that already have enough
        ' rights are not rewritten.
        If result Then
          If fileACL IsNot Nothing Then
            File.SetAccessControl(_fileName, fileACL)
          End If
          If directoryACL IsNot Nothing Then
            Directory.SetAccessControl(_fileName, directoryACL)
          End If
        End If
      End Sub

    ' A folder is handled first, then every subfolder and every file at any depth, so each item
    ' gets its own explicit rule on top of what inheritance gives.
    If Directory.Exists(fileName) Then
      _addRightsToAccessControl(fileName)
      For Each folder As String In Directory.EnumerateDirectories(fileName, "*", SearchOption.AllDirectories)
        _addRightsToAccessControl(folder)
      Next
      For Each subFile As String In Directory.EnumerateFiles(fileName, "*", SearchOption.AllDirectories)
        _addRightsToAccessControl(subFile)
      Next
    Else
      ' Anything else is read as folder plus file pattern. For example, "C:\data\*.csv" affects
      ' each .csv file directly in C:\data, while a plain file path matches only itself.
      Dim folder As String = Path.GetDirectoryName(fileName)
      Dim filePattern As String = Path.GetFileName(fileName)
      ' A bare pattern such as "*.txt" is searched in the current directory.
      If folder.Length = 0 Then
        folder = "."
      End If
      ' Only files are enumerated here, and Directory.EnumerateFiles throws
      ' DirectoryNotFoundException if the folder part does not exist.
      For Each __fileName As String In Directory.EnumerateFiles(folder, filePattern, SearchOption.TopDirectoryOnly)
        _addRightsToAccessControl(__fileName)
      Next
    End If
  End Sub
End Class
