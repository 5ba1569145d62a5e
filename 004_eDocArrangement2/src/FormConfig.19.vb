' Sets up the QR decoding (Qr2) settings controls of the configuration form for a tree node, and
' keeps their dependent panels enabled only when the matching checkbox is ticked. The initializer
' fills the combo boxes from fixed entries and from names found under the node's parent, writes
' default text values, and then unchecks each option box and calls its handler directly. Each
' CheckedChanged handler shows any exception through ErrorMessage rather than letting it escape.
Imports eDocArrangement2.ModuleMain
Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ' -------------------------------------------------------------------------------- 
    '   初期化
    ' -------------------------------------------------------------------------------- 
    Private Sub InitializeControlOnDecodeQr2Type(ByVal vNode As TreeNode)
        ' コンボボックスを初期化します
        Dim vOpenXdwNameEnumerateNames As New ArrayList
        ' The fixed placeholder entry goes in first, so it always heads the open-reference list
        ' ahead of any names found in the tree.
        vOpenXdwNameEnumerateNames.Add("{%DW_GET(OpenName)}")
        ' Appends the names gathered for the "OpenXdwType" tag, searched from the parent of the
        ' node being configured, after the placeholder.
        mTreeCtrl.FindTagAllEnumerateNames("OpenXdwType", vNode.Parent, vOpenXdwNameEnumerateNames)
        Dim vComboBoxDecodeQr2Mode As New ComboBoxClass(cboDecodeQr2Mode)
        vComboBoxDecodeQr2Mode.AddItem("SpeedPriority", "速度優先")
        vComboBoxDecodeQr2Mode.AddItem("Standard", "標準")
        vComboBoxDecodeQr2Mode.AddItem("RecognitionPriority", "認識優先")
        ' The mode list is bound with "Standard" passed as the initial key, so a new node starts
        ' between the speed and recognition priorities.
        vComboBoxDecodeQr2Mode.BindData("Standard")

        Dim vComboBoxOpenReference As New ComboBoxClass(cboDecodeQr2OpenReference)
        For Each name As String In vOpenXdwNameEnumerateNames
            vComboBoxOpenReference.AddItem(name)
        Next
        vComboBoxOpenReference.BindData()
        vComboBoxOpenReference = Nothing

        ' テキストボックスを初期化します。
        Dim vPageEnumerateNames As ArrayList = New ArrayList
        ' The page default depends on the tree: if a "LoopXdwPageType" name is found from the
        ' parent, the page follows the loop count placeholder; with none found it falls back to
        ' page "1".
        mTreeCtrl.FindTagEnumerateNames("LoopXdwPageType", vNode.Parent, vPageEnumerateNames)
        If vPageEnumerateNames.Count > 0 Then
            txtDecodeQr2Page.Text = "{%DW_GET(PageLoopCount)}"
        Else
            txtDecodeQr2Page.Text = "1"
        End If

        chkDecodeQr2SearchString.Checked = False
        ' The handler is called directly because setting Checked to False raises CheckedChanged
        ' only when the value actually changes; without this call, a box that was already
        ' unchecked could leave its panel enabled.
        chkDecodeQr2SearchString_CheckedChanged(Nothing, Nothing)
        txtDecodeQr2SearchString.Text = ""
        chkDecodeQr2Range.Checked = False
        chkDecodeQr2Range_CheckedChanged(Nothing, Nothing)
        ' The range and advanced text boxes get defaults even while their panels are disabled, so
        ' the values are already there when the user ticks the box.
        txtDecodeQr2RangeStartX.Text = "0"
        txtDecodeQr2RangeEndX.Text = "100"
        txtDecodeQr2RangeStartY.Text = "0"
        txtDecodeQr2RangeEndY.Text = "100"
        chkDecodeQr2SplitMark.Checked = False
        chkDecodeQr2SplitMark_CheckedChanged(Nothing, Nothing)
        txtDecodeQr2SplitData.Text = ""
        chkDecodeQr2AdvancedSettings.Checked = False
        chkDecodeQr2AdvancedSettings_CheckedChanged(Nothing, Nothing)
        txtDecodeQr2TimeBudgetMs.Text = "8000"
        txtDecodeQr2BrightnessBorder.Text = "0"
        txtDecodeQr2MinimumModuleSize.Text = "1"
        txtDecodeQr2MinFinderModuleSize.Text = "2.5"
        txtDecodeQr2MaxSymbols.Text = "0"

        Dim vComboBoxDecodeQr2CharSet As New ComboBoxClass(cboDecodeQr2CharSet)
        ' Character-set items are keyed by the strings "1", "2" and "0", and "1" is passed as the
        ' initial key.
        vComboBoxDecodeQr2CharSet.AddItem(CStr(1), "ShiftJIS")
        vComboBoxDecodeQr2CharSet.AddItem(CStr(2), "UTF-8")
        vComboBoxDecodeQr2CharSet.AddItem(CStr(0), "自動判定")
        vComboBoxDecodeQr2CharSet.BindData(CStr(1))
    End Sub

    ''' <summary>
    ''' Enables panel 13, which holds the search-string input, only while the box is checked.
    ''' </summary>
    Private Sub chkDecodeQr2SearchString_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDecodeQr2SearchString.CheckedChanged
        Try
            If chkDecodeQr2SearchString.Checked Then
                DecodeQr2Panel13.Enabled = True
            Else
                DecodeQr2Panel13.Enabled = False
            End If
        Catch exp As Exception
            ' 例外が発生した時
            ErrorMessage(exp)
        End Try
    End Sub

    Private Sub chkDecodeQr2Range_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDecodeQr2Range.CheckedChanged
        Try
            If chkDecodeQr2Range.Checked Then
                DecodeQr2Panel8.Enabled = True
            Else
                DecodeQr2Panel8.Enabled = False
            End If
        Catch exp As Exception
            ' 例外が発生した時
            ErrorMessage(exp)
        End Try
    End Sub

    Private Sub chkDecodeQr2SplitMark_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDecodeQr2SplitMark.CheckedChanged
        Try
            If chkDecodeQr2SplitMark.Checked Then
                DecodeQr2Panel15.Enabled = True
            Else
                DecodeQr2Panel15.Enabled = False
            End If
        Catch exp As Exception
            ' 例外が発生した時
            ErrorMessage(exp)
        End Try
    End Sub

    ''' <summary>
    ''' All five advanced-setting panels follow the one checkbox together, so none can be edited on
    ''' its own.
    ''' </summary>
    Private Sub chkDecodeQr2AdvancedSettings_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDecodeQr2AdvancedSettings.CheckedChanged
        Try
            DecodeQr2PanelTimeBudgetMs.Enabled = chkDecodeQr2AdvancedSettings.Checked
            DecodeQr2PanelBrightnessBorder.Enabled = chkDecodeQr2AdvancedSettings.Checked
            DecodeQr2PanelMinimumModuleSize.Enabled = chkDecodeQr2AdvancedSettings.Checked
            DecodeQr2PanelMinFinderModuleSize.Enabled = chkDecodeQr2AdvancedSettings.Checked
            DecodeQr2PanelMaxSymbols.Enabled = chkDecodeQr2AdvancedSettings.Checked
        Catch exp As Exception
            ' 例外が発生した時
            ErrorMessage(exp)
        End Try
    End Sub
End Class
