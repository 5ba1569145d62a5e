Imports System.Windows.Forms

''' <summary>
''' InputBoxマクロのメソッドクラスです。
''' </summary>
Public Class MacroMethod_InputBox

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
        Dim resultValue As String

        ' In service mode an empty string is returned at once. This happens before the
        ' argument count is checked, so even a wrong count passes.
        If mMacroClass.ServiceMode Then
            resultValue = ""
            Return resultValue
        End If

        ' 引数のチェック
        If aArg.Count < 1 OrElse aArg.Count > 2 Then
            Throw New AppException(
                String.Format("{0}マクロの引数は1個または2個指定してください。", mMacroName))
        End If

        '--- InputBoxを表示する
        Try
            ' The first argument is the prompt and the second the title. Cancel also returns
            ' an empty string, so the caller cannot tell cancel from empty input.
            resultValue = InputBox(aArg(0), If(1 < aArg.Count, aArg(1), ""))
        Catch ex As Exception When ex.GetType() Is GetType(Exception)
            ' The filter catches only exceptions whose type is exactly Exception. Derived
            ' types pass through unwrapped.
            Throw New AppException(
                String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

        Return resultValue
    End Function

End Class
