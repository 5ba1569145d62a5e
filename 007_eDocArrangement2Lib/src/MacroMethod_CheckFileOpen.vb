''' <summary>
''' ファイルが他から開かれていないかを、指定秒数の間リトライしながら調べるマクロ。開ければTrue、開けなければFalseを返す。
''' </summary>
Public Class MacroMethod_CheckFileOpen
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(aMacroClass As AppMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        If aArg.Count <> 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Dim lSecond As Integer
        If Not Integer.TryParse(aArg(1), lSecond) OrElse lSecond < 1 Then
            Throw New AppException(String.Format("{0}マクロの引数のリトライ秒数は1以上の整数で指定してください。 {1}", mMacroName, aArg(1)))
        End If

        Return FileSystemClass.OpenCheck(aArg(0), lSecond).ToString()
    End Function

End Class
