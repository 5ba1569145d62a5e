' Totals the byte sizes of the files selected by the first macro argument and returns the sum as
' text. That argument is either a folder or a folder plus a file-name pattern. An optional second
' argument, "current" or "sub", chooses whether subfolders are searched. Path parts and the search
' option are resolved first, and then the files are enumerated. Each size is read inside a retry
' wrapper, and a size that cannot be read aborts the whole macro. A missing folder, an unknown
' search option and an empty match all end as an AppException prefixed with the macro name.
Imports System.IO

Public Class MacroMethod_GetFileSize

    Inherits BaseMacroMethodClass

    '-----------------------------------------------------------------------
    ' メンバー変数群
    '-----------------------------------------------------------------------

    ''' <summary>
    ''' マクロクラスです。
    ''' </summary>
    Private mMacroClass As BasicMacroClass

    '-----------------------------------------------------------------------
    ' 関数名 : New
    ' 機能 : コンストラクタ
    ' 引数 : aMacroClass     I - マクロクラスのオブジェクト
    '        aMacroName      I - マクロ名
    ' 返り値 : なし
    ' 機能説明 : 
    ' 備考 : 
    '-----------------------------------------------------------------------
    Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    '-----------------------------------------------------------------------
    ' 関数名 : Method
    ' 機能 : マクロメソッドの実装を行う。
    ' 引数 : aArg I - マクロの引数
    ' 返り値 : マクロの実行結果
    ' 機能説明 : 
    ' 備考 : 
    '-----------------------------------------------------------------------
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' 引数のチェック
        If aArg.Count < 1 OrElse 2 < aArg.Count Then
            ' One or two arguments are accepted; the second defaults to "current" when omitted.
            Throw New AppException(
                String.Format("{0}マクロの引数は1～2個指定してください。", mMacroName))
        End If

        '--- 第1引数はフォルダ、対象ファイルの指定が渡される場合がある
        Dim src As String = aArg(0)

        '--- 第2引数はサブフォルダ検索の指定だが、省略可能
        '--- また、省略された場合は"current"になる
        Dim searchType As String = If(1 < aArg.Count, aArg(1), "current")

        Try
            Dim totalSize As Long

            Dim searchOptionValue As SearchOption = SearchOption.TopDirectoryOnly

            ' ToLower makes the option case-insensitive, so "Current", "SUB" and "sub" are all
            ' accepted.
            Select Case searchType.ToLower()
                Case "current"
                    searchOptionValue = SearchOption.TopDirectoryOnly
                Case "sub"
                    searchOptionValue = SearchOption.AllDirectories
                Case Else
                    ' A plain Exception is thrown here; the outer Catch turns it into an
                    ' AppException with the macro name.
                    Throw New Exception(String.Format("サブフォルダ検索指定は Current または Sub を指定してください。 {0}", searchType))
            End Select

            Dim folderPath As String = "."
            Dim filePattern As String = "*"

            ' A folder path means all files ("*"). Otherwise the last part becomes the pattern.
            ' For example, "C:\data\*.pdf" gives folder "C:\data" and pattern "*.pdf".
            If Directory.Exists(src) Then
                '--- フォルダだけの指定の場合
                folderPath = src
            Else
                '-- ファイル名の指定がある場合
                folderPath = Path.GetDirectoryName(src)
                filePattern = Path.GetFileName(src)
            End If

            ' A bare name such as "*.pdf" yields an empty directory part, so the current directory
            ' is searched.
            If 0 = folderPath.Length Then
                '--- フォルダの指定がない場合、カレントディレクトリ
                folderPath = "."
            End If

            ' The check is on the folder, not the pattern; an unmatched pattern is caught after
            ' the loop instead.
            If Not Directory.Exists(folderPath) Then
                Throw New Exception(String.Format("指定されたファイルが存在しません。 {0}", src))
            End If

            totalSize = 0

            Dim fileCount As Integer = 0

            ' Files are enumerated lazily. With "sub", matches in every subfolder are included.
            For Each fileName As String In Directory.EnumerateFiles(folderPath, filePattern, searchOptionValue)
                ' The lambda returns False when FileInfo.Length throws. If Retry reports failure,
                ' the macro stops with the file's name.
                If Not CommonLibClass.Retry(
                       Function()
                           Dim fileSize As Long = 0

                           Try
                               fileSize = New FileInfo(fileName).Length

                           Catch
                               Return False
                           End Try

                           ' The addition happens only after a successful read, so a failed
                           ' attempt adds nothing to totalSize.
                           totalSize = totalSize + fileSize

                           Return True
                       End Function) Then
                    Throw New Exception(String.Format("ファイルサイズの取得に失敗しました。 {0}", fileName))
                End If
                ' The files are counted so that an empty match can be told apart from files of
                ' zero size.
                fileCount = fileCount + 1
            Next

            ' Zero matches raise the same error as a missing folder. A single empty file gives
            ' fileCount 1 and returns "0".
            If fileCount = 0 Then
                Throw New Exception(String.Format("指定されたファイルが存在しません。 {0}", src))
            End If

            ' The result is the byte total as a decimal string. For example, files of 100 and 250
            ' bytes give "350".
            Return totalSize.ToString()
        Catch ex As Exception
            ' Every failure, including the ones thrown above, is reported as an AppException with
            ' the macro name prefix.
            Throw New AppException(
                    String.Format("{0}マクロ: {1}", mMacroName, ex.Message))
        End Try
    End Function

End Class
