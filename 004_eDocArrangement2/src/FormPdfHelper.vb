' A Windows form takes a PDF path and a page choice (all pages or a typed page) and runs
' BelvoRo.Pdf.Object.CreateRectOnText on a background task, then reports the returned result code
' through the registered message boxes. The running PDF object is kept in mPdf so that closing the
' form can ask it to cancel. mIsCanceled links the closing handler to the write handler: closing
' is held back until the task ends, and then the write handler closes the form itself.
Option Strict On
Public Class FormPdfHelper

    Private WithEvents mMsg As eDocArrangement2Lib.MessageControlClass
    ''' <summary>
    ''' Non-Nothing only while CreateRectOnText is running (or until the catch block clears it after
    ''' a failure); FormClosing uses this to decide whether closing must wait.
    ''' </summary>
    Private mPdf As BelvoRo.Pdf.Object = Nothing
    ''' <summary>
    ''' Set only by FormClosing and never reset, so after a cancel no result is reported and the
    ''' form closes once the task finishes.
    ''' </summary>
    Private mIsCanceled As Boolean = False
    Private Sub FormPdfHelper_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' メッセージ制御クラス設定
        mMsg = New eDocArrangement2Lib.MessageControlClass
        With mMsg
            .Form = Me
            ' The first argument is the key later passed to MessageOut, as in "Err" and "Info"
            ' below.
            .RegisterObject("Err", "MsgBox1", New eDocArrangement2Lib.MsgboxMessage("eDocArrangement2", MessageBoxButtons.OK, MessageBoxIcon.Error, Me))
            .RegisterObject("Info", "MsgBox2", New eDocArrangement2Lib.MsgboxMessage("eDocArrangement2", MessageBoxButtons.OK, MessageBoxIcon.Information, Me))
            .RegisterObject("MsgBoxYesNo", "MsgBoxYesNo", New eDocArrangement2Lib.MsgboxMessage("eDocArrangement2", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Me))
        End With

        cboTargetPage.Items.Add("全ページ")
        cboTargetPage.Items.Add("指定ページ")
        ' Setting index 1 raises SelectedIndexChanged, which enables txtTargetPage, so the form
        ' opens in page mode with page 1.
        cboTargetPage.SelectedIndex = 1
        txtTargetPage.Text = "1"
    End Sub

    Private Sub btnRefPdfFile_Click(sender As Object, e As EventArgs) Handles btnRefPdfFile.Click
        Try
            Dim InitDir As String = ""
            Dim DefaultDir As String = ""

            Try
                ' An unusable path in the text box is ignored and falls through to the ini file's
                ' directory below.
                DefaultDir = System.IO.Path.GetDirectoryName(txtPdfFile.Text)
            Catch ex As Exception
            End Try

            If (DefaultDir <> "" AndAlso System.IO.Directory.Exists(DefaultDir)) Then
                InitDir = DefaultDir
            Else
                InitDir = System.IO.Path.GetDirectoryName(eDocArrangement2Lib.ModuleMain.gIni.IniFileName)
            End If
            eDocArrangement2Lib.AppCommonClass.SelectFile(txtPdfFile, InitDir, "", "PDFファイル(*.pdf;)|*.pdf;")
        Catch ex As Exception
            ErrorMessage(ex)
        End Try


    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    Private Sub FormPdfHelper_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If mPdf IsNot Nothing Then
            ' Closing is refused while a conversion runs; the write handler's Finally calls Close
            ' again after mPdf has been cleared, and that call goes through.
            e.Cancel = True
            Threading.Tasks.Task.Run(
                    Sub()
                        mIsCanceled = True
                        Try
                            mPdf?.Cancel()
                        Catch
                        End Try
                    End Sub)
        End If
    End Sub

    Private Sub txtPdfFile_DragEnter(sender As Object, e As DragEventArgs) Handles txtPdfFile.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            'ドラッグされているオブジェクトがファイルの場合、
            '留まっているだけでコンポーネントが反応するようにする
            e.Effect = DragDropEffects.Copy
        Else
            'ファイル以外の場合は受け付けない
            e.Effect = DragDropEffects.None
        End If
    End Sub
    Private Sub txtPdfFile_DragDrop(sender As Object, e As DragEventArgs) Handles txtPdfFile.DragDrop
        Dim fileNameList() As String = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
        ' Only the first dropped file ending in .pdf (any case) is taken; if none match, the text
        ' box keeps its value.
        For Each fileName As String In fileNameList
            If System.IO.Path.GetExtension(fileName).ToLower = ".pdf" Then
                txtPdfFile.Text = fileName
                Exit For
            End If
        Next

    End Sub

    Private Sub cboTargetPage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTargetPage.SelectedIndexChanged
        If cboTargetPage.SelectedIndex = 0 Then
            txtTargetPage.Enabled = False
        ElseIf cboTargetPage.SelectedIndex = 1 Then
            txtTargetPage.Enabled = True
        End If
    End Sub

    Private Async Sub btnWriteHtml_Click(sender As Object, e As EventArgs) Handles btnWriteHtml.Click
        ' The page box's state is captured before disabling, so Ctrl(True) restores it: with
        ' "全ページ" chosen it stays disabled instead of being switched on.
        Dim flgEnabledNow As Boolean = txtTargetPage.Enabled
        Dim Ctrl = Sub(enabled As Boolean)
                       txtPdfFile.Enabled = enabled
                       btnRefPdfFile.Enabled = enabled
                       cboTargetPage.Enabled = enabled
                       txtTargetPage.Enabled = If(enabled, flgEnabledNow, enabled)
                       btnWriteHtml.Enabled = enabled
                       btnCancel.Enabled = enabled
                   End Sub
        Try
            Ctrl(False)
            ' Exit Sub still runs the Finally block, so the controls are re-enabled after a
            ' validation error.
            If String.IsNullOrWhiteSpace(txtPdfFile.Text()) OrElse Not txtPdfFile.Text.ToLower.EndsWith(".pdf") Then
                ErrorMessage("PDFファイルを指定してください。")
                Exit Sub
            End If
            If Not System.IO.File.Exists(txtPdfFile.Text) Then
                ErrorMessage("指定されたPDFファイルが存在しません。")
                Exit Sub
            End If
            ' Index 0 sends the literal "all"; otherwise the page text goes through as typed.
            Dim pageNo As String = If(cboTargetPage.SelectedIndex = 0, "all", txtTargetPage.Text)
            Dim pdfFile As String = txtPdfFile.Text

            Await Threading.Tasks.Task.Run(
                Sub()
                    Try
                        Dim retDt As New BelvoRo.Data.DataClass
                        Using proc As New BelvoRo.Pdf.Object
                            mPdf = proc
                            ' If this throws, Using disposes proc but mPdf stays set until the
                            ' catch block clears it.
                            retDt = proc.CreateRectOnText(pdfFile, pageNo, "", "_P{0:0000}", 144)
                            mPdf = Nothing
                        End Using
                        ' A cancelled run returns here without showing a result.
                        If mIsCanceled Then Return
                        '' 応答を得る
                        Dim resultCode As String = If(retDt.Exists("resultCode"), retDt.DataValue("resultCode"), String.Empty)
                        Dim resultCodeVal As Integer = 0
                        ' A missing resultCode gives an empty string, which fails TryParse and is
                        ' reported as an error; for example "0" passes, and "abc" or "" throws.
                        If Not Integer.TryParse(resultCode, resultCodeVal) Then
                            Throw New Exception($"内部モジュールの結果コードの取得に失敗しました。 {resultCode}")
                        End If
                        Dim message As String = If(retDt.Exists("message"), retDt.DataValue("message"), String.Empty)
                        Dim ex As String = If(retDt.Exists("ex"), retDt.DataValue("ex"), String.Empty)
                        ' Zero means success; a positive code shows only the message, and a
                        ' negative code also appends the ex text on a new line.
                        If (0 < resultCodeVal) Then
                            Throw New Exception(message)
                        End If
                        If (resultCodeVal < 0) Then
                            Throw New Exception($"{message}{vbCrLf}{ex}")
                        End If
                        mMsg.MessageOut("PDFテキスト抽出支援ツールのhtmlファイルを出力しました。", "Info", "")
                    Catch ex As Exception
                        If mPdf IsNot Nothing Then
                            mPdf = Nothing
                        End If
                        mMsg.MessageOut(ex.Message, "Err", "")
                    End Try
                End Sub)
        Catch ex As Exception
            ErrorMessage(ex)
        Finally
            Ctrl(True)

            ' Reached after a cancel requested by FormClosing; mPdf is Nothing by now, so this
            ' Close is not held back.
            If mIsCanceled Then
                Close()
            End If
        End Try
    End Sub
End Class
