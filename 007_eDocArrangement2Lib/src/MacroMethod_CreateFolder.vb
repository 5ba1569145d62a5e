' Creates the folder named by the single macro argument unless it already exists, reports the
' outcome, and returns the path. An existing folder is not an error, but a file of the same name
' is. Exceptions raised by the file system are wrapped in an AppException with the folder name.
' The AppException thrown for a clashing file passes through unchanged. The message is written
' only after the Try block, so nothing is output when creation fails.
Imports System.IO

''' <summary>
''' CreateFolder マクロのメソッドクラスです。
''' </summary>
Public Class MacroMethod_CreateFolder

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
        ' The base class keeps the name for mMacroName; the macro class is kept for messages.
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
        If aArg.Count <> 1 Then
            ' Exactly one argument, the folder path, is accepted.
            Throw New AppException(
                String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
        End If

        Dim folderPath = aArg(0)
        Dim msg As String = String.Empty

        Try
            ' An existing folder only changes the message; nothing is created.
            If Directory.Exists(folderPath) Then
                '--- 既に作成済みの場合、メッセージを作成する
                msg = String.Format("{0} は既に存在します。", folderPath)
            Else
                '--- 同名のファイルが既に存在する場合
                If File.Exists(folderPath) Then
                    ' A file with the same path blocks creation. This is thrown inside the Try,
                    ' but the When filter below lets it through without rewrapping.
                    Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 同じ名前のファイルが既に存在するため、""{1}"" を作成できません。", mMacroName, folderPath))
                End If

                ' CreateDirectory also creates any missing parent folders along the path.
                Directory.CreateDirectory(folderPath)

                '--- フォルダを作成した場合、メッセージを作成する
                msg = String.Format("{0} を作成しました。", folderPath)
            End If
        Catch ex As Exception When ex.GetType() IsNot GetType(AppException)
            ' Only non-AppException errors, such as access or path-format failures, are wrapped
            ' here, so the file-clash message is not prefixed twice.
            Throw New AppException(
                String.Format("{0}マクロでエラーが発生しました。 {1} フォルダ名 {2}", mMacroName, ex.Message, folderPath))
        End Try

        ' This runs for both the existing-folder and the new-folder outcomes.
        mMacroClass.OutputMessage(msg)

        ' The path is returned as given, whether the folder was created or already existed.
        Return folderPath
    End Function

End Class
