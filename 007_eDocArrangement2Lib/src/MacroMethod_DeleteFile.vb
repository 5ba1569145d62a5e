Imports System.IO

''' <summary>
''' DeleteFile マクロのメソッドクラスです。
''' </summary>
Public Class MacroMethod_DeleteFile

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
        If aArg.Count <> 1 Then
            ' Exactly one argument: the file path.
            Throw New AppException(
                String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
        End If

        Dim filePath = aArg(0)

        ' A missing file is not an error: nothing is deleted and no message is written. A
        ' folder path also fails File.Exists, so folders are never deleted here.
        If File.Exists(filePath) Then
            ' No Try surrounds this call, so its exceptions reach the caller unwrapped.
            FileSystemClass.DeleteFile(filePath, 5)
            mMacroClass.OutputMessage(String.Format("{0}を削除しました。", filePath))
        End If

        ' The path is returned whether or not a file was deleted.
        Return filePath
    End Function


End Class
