' Drives the PDF conversion settings panel of the configuration form. The initializer fills each
' combo box through ComboBoxClass with key and display-text pairs, picks a default key and resets
' text and check fields. It then calls the checkbox handlers directly so each dependent control's
' Enabled state matches its reset checkbox. The size-pattern handler decides which size controls
' are usable and hands the size-file text box back to the checkbox handler when that checkbox
' applies. Exceptions in the handlers are passed to ErrorMessage.
Option Explicit On
Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps the rename template text box and its label usable only while renaming is checked, so
    ''' an unused template cannot be edited.
    ''' </summary>
    Private Sub chkConvertPdfRename_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConvertPdfRename.CheckedChanged
        Try
            If chkConvertPdfRename.Checked Then
                txtConvertPdfRename.Enabled = True
                lblConvertPdfRename.Enabled = True
            Else
                txtConvertPdfRename.Enabled = False
                lblConvertPdfRename.Enabled = False
            End If
        Catch ex As Exception
            ' Reports the failure through ErrorMessage so the exception does not escape the event
            ' handler.
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub chkConvertPdfSizeFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConvertPdfSizeFile.CheckedChanged
        Try
            If chkConvertPdfSizeFile.Checked Then
                lblConvertPdfSizeFile.Enabled = True
                txtConvertPdfSizeFile.Enabled = True
            Else
                lblConvertPdfSizeFile.Enabled = False
                txtConvertPdfSizeFile.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub cboConvertPdfSizePattern_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboConvertPdfSizePattern.SelectedIndexChanged
        Try

            Dim rvStr As String

            ' SelectedValue is read either as a KeyValuePair, taking its Key, or as the value
            ' itself. In both cases the result is compared against the keys added in
            ' InitializeControlOnConvertPdfType, such as "FIT", "NearSizeFit" and
            ' "DefinitionSize".
            If TypeOf cboConvertPdfSizePattern.SelectedValue Is KeyValuePair(Of String, String) Then
                With CType(cboConvertPdfSizePattern.SelectedValue, KeyValuePair(Of String, String))
                    rvStr = .Key
                End With
            Else
                rvStr = cboConvertPdfSizePattern.SelectedValue
            End If


            ' The explicit paper-size list applies only to "DefinitionSize". Choosing "FIT" or
            ' "NearSizeFit" disables it while keeping its current selection.
            If rvStr = "DefinitionSize" Then
                lblConvertPdfSizeSelect.Enabled = True
                cboConvertPdfSizeSelect.Enabled = True
            Else
                lblConvertPdfSizeSelect.Enabled = False
                cboConvertPdfSizeSelect.Enabled = False
            End If

            ' For "NearSizeFit" the checkbox is re-enabled, and its own handler then sets the text
            ' box and label from its Checked state. For the other patterns all three are disabled,
            ' but the checkbox keeps its Checked value for when "NearSizeFit" is chosen again.
            If rvStr = "NearSizeFit" Then
                chkConvertPdfSizeFile.Enabled = True
                chkConvertPdfSizeFile_CheckedChanged(chkConvertPdfSizeFile, Nothing)
            Else
                chkConvertPdfSizeFile.Enabled = False
                txtConvertPdfSizeFile.Enabled = False
                lblConvertPdfSizeFile.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets every PDF conversion control to its default. Each ComboBoxClass is given key and
    ''' display pairs, and BindData then selects an item by its key.
    ''' </summary>
    Private Sub InitializeControlOnConvertPdfType(ByVal vNode As TreeNode)
        lblConvertPdfTitle.Text = "PDF変換"

        Dim ctl1 As New ComboBoxClass(cboConvertPdfTargetFile)
        ctl1.AddItem("GroupFiles", "グループ内ファイル")
        ctl1.AddItem("FileName", "ファイルを指定する")
        ' Defaults to a named file, with a target template built from the full path placeholder.
        ctl1.BindData("FileName", ComboBoxClass.SelectType.selectedValue)
        txtConvertPdfTargetFile.Text = "{%GET(FullPathFileName)}"

        lblConvertPdfToFolder.Text = "変換先フォルダ"
        txtConvertPdfToFolder.Text = ""
        txtConvertPdfToFolder.Enabled = True
        btnConvertPdfRefToFolder.Enabled = True

        chkConvertPdfRename.Checked = False
        chkConvertPdfRename.Enabled = True
        ' The default rename template reuses the source file name without its extension and adds
        ' ".pdf".
        txtConvertPdfRename.Text = "{%GET(FileNameWithoutExtension)}.pdf"

        chkConvertPdfSizeFile.Checked = False
        txtConvertPdfSizeFile.Text = ""

        Dim ctl2 As New ComboBoxClass(cboConvertPdfCompress)
        ctl2.AddItem("NORMAL", "標準(JPEG)")
        ctl2.AddItem("LOSSLESS", "劣化無し圧縮")
        ctl2.AddItem("HIGHQUALITY", "高画質(JPEG)")
        ctl2.AddItem("HIGHCOMPRESS", "高圧縮(JPEG)")
        ctl2.BindData("NORMAL", ComboBoxClass.SelectType.selectedValue)

        Dim ctl7 As New ComboBoxClass(cboConvertPdfDpi)
        ctl7.AddItem("自動", "自動")
        ctl7.AddItem("指定する", "指定する")
        ctl7.BindData("自動", ComboBoxClass.SelectType.selectedValue)
        txtConvertPdfDpi.Text = "200"

        Dim ctl5 As New ComboBoxClass(cboConvertPdfColorReduction)
        ctl5.AddItem("しない", "しない")
        ctl5.AddItem("256色グレースケール", "256色グレースケール")
        ctl5.AddItem("白黒高画質", "白黒高画質 (ディザリング)")
        ctl5.AddItem("白黒", "白黒")
        ctl5.BindData("しない", ComboBoxClass.SelectType.selectedValue)

        Dim ctl3 As New ComboBoxClass(cboConvertPdfSizePattern)
        ctl3.AddItem("FIT", "イメージと同じ大きさにする")
        ctl3.AddItem("NearSizeFit", "最も近い定型サイズにする (ページにフィット)")
        ctl3.AddItem("DefinitionSize", "指定のサイズにする (ページにフィット)")
        ' "NearSizeFit" is the default pattern, and it is the only one under which the pattern
        ' handler enables the size-file checkbox.
        ctl3.BindData("NearSizeFit", ComboBoxClass.SelectType.selectedValue)

        Dim ctl4 As New ComboBoxClass(cboConvertPdfSizeSelect)
        ctl4.AddItem("A3", "A3")
        ctl4.AddItem("A4", "A4")
        ctl4.AddItem("A5", "A5")
        ctl4.AddItem("B4", "B4")
        ctl4.AddItem("B5", "B5")
        ctl4.AddItem("A3横", "A3横")
        ctl4.AddItem("A4横", "A4横")
        ctl4.AddItem("A5横", "A5横")
        ctl4.AddItem("B4横", "B4横")
        ctl4.AddItem("B5横", "B5横")
        ctl4.AddItem("A3縦", "A3縦")
        ctl4.AddItem("A4縦", "A4縦")
        ctl4.AddItem("A5縦", "A5縦")
        ctl4.AddItem("B4縦", "B4縦")
        ctl4.AddItem("B5縦", "B5縦")

        ' "A4" is selected by default even though the list only becomes usable under
        ' "DefinitionSize".
        ctl4.BindData("A4", ComboBoxClass.SelectType.selectedValue)

        Dim ctlPlus As New ComboBoxClass(cboConvertPdfOverlap)
        ctlPlus.AddItem("AddSeqNo", "ファイル名に連番を付与する")
        ctlPlus.AddItem("OverWrite", "上書きする")
        ctlPlus.BindData("AddSeqNo", ComboBoxClass.SelectType.selectedValue)

        ' The handlers are called directly because assigning Checked a value it already holds
        ' raises no CheckedChanged event. Without these calls the text boxes and labels could keep
        ' an Enabled state from an earlier node.
        chkConvertPdfRename_CheckedChanged(chkConvertPdfRename, Nothing)
        chkConvertPdfSizeFile_CheckedChanged(chkConvertPdfSizeFile, Nothing)

        chkConvertPdfSetFileNameToUserData.Checked = False
        chkConvertPdfSizeFile_CheckedChanged(chkConvertPdfSizeFile, Nothing)

        ' All three anti-aliasing options start cleared.
        chkConvertPdfBeforePdfToImageAntiAliasingText.Checked = False
        chkConvertPdfBeforePdfToImageAntiAliasingImage.Checked = False
        chkConvertPdfBeforePdfToImageAntiAliasingPath.Checked = False
    End Sub

End Class
