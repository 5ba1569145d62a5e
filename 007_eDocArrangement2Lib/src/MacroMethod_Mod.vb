Imports System.Windows.Forms

''' <summary>
''' Modマクロのメソッドクラスです。
''' </summary>
Public Class MacroMethod_Mod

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
        If aArg.Count <> 2 Then
            ' Exactly two arguments: the dividend and the divisor.
            Throw New AppException(
                String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Dim x As Double

        ' TryParse uses the current culture, so the decimal separator follows the system
        ' settings.
        If Not Double.TryParse(aArg(0), x) Then
            Throw New AppException(
                String.Format("{0}マクロの第1引数は数値を指定してください。", mMacroName))
        End If

        Dim y As Double

        If Not Double.TryParse(aArg(1), y) Then
            Throw New AppException(
                String.Format("{0}マクロの第2引数は数値を指定してください。", mMacroName))
        End If

        ' Double Mod keeps the sign of the first argument: 7.5 Mod 2 gives 1.5, and -7 Mod 3
        ' gives -1. A zero divisor gives NaN, not an exception.
        Return (x Mod y).ToString
    End Function

End Class
