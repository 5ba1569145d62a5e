' Dialog that asks for a product ID and user name. OK formats the entered ID, checks it with
' ProductIdForTreeDBClass and, when it is valid, records it in ProductID, saves the user name and
' hides the form. Cancel or an invalid ID leaves ProductID empty, which callers can read as trial
' use.
Imports eDocArrangement2Lib

Public Class FormProductID

    Private mProductID As String
    Public Property ProductID As String
        Get
            Return mProductID
        End Get
        Set(value As String)
            mProductID = value
        End Set
    End Property

    Private Sub FormProductID_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Reset on every load so a value from an earlier showing is not returned.
            mProductID = ""
            lblMessage.Text = "本製品を購入された方はプロダクトIDを入力してOKボタンを押して下さい。" & Environment.NewLine & Environment.NewLine &
                                "本製品を試用される方はプロダクトIDを入力せずキャンセルボタンを押してください。"
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Try
            Dim mProductIDKai As New ProductIdForTreeDBClass(gConfigCommon, "A2", "PRODUCT_KEY_SECRET_PLACEHOLDER", "PRODUCT_KEY_SALT_PLACEHOLDER")

            If txtProductID.Text = "" Then
                ' The temporary close of the common configuration also happens on this early exit,
                ' matching the call after validation.
                gConfigCommon.CloseTemporarily()
                MsgBox("プロダクトIDを入力してください。", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' Only the formatted form is validated and stored.
            Dim mProductIDFormat As String = mProductIDKai.FormatProductID(txtProductID.Text)

            If mProductIDKai.ValidProductID(mProductIDFormat) Then
                mProductID = mProductIDFormat
                mProductIDKai.SetUserName(txtUserName.Text)
                MsgBox("お買い上げ、ありがとうございます。", MsgBoxStyle.Information)
                Me.Hide()
            Else
                MsgBox("プロダクトIDが間違っています。", MsgBoxStyle.Exclamation)
            End If
            gConfigCommon.CloseTemporarily()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            ' An empty ProductID after Cancel means no purchase was entered.
            mProductID = ""
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
End Class
