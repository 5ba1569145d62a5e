Imports System.Windows.Forms

''' <summary>
''' RoundDownマクロのメソッドクラスです。
''' </summary>
Public Class MacroMethod_RoundDown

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
            ' Exactly two arguments: the value and the number of decimal places.
            Throw New AppException(
                String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Dim value As Double

        ' TryParse uses the current culture, so the decimal separator follows the system
        ' settings.
        If Not Double.TryParse(aArg(0), value) Then
            Throw New AppException(
                String.Format("{0}マクロの第1引数は数値を指定してください。", mMacroName))
        End If

        Dim digits As Integer

        If Not Integer.TryParse(aArg(1), digits) Then
            Throw New AppException(
                String.Format("{0}マクロの第2引数は数値を指定してください。", mMacroName))
        End If

        ' The base is kept as a Decimal, so negative digits round down to tens, hundreds and so
        ' on. With digits 2 the base is 100.
        Dim baseValue As Decimal = CDec(10 ^ digits)

        ' Floor moves toward negative infinity. 3.14159 with digits 2 gives Floor(314.159) =
        ' 314, then 3.14; -3.14159 gives -3.15.
        Return (Math.Floor(CDec(value) * baseValue) / baseValue).ToString
    End Function

End Class
