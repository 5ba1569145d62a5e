''' <summary>
''' 指定したプリンターが使用できるかを調べるマクロ。使用できればTrue、できなければFalseを返す。
''' </summary>
Public Class MacroMethod_PrinterIsEnabled
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(aMacroClass As AppMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        If aArg.Count <> 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
        End If

        Try
            Return BelvoRo.Printing.PrinterInfo.IsEnabled(aArg(0)).ToString()
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try
    End Function

End Class
