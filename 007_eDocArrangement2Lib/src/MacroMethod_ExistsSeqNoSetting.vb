''' <summary>
''' Answers whether a sequential number setting exists by matching the single argument against Text
''' values in AppCommonClass.SequentialNumberListThread through SearchEx. It returns the string
''' "True" or "False"; any other argument count throws AppException.
''' </summary>
Public Class MacroMethod_ExistsSeqNoSetting
    Inherits BaseMacroMethodClass

    ''' <summary>マクロクラス</summary>
    Private mMacroClass As AppMacroClass

    Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        Dim ret As String

        If aArg.Count <> 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", Me.mMacroName))
        End If

        Dim seqNoName As String = aArg(0)
        If AppCommonClass.SequentialNumberListThread.SearchEx(seqNoName, "Text") Is Nothing Then
            ret = "False"
        Else
            ret = "True"
        End If

        Return ret
    End Function
End Class
