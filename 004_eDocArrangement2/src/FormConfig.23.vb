' Declares part of the settings form's WinForms controls and builds, in code, a panel headed by a
' "設定フォルダ" label. The fields hold controls for the common-settings, global-data and log tabs, and
' because they are WithEvents, handlers can bind to their events through Handles clauses.
' CreatePanelToolFolder creates one new control, the label. It then fills in and positions the
' existing PanelToolFolder and places it inside the second pane of SplitContainer1, with layout
' suspended on both the panel and the form while it does so.
Imports BelvoRo.DocuWorks
Imports BelvoRo.Pdf
Imports BelvoRo.Data
Imports BelvoRo.Control
Imports BelvoRo.QrUtility

Imports BelvoRo.Charset
Imports eDocArrangement2ServiceLib
Imports BelvoRo.ReadText

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These controls are Friend, so other code in the same assembly can reach them, and WithEvents
    ''' lets handlers attach through Handles; each must be assigned before it is used.
    ''' </summary>
    Friend WithEvents PanelHome As System.Windows.Forms.Panel
    Friend WithEvents tabCommon As System.Windows.Forms.TabControl
    Friend WithEvents tabCommonMain As System.Windows.Forms.TabPage
    Friend WithEvents Panel45 As System.Windows.Forms.Panel
    Friend WithEvents Panel154 As System.Windows.Forms.Panel
    Friend WithEvents Label121 As System.Windows.Forms.Label
    Friend WithEvents Label122 As System.Windows.Forms.Label
    Friend WithEvents cboCommonLogMaxLine As System.Windows.Forms.ComboBox
    Friend WithEvents chkCommonWriteLog As System.Windows.Forms.CheckBox
    Friend WithEvents chkCommonNotListClearBeforeSearch As System.Windows.Forms.CheckBox
    Friend WithEvents chkCommonIconDisable As System.Windows.Forms.CheckBox
    Friend WithEvents tabGlobalData As System.Windows.Forms.TabPage
    Friend WithEvents splGlobalData As System.Windows.Forms.SplitContainer
    Friend WithEvents livGlobalDataList As System.Windows.Forms.ListView
    Friend WithEvents Panel89 As System.Windows.Forms.Panel
    Friend WithEvents txtGlobalDataString As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Unlike the neighbouring fields, this check box is Private, so only FormConfig's own code can
    ''' reach it.
    ''' </summary>
    Private WithEvents chkGlobalDataMultiLine As System.Windows.Forms.CheckBox
    Friend WithEvents Panel87 As System.Windows.Forms.Panel
    Friend WithEvents txtGlobalDataName As System.Windows.Forms.TextBox
    Friend WithEvents Panel88 As System.Windows.Forms.Panel
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents Panel111 As System.Windows.Forms.Panel
    Friend WithEvents btnGlobalDataListUp As System.Windows.Forms.Button
    Friend WithEvents btnGlobalDataListDown As System.Windows.Forms.Button
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents Panel92 As System.Windows.Forms.Panel
    Friend WithEvents btnGlobalDataAdd As System.Windows.Forms.Button
    Friend WithEvents btnGlobalDataUpdate As System.Windows.Forms.Button
    Friend WithEvents btnGlobalDataDelete As System.Windows.Forms.Button
    Friend WithEvents tabCommonLog As System.Windows.Forms.TabPage
    Friend WithEvents Panel25 As System.Windows.Forms.Panel
    Friend WithEvents txtCommonErrLogFile As System.Windows.Forms.TextBox
    Friend WithEvents Panel26 As System.Windows.Forms.Panel
    Friend WithEvents btnCommonRefErrLogFile As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Panel23 As System.Windows.Forms.Panel
    Friend WithEvents txtCommonLogFile As System.Windows.Forms.TextBox
    Friend WithEvents Panel24 As System.Windows.Forms.Panel
    Friend WithEvents btnCommonRefLogFile As System.Windows.Forms.Button
    Friend WithEvents cboCommonLogAppendType As System.Windows.Forms.ComboBox
    Friend WithEvents lblCommonLogAppendType As System.Windows.Forms.Label
    Friend WithEvents txtCommonLogCyclicMax As System.Windows.Forms.TextBox
    Friend WithEvents lblCommonLogCyclicMax As System.Windows.Forms.Label
    Friend WithEvents rdoCommonLogAppend As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCommonLogCyclic As System.Windows.Forms.RadioButton
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents HomePanel2 As System.Windows.Forms.Panel
    Friend WithEvents HomeLabel1 As System.Windows.Forms.Label
    Friend WithEvents cboCommonLogCharSet As System.Windows.Forms.ComboBox
    Friend WithEvents PanelCommonReplaceYen As Panel
    Friend WithEvents chkCommonReplaceYen As CheckBox
    Friend WithEvents LabeTemporaryFolder As Label
    Friend WithEvents PanelTemporaryFolder As Panel
    Friend WithEvents txtCommonTemporaryFolder As TextBox
    Friend WithEvents PanelReferTemporaryFolder As Panel

#Region "パスタブ"

    ''' <summary>
    ''' ツールフォルダタブを作成
    ''' </summary>
    Private Sub CreatePanelToolFolder()

        ' This method creates only the label, so PanelToolFolder and SplitContainer1 must already
        ' be assigned. Otherwise the calls below throw a NullReferenceException.
        Me.ToolFolderLabel1 = New System.Windows.Forms.Label()

        ' Layout is suspended on the panel and the form before any property is set, so that adding
        ' the label and resizing do not each trigger a layout pass. The two ResumeLayout calls at
        ' the end close these suspensions.
        Me.PanelToolFolder.SuspendLayout()
        Me.SuspendLayout()

        ' 
        ' PanelToolFolder
        ' 
        Me.PanelToolFolder.Controls.Add(Me.ToolFolderLabel1)
        ' This method sets no Dock on the panel, so this location and size are fixed pixel values
        ' within SplitContainer1.Panel2.
        Me.PanelToolFolder.Location = New System.Drawing.Point(170, 121)
        Me.PanelToolFolder.Name = "PanelToolFolder"
        Me.PanelToolFolder.Size = New System.Drawing.Size(460, 208)
        Me.PanelToolFolder.TabIndex = 32
        ' 
        ' ToolFolderLabel1
        ' 
        Me.ToolFolderLabel1.BackColor = System.Drawing.Color.Gray
        ' Docked to the top with the same 460-pixel width as the panel, the label forms an
        ' 18-pixel header strip, which leaves 190 of the panel's 208 pixels below it.
        Me.ToolFolderLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolFolderLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolFolderLabel1.Location = New System.Drawing.Point(0, 0)
        Me.ToolFolderLabel1.Name = "ToolFolderLabel1"
        ' Five pixels of left padding keep the middle-left aligned text off the panel's edge.
        Me.ToolFolderLabel1.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.ToolFolderLabel1.Size = New System.Drawing.Size(460, 18)
        Me.ToolFolderLabel1.TabIndex = 11
        Me.ToolFolderLabel1.Text = "設定フォルダ"
        Me.ToolFolderLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        ' 
        ' SplitContainer1.Panel2
        ' 
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelToolFolder)
        ' ResumeLayout(False) ends the suspension without forcing an immediate layout, so the
        ' pending layout is applied on the next layout pass. The panel is resumed before the form,
        ' in the same order as the suspend calls.
        Me.PanelToolFolder.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
