''' <summary>
''' ユーザーデータをフィールドの区切りが一定の文字列のファイルに書き込むマクロ。READ_CSV_FILEの対。
''' </summary>
Public Class MacroMethod_WriteCsvFile
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(aMacroClass As AppMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        If aArg.Count < 3 OrElse 6 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は3～6個指定してください。", mMacroName))
        End If

        If Not mMacroClass.UserDataMacro.UserData.Exists(aArg(1)) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定されたユーザーデータが存在しません。 {1}", mMacroName, aArg(1)))
        End If
        Dim dc As DataClass = mMacroClass.UserDataMacro.UserData.Thread(aArg(1))

        mMacroClass.WriteSvFileFromDataClass(dc, aArg(0), aArg(2), If(3 < aArg.Count, aArg(3), ""), If(4 < aArg.Count, aArg(4), ""), If(5 < aArg.Count, aArg(5), ""))

        Return ""
    End Function

End Class
