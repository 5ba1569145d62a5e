''' <summary>
''' ユーザーデータの値を1行ずつテキストファイルに書き込むマクロ。READ_FILEで読み込んだ形のデータを書き戻す。
''' </summary>
Public Class MacroMethod_WriteFile
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(aMacroClass As AppMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        If aArg.Count < 3 OrElse 4 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は3個または4個指定してください。", mMacroName))
        End If

        Dim FileName As String = aArg(0)
        Dim DataKey As String = aArg(1)
        Dim WriteMode As String = If(aArg.Count = 4 AndAlso aArg(3) <> "", aArg(3), "New")
        If WriteMode.ToLower <> "new" AndAlso WriteMode.ToLower <> "append" Then
            Throw New AppException(String.Format("{0}マクロの引数の書き込みモードに使用できない値が指定されています。 {1}", mMacroName, WriteMode))
        End If

        Dim ud = mMacroClass.UserDataMacro.UserData
        If Not ud.Exists(DataKey) Then
            Return "False"
        End If

        Dim Encode As System.Text.Encoding
        Try
            Encode = BelvoRo.Text.Encoding.GetEncoding(aArg(2))
        Catch
            Throw New AppException(String.Format("{0}マクロの引数のエンコーディングに使用できない値が指定されています。 {1}", mMacroName, aArg(2)))
        End Try

        Try
            Dim fsc As New FileStreamClass()
            fsc.Encoding = Encode
            If ud.DataType(DataKey) = DataClass.eDataType.Thread Then
                Dim dc As DataClass = ud.Thread(DataKey)
                For Each lKey As String In dc.Key
                    If dc.DataType(lKey) = DataClass.eDataType.Data Then
                        fsc.Data.Add(dc.DataValue(lKey))
                    End If
                Next
            Else
                fsc.Data.Add(ud.DataValue(DataKey))
            End If
            fsc.Write(FileName, WriteMode.ToLower = "append")
            Return "True"
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try
    End Function

End Class
