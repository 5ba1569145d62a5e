''' <summary>
''' DeleteFolder マクロのメソッドクラスです。
''' </summary>
Public Class MacroMethod_DeleteFolder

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
    ' 引数 : aMacroClass     I - マクロクラスのインスタンス
    ' 返り値 : なし
    ' 機能説明 : 
    ' 備考 :
    '-----------------------------------------------------------------------
    Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
        ' The name is kept by the base class for error messages.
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
            ' One argument, the folder path, is required.
            Throw New AppException(
                String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
        End If

        Dim folderPath = aArg(0)

        ' A missing folder is not an error: nothing is deleted, nothing is output, and the path is
        ' still returned.
        If IO.Directory.Exists(folderPath) Then
            '--- 削除処理
            Try
                ' FileSystemClass.DeleteFolder is called with the path and the value 5.
                FileSystemClass.DeleteFolder(folderPath, 5)
            Catch ex As Exception
                ' Any failure is wrapped with the macro name, the original message and the folder
                ' path.
                Throw New AppException(
                String.Format("{0}マクロでエラーが発生しました。 {1} フォルダ名 {2}", mMacroName, ex.Message, folderPath))
            End Try

            ' This is reported only after the delete returned without throwing.
            mMacroClass.OutputMessage(String.Format("{0}を削除しました。", folderPath))
        End If

        ' The path is returned whether or not a folder was removed.
        Return folderPath
    End Function

End Class
