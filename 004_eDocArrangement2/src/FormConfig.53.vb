' Manages the font used for pasted annotation text on the settings form, keeping it as rows in a
' list view with one row per font property (name, size, bold, italic, strikeout, underline,
' character set) and the value in a "Value" subitem. The font button rebuilds a Font from those
' rows to seed the dialog, then clears the list and writes the chosen font back row by row through
' a message control. The display checkbox and tab change read the same rows again to show a sample
' font in the format text box. The word-wrap checkbox enables or disables the related wrap
' controls.
Imports eDocArrangement2Lib
Imports BelvoRo.Control
Imports System.Drawing.Printing

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' フォント設定ダイアログを開き、選択されたフォントの内容を一覧に設定します。
    ''' </summary>
    Private Sub btnPasteAnnoTextFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPasteAnnoTextFont.Click
        Try
            'フォント設定ダイアログのインスタンスを作成
            Dim cdglib As New FontDialogEx
            cdglib.ParentForm = Me

            '現在のフォント設定を反映
            With livPasteAnnoTextFont
                ' With no rows, the dialog keeps its default font. Otherwise each row is looked up
                ' by its item key, so a missing key yields Nothing and the resulting exception
                ' ends in the Catch.
                If .Items.Count > 0 Then
                    ' Style flags are OR'd together. For example, bold (1) plus underline (4)
                    ' gives 5.
                    Dim FontStyleX As Integer = 0
                    If .Items.Item("太字").SubItems("Value").Text = "True" Then FontStyleX = FontStyleX Or Drawing.FontStyle.Bold
                    If .Items.Item("斜体").SubItems("Value").Text = "True" Then FontStyleX = FontStyleX Or Drawing.FontStyle.Italic
                    If .Items.Item("取り消し線").SubItems("Value").Text = "True" Then FontStyleX = FontStyleX Or Drawing.FontStyle.Strikeout
                    If .Items.Item("下線").SubItems("Value").Text = "True" Then FontStyleX = FontStyleX Or Drawing.FontStyle.Underline
                    ' Size is parsed with CSng and character set with CByte. Non-numeric text, or
                    ' a character set outside 0–255, throws and is reported by ErrorMessage.
                    cdglib.Font = New Drawing.Font(.Items.Item("フォント名").SubItems("Value").Text, _
                                              CSng(.Items.Item("フォントサイズ").SubItems("Value").Text), FontStyleX, _
                                              System.Drawing.GraphicsUnit.Point, CByte(.Items.Item("文字セット").SubItems("Value").Text))
                End If
            End With
            cdglib.FontMustExist = True
            cdglib.AllowVerticalFonts = False
            cdglib.ShowColor = False
            ' Effects are shown so strikeout and underline can be picked; each has its own row.
            ' Colour has no row, so it is not offered.
            cdglib.ShowEffects = True

            'ダイアログを開く
            If cdglib.ShowDialog <> System.Windows.Forms.DialogResult.Cancel Then
                'フォントを取得
                livPasteAnnoTextFont.Items.Clear()
                Dim messageControl As New MessageControlClass With {.Form = Me}
                Dim listviewMessage As New ListViewMessage(livPasteAnnoTextFont, "", ListViewMessage.eListSequence.Tail, -1)
                listviewMessage.NameOfMessage = "Name"
                messageControl.RegisterObject("FontProperty", livPasteAnnoTextFont.Name, listviewMessage)
                ' Each property follows the same pattern: set the Value subitem text, then
                ' MessageOut with the row label. For example, a 10.5-point size is stored as
                ' "10.5".
                DirectCast(messageControl.GetObject("FontProperty", livPasteAnnoTextFont.Name), eDocArrangement2Lib.ListViewMessage).SetSubItemMessage("Value", cdglib.Font.Name)
                messageControl.MessageOut("フォント名", "FontProperty", "フォント名")
                DirectCast(messageControl.GetObject("FontProperty", livPasteAnnoTextFont.Name), eDocArrangement2Lib.ListViewMessage).SetSubItemMessage("Value", CStr(cdglib.Font.Size))
                messageControl.MessageOut("フォントサイズ", "FontProperty", "フォントサイズ")
                ' CStr of a Boolean gives "True" or "False". This matches the "True" comparisons
                ' used when the rows are read back.
                DirectCast(messageControl.GetObject("FontProperty", livPasteAnnoTextFont.Name), eDocArrangement2Lib.ListViewMessage).SetSubItemMessage("Value", CStr(cdglib.Font.Bold))
                messageControl.MessageOut("太字", "FontProperty", "太字")
                DirectCast(messageControl.GetObject("FontProperty", livPasteAnnoTextFont.Name), eDocArrangement2Lib.ListViewMessage).SetSubItemMessage("Value", CStr(cdglib.Font.Italic))
                messageControl.MessageOut("斜体", "FontProperty", "斜体")
                DirectCast(messageControl.GetObject("FontProperty", livPasteAnnoTextFont.Name), eDocArrangement2Lib.ListViewMessage).SetSubItemMessage("Value", CStr(cdglib.Font.Strikeout))
                messageControl.MessageOut("取り消し線", "FontProperty", "取り消し線")
                DirectCast(messageControl.GetObject("FontProperty", livPasteAnnoTextFont.Name), eDocArrangement2Lib.ListViewMessage).SetSubItemMessage("Value", CStr(cdglib.Font.Underline))
                messageControl.MessageOut("下線", "FontProperty", "下線")
                DirectCast(messageControl.GetObject("FontProperty", livPasteAnnoTextFont.Name), eDocArrangement2Lib.ListViewMessage).SetSubItemMessage("Value", CStr(cdglib.Font.GdiCharSet))
                messageControl.MessageOut("文字セット", "FontProperty", "文字セット")
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    '*******************************************************************************
    '注釈の折り返し設定チェックボックスの内容が変更したときのイベント
    '
    '引数
    '        sender : イベントソース
    '        e      : イベント引数
    '戻り値
    '無し
    '*******************************************************************************
    Private Sub chkPasteAnnoTextWordWrap_CheckedChanged(ByVal sender As Object, _
                                             ByVal e As System.EventArgs) _
                                             Handles chkPasteAnnoTextWordWrap.CheckedChanged

        Try
            'チェック状態を判定し、文字列折り返し編集領域を制御する。
            If chkPasteAnnoTextWordWrap.Checked = True Then
                ' The wrap panel and the auto-height option are usable only while word wrap is
                ' checked.
                Panel10031.Enabled = True
                chkPasteAnnoTextWordWrapAutoHeight.Enabled = True
            Else
                Panel10031.Enabled = False
                chkPasteAnnoTextWordWrapAutoHeight.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' タブの選択が変わった場合、サンプルのフォントを設定します。
    ''' </summary>
    Private Sub TabPasteAnnoText_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TabPasteAnnoText.SelectedIndexChanged
        ' The handler ignores its sender and arguments, so passing Nothing simply refreshes the
        ' sample for the newly shown tab.
        chkPasteAnnoTextFontDisp_CheckedChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' 対応する「表示」のフォント設定のチェックをチェックしたら、
    ''' サンプルのフォントの表示を更新します。
    ''' </summary>
    Private Sub chkPasteAnnoTextFontDisp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPasteAnnoTextFontDisp.CheckedChanged
        ' While checked, the sample uses the listed font. When unchecked, the sample falls back to
        ' the checkbox's own font.
        If chkPasteAnnoTextFontDisp.Checked Then
            With livPasteAnnoTextFont
                Dim Name As String = ""
                Dim Size As Single = 0
                Dim CharSet As Integer = 0
                Dim FontStyleX As Drawing.FontStyle = Drawing.FontStyle.Regular
                ' Rows are matched by their visible text rather than their key. If a label
                ' repeats, the last row wins for name, size and character set, while style flags
                ' accumulate.
                For Each lvi As ListViewItem In .Items
                    If lvi.Text = "フォント名" Then Name = lvi.SubItems.Item("Value").Text
                    If lvi.Text = "フォントサイズ" Then Size = CSng(lvi.SubItems.Item("Value").Text)
                    If lvi.Text = "文字セット" Then CharSet = CInt(lvi.SubItems.Item("Value").Text)
                    If lvi.Text = "太字" AndAlso lvi.SubItems.Item("Value").Text = "True" Then FontStyleX = FontStyleX Or Drawing.FontStyle.Bold
                    If lvi.Text = "斜体" AndAlso lvi.SubItems.Item("Value").Text = "True" Then FontStyleX = FontStyleX Or Drawing.FontStyle.Italic
                    If lvi.Text = "取り消し線" AndAlso lvi.SubItems.Item("Value").Text = "True" Then FontStyleX = FontStyleX Or Drawing.FontStyle.Strikeout
                    If lvi.Text = "下線" AndAlso lvi.SubItems.Item("Value").Text = "True" Then FontStyleX = FontStyleX Or Drawing.FontStyle.Underline
                Next
                ' The sample font changes only when at least one row exists. Values with no
                ' matching row keep their defaults: an empty name, size 0 and character set 0.
                If .Items.Count > 0 Then txtPasteAnnoTextFormat.Font = New Drawing.Font(Name, Size, FontStyleX _
                                                                         , Drawing.GraphicsUnit.Point, CByte(CharSet))
            End With
        Else
            txtPasteAnnoTextFormat.Font = chkPasteAnnoTextFontDisp.Font
        End If
    End Sub

    ''' <summary>
    ''' Returns the value of the first row whose text is the font-name label. Returns an empty
    ''' string when the list is empty or has no such row.
    ''' </summary>
    Private Function GetFontName() As String
        With livPasteAnnoTextFont
            If .Items.Count = 0 Then Return ""
            For Each lvi As ListViewItem In .Items
                If lvi.Text = "フォント名" Then Return lvi.SubItems.Item("Value").Text
            Next
            Return ""
        End With
    End Function

End Class
