''' <summary>
''' ユーザーデータのキーを変換前文字列、値を変換後文字列として、キーの並び順に文字列を置換するマクロ。
''' </summary>
Public Class MacroMethod_StrConvByUserData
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

        Dim ud = mMacroClass.UserDataMacro.UserData
        If Not ud.Exists(aArg(1)) OrElse ud.DataType(aArg(1)) <> DataClass.eDataType.Thread Then
            Throw New AppException(String.Format("{0}マクロの引数で指定されたユーザーデータが存在しません。 {1}", mMacroName, aArg(1)))
        End If

        Dim result As String = aArg(0)
        Dim dc As DataClass = ud.Thread(aArg(1))
        For Each lKey As String In dc.Key
            If lKey <> "" AndAlso dc.DataType(lKey) = DataClass.eDataType.Data Then
                result = result.Replace(lKey, dc.DataValue(lKey))
            End If
        Next
        Return result
    End Function

End Class
