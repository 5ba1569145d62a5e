' Backs the OCR settings page of the configuration form. Check-box and radio handlers show, hide
' or enable the panels that depend on them, and a list view holds partial-OCR rectangles as rows
' of X, Y, Width and Height. Rows come from the four text boxes through the add button, or from
' annotations on page 1 of a dropped DocuWorks file, and can be deleted or moved up and down. Both
' adding paths register a ListViewMessage under the name 部分OCR矩形リスト and write the row through
' MessageOut, passing the first integer not yet used as an item key. InitializeControlOnOcrType
' resets the page's controls and rebuilds the list's columns, using BindOcrOption for the keyed
' option combo boxes.
Imports BelvoRo
Imports BelvoRo.DocuWorks
Imports BelvoRo.DocuWorksAPI
Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses in this file, such as those on the four
    ''' rectangle buttons, can bind to them.
    ''' </summary>
    Friend WithEvents btnOcrAreaRectsDown As Button
    Friend WithEvents btnOcrAreaRectsUp As Button
    Friend WithEvents btnOcrAreaRectsDelete As Button
    Friend WithEvents btnOcrAreaRectsAdd As Button
    Friend WithEvents cboOcrInsertSpaceCharacter As ComboBox
    Friend WithEvents OcrLabel125 As Label
    Friend WithEvents TabOCRv9 As TabPage
    Friend WithEvents TabOCRv7 As TabPage
    Friend WithEvents OcrPanel34 As Panel
    Friend WithEvents cboOcrPriorityV9 As ComboBox
    Friend WithEvents OcrLabel27 As Label
    Friend WithEvents OcrPanel37 As Panel
    Friend WithEvents OcrPanel40 As Panel
    Friend WithEvents chkOcrLanguagesV9Tagalog As CheckBox
    Friend WithEvents chkOcrLanguagesV9Malay As CheckBox
    Friend WithEvents OcrPanel39 As Panel
    Friend WithEvents chkOcrLanguagesV9Indonesian As CheckBox
    Friend WithEvents chkOcrLanguagesV9Vietnamese As CheckBox
    Friend WithEvents chkOcrLanguagesV9Korean As CheckBox
    Friend WithEvents chkOcrLanguagesV9Thai As CheckBox
    Friend WithEvents OcrPanel38 As Panel
    Friend WithEvents chkOcrLanguagesV9TraditionalChinese As CheckBox
    Friend WithEvents chkOcrLanguagesV9SimplifiedChinese As CheckBox
    Friend WithEvents chkOcrLanguagesV9English As CheckBox
    Friend WithEvents chkOcrLanguagesV9Japanese As CheckBox
    Friend WithEvents OcrLabel28 As Label
    Friend WithEvents OcrPanel33 As Panel
    Friend WithEvents cboOcrPriorityV7 As ComboBox
    Friend WithEvents OcrLabel7 As Label
    Friend WithEvents cboOcrLanguageV7 As ComboBox
    Friend WithEvents OcrLabel17 As Label
    Friend WithEvents OcrPanel41 As Panel
    Friend WithEvents cboOcrLanguageMixedRateV7 As ComboBox
    Friend WithEvents OcrLabel39 As Label

    ''' <summary>
    ''' The OCR tab is shown only while text extraction is unchecked; checking it hides the tab.
    ''' </summary>
    Private Sub chkOcrTextExtraction_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOcrTextExtraction.CheckedChanged
        If chkOcrTextExtraction.Checked = True Then
            TabOcr.Visible = False
        Else
            TabOcr.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Bound to both radio buttons, so the panels follow whichever one is now checked: tag mode
    ''' shows OcrPanel10 and regexp mode shows OcrPanel13. If neither is checked, visibility is left
    ''' as it was.
    ''' </summary>
    Private Sub rdoOcrTag_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoOcrRegexp.CheckedChanged, rdoOcrTag.CheckedChanged
        If rdoOcrTag.Checked = True Then
            OcrPanel13.Visible = False
            OcrPanel10.Visible = True
        End If
        If rdoOcrRegexp.Checked = True Then
            OcrPanel13.Visible = True
            OcrPanel10.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' OcrPanel21 is enabled only while split mark is checked; a disabled panel also disables its
    ''' child controls.
    ''' </summary>
    Private Sub chkOcrSplitMark_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOcrSplitMark.CheckedChanged

        Try

            If chkOcrSplitMark.Checked = True Then
                OcrPanel21.Enabled = True
            Else
                OcrPanel21.Enabled = False
            End If

        Catch ex As Exception

            ErrorMessage(ex)

        End Try
    End Sub

    ''' <summary>
    ''' X is read from the item's own text because X is the first column. The other three values are
    ''' sub-items looked up by the names Y, Width and Height, the same names that are passed to
    ''' SetSubItemMessage.
    ''' </summary>
    Private Sub livOcrAreaRectsList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles livOcrAreaRectsList.SelectedIndexChanged

        Try

            With livOcrAreaRectsList
                ' With several rows selected the last one wins; with none selected, the boxes keep
                ' their current text.
                For Each selItem As ListViewItem In .SelectedItems
                    txtOcrAreaRectsX.Text = selItem.Text
                    txtOcrAreaRectsY.Text = selItem.SubItems("Y").Text
                    txtOcrAreaRectsWidth.Text = selItem.SubItems("Width").Text
                    txtOcrAreaRectsHeight.Text = selItem.SubItems("Height").Text
                Next
            End With

        Catch ex As Exception

            ErrorMessage(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Removes each selected row; with nothing selected, the list is unchanged.
    ''' </summary>
    Private Sub btnOcrAreaRectsDelete_Click(sender As Object, e As EventArgs) Handles btnOcrAreaRectsDelete.Click

        Try

            With livOcrAreaRectsList
                For Each selItem As ListViewItem In .SelectedItems
                    .Items.Remove(selItem)
                Next
            End With


        Catch ex As Exception

            ErrorMessage(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Only file drops are accepted, shown as a copy; for anything else the effect is None, so
    ''' DragDrop is not raised.
    ''' </summary>
    Private Sub livOcrAreaRectsList_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles livOcrAreaRectsList.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Imports rectangles from the first dropped file only, opened as a DocuWorks document; any
    ''' other dropped files are ignored.
    ''' </summary>
    Private Sub livOcrAreaRectsList_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles livOcrAreaRectsList.DragDrop
        Dim s() As String
        s = e.Data.GetData(DataFormats.FileDrop, False)

        If s.Length > 0 Then

            Try

                Using dwDoc As New DocuWorksDocument(s(0), Nothing, Nothing)

                    ' Documents with no pages are skipped, so Pages(1), the first page here, is
                    ' never read on an empty document.
                    If 0 < dwDoc.Info.Pages.Value Then


                        ' A single search condition on XDW_AID_LEFT with all other fields empty;
                        ' each annotation it returns from page 1 becomes one row.
                        Dim conditions As New List(Of AnnotationSearchCondition)

                        Dim conLeft As New AnnotationSearchCondition(XDW_AID.XDW_AID_LEFT, vbNullString, vbNullString, vbNullString, vbNullString, vbNullString)
                        conditions.Add(conLeft)


                        For Each dwAnnot As DocuWorksAnnotation In dwDoc.Pages(1).Annotations.Search(conditions)


                            ' A new MessageControlClass and ListViewMessage are built and
                            ' registered for every annotation, then fetched back by the same name
                            ' pair before the sub-items are set.
                            Dim mMsg As MessageControlClass = New MessageControlClass()
                            mMsg.Form = Me

                            Dim list As ListViewMessage = New ListViewMessage(livOcrAreaRectsList, String.Empty, ListViewMessage.eListSequence.Tail, -1)
                            list.NameOfMessage = "Name"

                            mMsg.RegisterObject("部分OCR矩形リスト", livOcrAreaRectsList.Name, list)

                            Dim mList As ListViewMessage
                            mList = mMsg.GetObject("部分OCR矩形リスト", livOcrAreaRectsList.Name)

                            mList.SetSubItemMessage("X", dwAnnot.Attributes.Left.Ja)
                            mList.SetSubItemMessage("Y", dwAnnot.Attributes.Top.Ja)
                            ' Left and Top expose Ja directly, whereas Width and Height must first
                            ' be cast to PropertyAnnotationInfoInt to reach Ja.
                            mList.SetSubItemMessage("Width", CType(dwAnnot.Attributes.Width, DocuWorksAnnotationAttribute.PropertyAnnotationInfoInt).Ja)
                            mList.SetSubItemMessage("Height", CType(dwAnnot.Attributes.Height, DocuWorksAnnotationAttribute.PropertyAnnotationInfoInt).Ja)

                            ' Finds the lowest integer that is not yet an item key. For example,
                            ' with keys "0", "1" and "3" the loop stops at 2, and an empty list
                            ' gives 0.
                            Dim ii As Integer = 0
                            Do
                                If livOcrAreaRectsList.Items.ContainsKey(ii) = False Then
                                    Exit Do
                                End If
                                ii = ii + 1
                            Loop
                            ' The row text is the annotation's Left value, which fills the X
                            ' column, and ii is passed as the third argument.
                            mMsg.MessageOut(dwAnnot.Attributes.Left.Ja, "部分OCR矩形リスト", ii)


                        Next


                    End If
                End Using
            Catch ex As Exception
                ' Any failure while opening or reading the file stops the import and is reported;
                ' rows added before the failure stay in the list.
                ErrorMessage(ex)
            End Try


        End If
    End Sub

    ''' <summary>
    ''' Reordering is left to mTreeCtrl; any error it raises is reported through ErrorMessage
    ''' instead of escaping the click handler.
    ''' </summary>
    Private Sub btnOcrAreaRectsUp_Click(sender As Object, e As EventArgs) Handles btnOcrAreaRectsUp.Click
        Try
            mTreeCtrl.ListViewItemUp(livOcrAreaRectsList)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the up button, using ListViewItemDown.
    ''' </summary>
    Private Sub btnOcrAreaRectsDown_Click(sender As Object, e As EventArgs) Handles btnOcrAreaRectsDown.Click
        Try
            mTreeCtrl.ListViewItemDown(livOcrAreaRectsList)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Checks X, Y, Width and Height in that order and stops at the first empty box with that box's
    ''' message. Only empty text is rejected, so spaces or non-numeric text are added as typed.
    ''' </summary>
    Private Sub btnOcrAreaRectsAdd_Click(sender As Object, e As EventArgs) Handles btnOcrAreaRectsAdd.Click
        Try
            If "" = txtOcrAreaRectsX.Text Then
                mMsg.MessageOut("X座標を入力してください。", "Err", "")
                Exit Sub
            End If
            If "" = txtOcrAreaRectsY.Text Then
                mMsg.MessageOut("Y座標を入力してください。", "Err", "")
                Exit Sub
            End If
            If "" = txtOcrAreaRectsWidth.Text Then
                mMsg.MessageOut("幅を入力してください。", "Err", "")
                Exit Sub
            End If
            If "" = txtOcrAreaRectsHeight.Text Then
                mMsg.MessageOut("高さを入力してください。", "Err", "")
                Exit Sub
            End If

            ' Error messages go through the form's mMsg, but the row itself is written through a
            ' fresh MessageControlClass, registered the same way as in the drop handler.
            Dim listMsg As MessageControlClass = New MessageControlClass()
            listMsg.Form = Me

            Dim list As ListViewMessage = New ListViewMessage(livOcrAreaRectsList, String.Empty, ListViewMessage.eListSequence.Tail, -1)
            list.NameOfMessage = "Name"

            listMsg.RegisterObject("部分OCR矩形リスト", livOcrAreaRectsList.Name, list)

            Dim mList As ListViewMessage
            mList = listMsg.GetObject("部分OCR矩形リスト", livOcrAreaRectsList.Name)

            mList.SetSubItemMessage("X", txtOcrAreaRectsX.Text)
            mList.SetSubItemMessage("Y", txtOcrAreaRectsY.Text)
            mList.SetSubItemMessage("Width", txtOcrAreaRectsWidth.Text)
            mList.SetSubItemMessage("Height", txtOcrAreaRectsHeight.Text)

            ' Uses the same key search as the drop handler: the first integer that is not an
            ' existing item key.
            Dim ii As Integer = 0
            Do
                If livOcrAreaRectsList.Items.ContainsKey(ii) = False Then
                    Exit Do
                End If
                ii = ii + 1
            Loop
            ' The X text becomes the row text, so it lands in the first column.
            listMsg.MessageOut(txtOcrAreaRectsX.Text, "部分OCR矩形リスト", ii)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' OCR読み取りの初期値。コンボボックスのキーはDocuWorksのOCRオプションの値
    ''' </summary>
    Private Sub InitializeControlOnOcrType(ByVal vNode As TreeNode)
        '開き方
        With New ComboBoxClass(cboOcrOpenReference)
            ' The DW_GET(OpenName) placeholder always comes first, followed by every OpenXdwType
            ' name found from the parent node.
            .AddItem("{%DW_GET(OpenName)}")
            Dim names As New ArrayList
            mTreeCtrl.FindTagAllEnumerateNames("OpenXdwType", vNode.Parent, names)
            For Each name As String In names
                .AddItem(name)
            Next
            .BindData()
        End With
        'ページ
        Dim loops As New ArrayList
        mTreeCtrl.FindTagEnumerateNames("LoopXdwPageType", vNode.Parent, loops)
        ' If the search from the parent node finds any LoopXdwPageType, the page defaults to the
        ' loop-count placeholder; otherwise it defaults to page 1.
        txtOcrPage.Text = If(loops.Count > 0, "{%DW_GET(PageLoopCount)}", "1")

        '文字検出方法
        rdoOcrTag.Checked = True
        ' Setting Checked to the value it already has raises no CheckedChanged, so each handler is
        ' called directly to bring panel state in line with the defaults.
        rdoOcrTag_CheckedChanged(Nothing, Nothing)
        txtOcrStartTag.Text = ""
        txtOcrEndTag.Text = ""
        txtOcrRegexp.Text = ""
        chkOcrGlobalMatch.Checked = False
        chkOcrTextExtraction.Checked = False
        chkOcrTextExtraction_CheckedChanged(Nothing, Nothing)
        chkOcrSplitMark.Checked = False
        chkOcrSplitMark_CheckedChanged(Nothing, Nothing)
        txtOcrSplitData.Text = ""

        'OCRオプション
        BindOcrOption(cboOcrNoiseReduction, "1", {"0", "なし", "1", "標準", "2", "弱", "3", "強"})
        ' Each default is a key, not display text; for example, noise reduction starts on key "1",
        ' shown as 標準, and engine level starts on "2", shown as 標準.
        BindOcrOption(cboOcrAutoDeskew, "1", {"0", "しない", "1", "する"})
        BindOcrOption(cboOcrForm, "0", {"0", "自動", "1", "表", "2", "文章"})
        BindOcrOption(cboOcrColumn, "0", {"0", "自動", "1", "横書き1段", "2", "横書き複数段", "3", "縦書き1段", "4", "縦書き複数段"})
        BindOcrOption(cboOcrEngineLevel, "2", {"1", "速度優先", "2", "標準", "3", "精度優先"})
        BindOcrOption(cboOcrInsertSpaceCharacter, "0", {"0", "しない", "1", "する"})
        BindOcrOption(cboOcrHalfSizeChar, "0", {"0", "しない", "1", "英数字・空白を半角にする"})
        BindOcrOption(cboOcrPriorityV9, "0", {"0", "なし", "1", "速度優先", "2", "認識精度優先"})
        BindOcrOption(cboOcrPriorityV7, "0", {"0", "なし", "1", "速度優先", "2", "認識精度優先"})
        BindOcrOption(cboOcrLanguageV7, "-1", {"-1", "自動", "0", "日本語", "1", "英語"})
        BindOcrOption(cboOcrLanguageMixedRateV7, "1", {"1", "日本語が多い", "2", "英語が多い"})
        ' Only Japanese and English start checked among the V9 languages; the other eight are
        ' cleared.
        chkOcrLanguagesV9Japanese.Checked = True
        chkOcrLanguagesV9English.Checked = True
        For Each chk As CheckBox In {chkOcrLanguagesV9SimplifiedChinese, chkOcrLanguagesV9TraditionalChinese, chkOcrLanguagesV9Thai, chkOcrLanguagesV9Korean,
                                     chkOcrLanguagesV9Vietnamese, chkOcrLanguagesV9Indonesian, chkOcrLanguagesV9Malay, chkOcrLanguagesV9Tagalog}
            chk.Checked = False
        Next

        '部分OCR（先頭列Xは行の表示、残りはサブアイテム名で引く）
        With livOcrAreaRectsList
            ' Clear removes columns as well as rows, so the four columns are rebuilt each time.
            ' Each pair gives the column name and then the header text; for example, Width is
            ' named Width but headed 幅.
            .Clear()
            For Each col As String() In {New String() {"X", "X"}, New String() {"Y", "Y"}, New String() {"Width", "幅"}, New String() {"Height", "高さ"}}
                With .Columns.Add(col(1))
                    .Name = col(0)
                    .Width = 60
                End With
            Next
        End With
        ' The entry boxes start at "0", so an immediate add passes the empty-text checks.
        txtOcrAreaRectsX.Text = "0"
        txtOcrAreaRectsY.Text = "0"
        txtOcrAreaRectsWidth.Text = "0"
        txtOcrAreaRectsHeight.Text = "0"
    End Sub

    ''' <summary>
    ''' キーと表示を交互に並べた配列でコンボボックスを作り、aDefaultのキーを選ぶ
    ''' </summary>
    Private Sub BindOcrOption(ByVal aComboBox As ComboBox, ByVal aDefault As String, ByVal aKeyAndText As String())
        With New ComboBoxClass(aComboBox)
            ' Steps two at a time, pairing each key with the text after it; {"0","しない","1","する"}
            ' gives two items with keys 0 and 1. An odd-length array makes aKeyAndText(i + 1) go
            ' out of range on the last step.
            For i As Integer = 0 To aKeyAndText.Length - 1 Step 2
                .AddItem(aKeyAndText(i), aKeyAndText(i + 1))
            Next
            ' aDefault is passed with SelectType.selectedValue, so it names a key such as "0", not
            ' display text.
            .BindData(aDefault, ComboBoxClass.SelectType.selectedValue)
        End With
    End Sub

End Class
