' Builds the database-connection settings panel in code and sets default values on the QR-decode
' settings controls. CreatePanelDbConnect creates a check box, a DB definition combo box and their
' labels, nests them in docked panels and adds PanelDbConnect to SplitContainer1.Panel2.
' InitializeControlOnDecodeQrType fills the QR settings from nodes found through mTreeCtrl,
' starting at the parent of the given tree node, then sets fixed defaults. The CheckedChanged
' handlers keep each optional sub-panel's Enabled state equal to its check box, and the
' initializer calls them directly so the panels match the defaults it sets.
Imports Microsoft.VisualBasic.FileIO

Imports BelvoRo.Control
Imports BelvoRo.DocuWorks
Imports eDocArrangement2Lib
Imports eDocArrangement2ServiceLib
Imports eDocArrangement2ServiceLib.Document
Imports System.Windows.Forms

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' PanelDbConnect and SplitContainer1 are used here but not created, so they must already exist
    ''' when this runs, or the first SuspendLayout call fails.
    ''' </summary>
    Private Sub CreatePanelDbConnect()

        Me.chkDbConnectTransactionStart = New CheckBox
        Me.Panel73 = New Panel
        Me.Panel74 = New Panel
        Me.cboDbConnectDbReference = New ComboBox
        Me.Label67 = New Label
        Me.Label68 = New Label

        ' Layout is suspended on every container being filled, so the docking and size settings
        ' below are applied in one pass when layout resumes at the end.
        Me.PanelDbConnect.SuspendLayout()
        Me.Panel73.SuspendLayout()
        Me.Panel74.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelDbConnect
        '
        Me.PanelDbConnect.Controls.Add(Me.chkDbConnectTransactionStart)
        ' Top-docked controls are arranged from the last added to the first, so Label68 takes the
        ' top 18 pixels and Panel73 docks below it at y = 18.
        Me.PanelDbConnect.Controls.Add(Me.Panel73)
        Me.PanelDbConnect.Controls.Add(Me.Label68)
        ' The check box is not docked and sits at a fixed y of 69, just below Panel73's bottom at
        ' 18 + 45 = 63.
        Me.PanelDbConnect.Location = New System.Drawing.Point(106, 74)
        Me.PanelDbConnect.Name = "PanelDbConnect"
        Me.PanelDbConnect.Size = New System.Drawing.Size(588, 303)
        Me.PanelDbConnect.TabIndex = 17
        '
        'chkDbConnectTransactionStart
        '
        Me.chkDbConnectTransactionStart.AutoSize = True
        ' The transaction check box starts checked.
        Me.chkDbConnectTransactionStart.Checked = True
        Me.chkDbConnectTransactionStart.CheckState = System.Windows.Forms.CheckState.Checked
        ' Character set 128 is the Windows Shift-JIS charset, matching the Japanese face and text
        ' used by every control in this panel.
        Me.chkDbConnectTransactionStart.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkDbConnectTransactionStart.Location = New System.Drawing.Point(15, 69)
        Me.chkDbConnectTransactionStart.Name = "chkDbConnectTransactionStart"
        Me.chkDbConnectTransactionStart.Size = New System.Drawing.Size(236, 24)
        Me.chkDbConnectTransactionStart.TabIndex = 13
        Me.chkDbConnectTransactionStart.Text = "接続後トランザクションを開始する"
        Me.chkDbConnectTransactionStart.UseVisualStyleBackColor = True
        '
        'Panel73
        '
        Me.Panel73.AutoSize = True
        ' Label67 is added after Panel74, so it is docked first on the left at 110 wide. Panel74
        ' then fills the remaining top strip, 588 - 110 = 478 wide, starting at x = 110.
        Me.Panel73.Controls.Add(Me.Panel74)
        Me.Panel73.Controls.Add(Me.Label67)
        Me.Panel73.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel73.Location = New System.Drawing.Point(0, 18)
        Me.Panel73.Name = "Panel73"
        Me.Panel73.Size = New System.Drawing.Size(588, 45)
        Me.Panel73.TabIndex = 12
        '
        'Panel74
        '
        Me.Panel74.Controls.Add(Me.cboDbConnectDbReference)
        Me.Panel74.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel74.Location = New System.Drawing.Point(110, 0)
        Me.Panel74.Name = "Panel74"
        ' With this padding, the Fill-docked combo box sits at (10, 10) and is 478 - 20 = 458
        ' wide.
        Me.Panel74.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel74.Size = New System.Drawing.Size(478, 45)
        Me.Panel74.TabIndex = 5
        '
        'cboDbConnectDbReference
        '
        Me.cboDbConnectDbReference.Dock = System.Windows.Forms.DockStyle.Fill
        ' DropDownList allows only the listed DB definition names to be chosen, not free text.
        Me.cboDbConnectDbReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDbConnectDbReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboDbConnectDbReference.FormattingEnabled = True
        Me.cboDbConnectDbReference.Location = New System.Drawing.Point(10, 10)
        Me.cboDbConnectDbReference.Name = "cboDbConnectDbReference"
        Me.cboDbConnectDbReference.Size = New System.Drawing.Size(458, 28)
        Me.cboDbConnectDbReference.TabIndex = 2
        '
        'Label67
        '
        Me.Label67.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label67.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label67.Location = New System.Drawing.Point(0, 0)
        Me.Label67.Name = "Label67"
        Me.Label67.Padding = New System.Windows.Forms.Padding(10, 14, 10, 5)
        Me.Label67.Size = New System.Drawing.Size(110, 45)
        Me.Label67.TabIndex = 4
        Me.Label67.Text = "DB定義名"
        '
        'Label68
        '
        Me.Label68.BackColor = System.Drawing.Color.Gray
        Me.Label68.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label68.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label68.Location = New System.Drawing.Point(0, 0)
        Me.Label68.Name = "Label68"
        Me.Label68.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label68.Size = New System.Drawing.Size(588, 18)
        Me.Label68.TabIndex = 11
        Me.Label68.Text = "データベース接続"
        Me.Label68.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelDbConnect)
        '
        'FormConfig
        '
        Me.PanelDbConnect.ResumeLayout(False)
        ' Only the outer panel is told to lay out now, which arranges its docked children after
        ' the suspended changes.
        Me.PanelDbConnect.PerformLayout()
        Me.Panel73.ResumeLayout(False)
        Me.Panel74.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub


    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach the check box handlers to these fields.
    ''' </summary>
    Friend WithEvents PanelDecodeQr As Panel
    Friend WithEvents DecodeQrPanel1 As Panel
    Friend WithEvents DecodeQrLabel1 As Label
    Friend WithEvents DecodeQrPanel3 As Panel
    Friend WithEvents txtDecodeQrPage As TextBox
    Friend WithEvents DecodeQrPanel2 As Panel
    Friend WithEvents DecodeQrPanel11 As Panel
    Friend WithEvents cboDecodeQrOpenReference As ComboBox
    Friend WithEvents DecodeQrLabel2 As Label
    Friend WithEvents DecodeQrPanel4 As Panel
    Friend WithEvents DecodeQrPanel6 As Panel
    Friend WithEvents txtDecodeQrMaximunDetection As TextBox
    Friend WithEvents DecodeQrLabel5 As Label
    Friend WithEvents DecodeQrPanel5 As Panel
    Friend WithEvents DecodeQrLabel10 As Label
    Friend WithEvents txtDecodeQrResolution As TextBox
    Friend WithEvents DecodeQrLabel4 As Label
    Friend WithEvents DecodeQrPanel7 As Panel
    Friend WithEvents DecodeQrGroupBox1 As GroupBox
    Friend WithEvents chkDecodeQrRange As CheckBox
    Friend WithEvents DecodeQrPanel8 As Panel
    Friend WithEvents DecodeQrPanel10 As Panel
    Friend WithEvents txtDecodeQrRangeEndY As TextBox
    Friend WithEvents DecodeQrLabel9 As Label
    Friend WithEvents DecodeQrLabel8 As Label
    Friend WithEvents txtDecodeQrRangeStartY As TextBox
    Friend WithEvents DecodeQrPanel9 As Panel
    Friend WithEvents txtDecodeQrRangeEndX As TextBox
    Friend WithEvents DecodeQrLabel7 As Label
    Friend WithEvents txtDecodeQrRangeStartX As TextBox
    Friend WithEvents DecodeQrLabel6 As Label
    Friend WithEvents DecodeQrLabel3 As Label
    Friend WithEvents DecodeQrPanel12 As Panel
    Friend WithEvents DecodeQrGroupBox2 As GroupBox
    Friend WithEvents DecodeQrPanel13 As Panel
    Friend WithEvents txtDecodeQrSearchString As TextBox
    Friend WithEvents DecodeQrLabel11 As Label
    Friend WithEvents chkDecodeQrSearchString As CheckBox
    Friend WithEvents DecodeQrPanel14 As Panel
    Friend WithEvents DecodeQrGroupBox12 As GroupBox
    Friend WithEvents DecodeQrPanel15 As Panel
    Friend WithEvents txtDecodeQrSplitData As TextBox
    Friend WithEvents DecodeQrLabel14 As Label
    Friend WithEvents chkDecodeQrSplitMark As CheckBox
    Friend WithEvents DecodeQrPanel16 As Panel
    Friend WithEvents cboDecodeCharSet As ComboBox
    Friend WithEvents DecodeQrLabel15 As Label

    ''' <summary>
    ''' Sets the defaults for a QR-decode node. The open method choices and the page default depend
    ''' on what mTreeCtrl finds from vNode.Parent, and all other values are fixed.
    ''' </summary>
    Private Sub InitializeControlOnDecodeQrType(vNode As TreeNode)
        '開き方
        Dim Names As New ArrayList
        ' The placeholder expression is added first, so it stays at the top of the list. The names
        ' collected from OpenXdwType nodes are appended after it.
        Names.Add("{%DW_GET(OpenName)}")
        mTreeCtrl.FindTagAllEnumerateNames("OpenXdwType", vNode.Parent, Names)
        With New ComboBoxClass(cboDecodeQrOpenReference)
            For Each Name As String In Names
                .AddItem(Name)
            Next
            .BindData(Nothing, ComboBoxClass.SelectType.selectedValue)
        End With
        'ループ処理
        Dim List1 As New ArrayList
        mTreeCtrl.FindTagEnumerateNames("LoopXdwPageType", vNode.Parent, List1)
        ' If any LoopXdwPageType node is found, the page defaults to the loop counter expression.
        ' Otherwise it defaults to the literal page "1".
        If List1.Count > 0 Then
            txtDecodeQrPage.Text = "{%DW_GET(PageLoopCount)}"
        Else
            txtDecodeQrPage.Text = "1"
        End If
        'QRコード検出上限
        txtDecodeQrMaximunDetection.Text = "20"
        'Dpi
        txtDecodeQrResolution.Text = "300"
        'ファイル検索文字列
        chkDecodeQrSearchString.Checked = False
        ' Setting Checked to False raises CheckedChanged only if the value actually changes.
        ' Calling the handler directly ensures DecodeQrPanel13 is disabled even when the box was
        ' already unchecked.
        chkDecodeQrSearchString_CheckedChanged(Nothing, Nothing)
        txtDecodeQrSearchString.Text = ""
        'デコード範囲
        chkDecodeQrRange.Checked = False
        ' The handler is called for the same reason as above, so the range input panel
        ' DecodeQrPanel8 starts disabled.
        chkDecodeQrRange_CheckedChanged(Nothing, Nothing)
        ' Both axes default to the span 0 to 100, the full range these fields allow for by
        ' default.
        txtDecodeQrRangeStartX.Text = "0"
        txtDecodeQrRangeEndX.Text = "100"
        txtDecodeQrRangeStartY.Text = "0"
        txtDecodeQrRangeEndY.Text = "100"
        ' Each item pairs a stored value with a display text. ShiftJIS is 1, UTF-8 is 2 and 自動判定
        ' is 0, listed last. BindData(1, selectedValue) selects by value, so ShiftJIS is
        ' preselected.
        With New ComboBoxClass(cboDecodeCharSet)
            .AddItem(1, "ShiftJIS")
            .AddItem(2, "UTF-8")
            .AddItem(0, "自動判定")
            .BindData(1, ComboBoxClass.SelectType.selectedValue)
        End With
        '拡張コマンド区切り文字
        chkDecodeQrSplitMark.Checked = False
        ' The handler is called directly so the split-mark controls match the unchecked default,
        ' as with the other check boxes.
        chkDecodeQrSplitMark_CheckedChanged(Nothing, Nothing)
        txtDecodeQrSplitData.Text = ""

    End Sub

    ''' <summary>
    ''' Enables DecodeQrPanel13 only while the search-string box is checked. Any exception is passed
    ''' to ErrorMessage instead of leaving the event handler.
    ''' </summary>
    Private Sub chkDecodeQrSearchString_CheckedChanged(sender As Object, e As EventArgs) Handles chkDecodeQrSearchString.CheckedChanged
        Try
            If chkDecodeQrSearchString.Checked = True Then
                DecodeQrPanel13.Enabled = True
            Else
                DecodeQrPanel13.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the decode-range panel DecodeQrPanel8 enabled only while chkDecodeQrRange is checked.
    ''' Errors are reported through ErrorMessage.
    ''' </summary>
    Private Sub chkDecodeQrRange_CheckedChanged(sender As Object, e As EventArgs) Handles chkDecodeQrRange.CheckedChanged
        Try
            If chkDecodeQrRange.Checked = True Then
                DecodeQrPanel8.Enabled = True
            Else
                DecodeQrPanel8.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

End Class
