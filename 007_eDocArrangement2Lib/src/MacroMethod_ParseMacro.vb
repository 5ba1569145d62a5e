''' <summary>
''' 引数の文字列をマクロ文として解析し、展開した結果を返すマクロ。
''' </summary>
Public Class MacroMethod_ParseMacro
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

        Return mMacroClass.ParseMacro(aArg(0))
    End Function

End Class
