' Refreshes the state of one signature on a page chosen by the leading arguments, and returns an
' empty string. The first argument sets the count: 4 when it is "#page" in any case, and 2
' otherwise. Signature numbers are 1-based.
Imports BelvoRo

Public Class MacroMethod_DwUpdateSignatureStatus
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String

        Dim lRet As String = ""

        Dim lDataType As Integer = 0
        Dim lPage As DocuWorksPage = Nothing
        Dim lStartNo As Integer = 0

        If aArg(0).ToLower = "#page" Then
            '第1引数が#Pageの場合
            If aArg.Count <> 4 Then
                Throw New AppException(String.Format("#Pageを指定した場合は{0}マクロの引数は4個指定してください。", mMacroName))
            End If
        Else
            If aArg.Count <> 2 Then
                Throw New AppException(String.Format("#Pageを省略した場合は{0}マクロの引数は2個指定してください。", mMacroName))
            End If
        End If

        '第1引数解析
        Call mMacroClass.PageCommon(aArg, lRet, lDataType, lPage, lStartNo, 2)

        '署名No引数
        Dim lSignatureNoStr As String = aArg(lStartNo)
        Dim lSignatureNo As Integer = 0
        ' Rejects non-integers and values below 1; "0" and "a" fail, "2" passes. A failed parse
        ' leaves lSignatureNo at 0, so either test alone rejects it.
        If (Integer.TryParse(lSignatureNoStr, lSignatureNo) = False) Or (1 > lSignatureNo) Then
            Throw New AppException(String.Format("{0}マクロの引数の署名Noは1以上の数値を指定してください。 ""{1}""", mMacroName, lSignatureNoStr))
        End If

        Try
            ' A number above the page's signature count fails; for example, number 4 on a page
            ' with 3 signatures.
            If lPage.Signatures.Count < lSignatureNo Then
                Throw New AppException(String.Format("指定された署名Noは存在しません。 ""{0}""", lSignatureNo))
            End If

            '署名更新
            lPage.Signatures(lSignatureNo).Update()

            '成功メッセージ
            mMacroClass.OutputMessage(String.Format("指定された署名の状態を更新しました。"))

        Catch lExcept As DocuWorksException
            mMacroClass.DocuWorksExceptionProc(lExcept, "")
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

        Return ""

    End Function

End Class
