''' <summary>
''' Returns the sequence value most recently recorded under a setting name in the DataManager, such
''' as the padded value MacroMethod_GetSeqNoAndCountUp stores, without advancing anything. It takes
''' exactly one argument and requires the setting to exist. It throws AppException when no
''' SequentialNumber entry has yet been stored under that name.
''' </summary>
Public Class MacroMethod_GetLastSeqNo
    Inherits BaseMacroMethodClass

    ''' <summary>マクロクラス</summary>
    Private mMacroClass As AppMacroClass

    Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' 一度使った連番の番号部分を返す
    ''' </summary>
    Public Overrides Function Method(aArg As List(Of String)) As String
        If aArg.Count <> 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", Me.mMacroName))
        End If

        Dim seqNoName As String = aArg(0)
        If AppCommonClass.SequentialNumberListThread.SearchEx(seqNoName, "Text") Is Nothing Then
            Throw New AppException(String.Format("{0}マクロの連番設定名に指定された連番設定({1})が見つかりません。", Me.mMacroName, seqNoName))
        End If

        If Me.mMacroClass.DataManager.ExistsTypeByName(seqNoName, AppDataManagerClass.enumObjectTypeByName.SequentialNumber) = False Then
            Throw New AppException("「" & seqNoName & "」を指定したGET_SEQ_NO_AND_COUNT_UPが一度も使用されていません。GET_LAST_SEQ_NOマクロは、GET_SEQ_NO_AND_COUNT_UPマクロの使用後に使用可能となります。")
        End If

        Dim ret As String = Me.mMacroClass.DataManager.GetSequentialNumberByName(seqNoName)

        Return ret
    End Function

End Class
