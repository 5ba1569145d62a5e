' Builds the settings panel for the re-printing step of the configuration form and fills in its
' default value. CreatePanelPrintXdw creates the child controls, docks them into PanelPrintXdw and
' places that panel in SplitContainer1.Panel2. The panel holds a gray heading strip, a row with a
' "file" label and text box, and a fixed explanatory note. When a tree node is selected,
' InitializeControlOnPrintXdwType writes a literal placeholder token into the text box, so
' CreatePanelPrintXdw must run before it. The class also declares the WithEvents fields for the
' text-reading step's panel.
Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    '*---------------------------------------------------------------------------------------
    '* [ファンクション] ノード選択時の画面初期化（再DocuWorks化）
    '*---------------------------------------------------------------------------------------
    Private Sub InitializeControlOnPrintXdwType(ByVal vNode As TreeNode)
        '*** ファイル名 ***
        Me.txtPrintXdwInputFile.Text = "{%GET(FullPathFileName)}"
    End Sub


    '*** PrintXdw ***
    Private Sub CreatePanelPrintXdw()

        ' Only the child controls are created here, not PanelPrintXdw itself. PanelPrintXdw and
        ' SplitContainer1 must already be assigned, or the SuspendLayout and Controls.Add calls
        ' below throw a NullReferenceException.
        Me.PrintXdwPanel1 = New System.Windows.Forms.Panel
        Me.txtPrintXdwInputFile = New System.Windows.Forms.TextBox
        Me.PrintXdwLabel2 = New System.Windows.Forms.Label
        Me.PrintXdwLabel3 = New System.Windows.Forms.Label
        Me.PrintXdwLabel1 = New System.Windows.Forms.Label

        ' Layout is suspended on both panels and on the form so that the property settings below
        ' don't each start a layout pass. The ResumeLayout(False) and PerformLayout calls at the
        ' end then run one pass after all sizes and docks are set.
        Me.PanelPrintXdw.SuspendLayout()
        Me.PrintXdwPanel1.SuspendLayout()
        Me.SuspendLayout()
        '*
        '* PanelPrintXdw
        '*
        Me.PanelPrintXdw.Controls.Add(Me.PrintXdwPanel1)
        Me.PanelPrintXdw.Controls.Add(Me.PrintXdwLabel3)
        ' Docked controls are laid out from the end of the Controls collection backwards.
        ' PrintXdwLabel1, added last, takes the top strip first (height 18), and PrintXdwPanel1,
        ' added first, docks beneath it at y = 18, matching its Location. PrintXdwLabel3 is not
        ' docked and keeps its fixed position.
        Me.PanelPrintXdw.Controls.Add(Me.PrintXdwLabel1)
        Me.PanelPrintXdw.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PanelPrintXdw.Location = New System.Drawing.Point(12, 12)
        Me.PanelPrintXdw.Name = "PanelPrintXdw"
        Me.PanelPrintXdw.Size = New System.Drawing.Size(411, 208)
        Me.PanelPrintXdw.TabIndex = 34
        '*
        '* PrintXdwPanel1
        '*
        Me.PrintXdwPanel1.AutoSize = True
        Me.PrintXdwPanel1.Controls.Add(Me.txtPrintXdwInputFile)
        Me.PrintXdwPanel1.Controls.Add(Me.PrintXdwLabel2)
        Me.PrintXdwPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PrintXdwPanel1.Location = New System.Drawing.Point(0, 18)
        Me.PrintXdwPanel1.Name = "PrintXdwPanel1"
        Me.PrintXdwPanel1.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        ' AutoSize is on, so the height follows the content: top padding 10 plus the text box
        ' height 27 plus bottom padding 5 gives the 42 set here.
        Me.PrintXdwPanel1.Size = New System.Drawing.Size(411, 42)
        Me.PrintXdwPanel1.TabIndex = 13
        '*
        '* txtPrintXdwInputFile
        '*
        Me.txtPrintXdwInputFile.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtPrintXdwInputFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' The x of 81 comes from docking. PrintXdwLabel2, added after the text box, docks Left
        ' first and takes the padding of 10 plus its own width of 71. The Top-docked text box then
        ' fills the remaining width starting at 81.
        Me.txtPrintXdwInputFile.Location = New System.Drawing.Point(81, 10)
        Me.txtPrintXdwInputFile.Name = "txtPrintXdwInputFile"
        Me.txtPrintXdwInputFile.Size = New System.Drawing.Size(320, 27)
        Me.txtPrintXdwInputFile.TabIndex = 0
        '*
        '* PrintXdwLabel2
        '*
        Me.PrintXdwLabel2.AutoSize = True
        Me.PrintXdwLabel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.PrintXdwLabel2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PrintXdwLabel2.Location = New System.Drawing.Point(10, 10)
        Me.PrintXdwLabel2.Name = "PrintXdwLabel2"
        ' The top padding of 4 lowers the label text to line up with the text box beside it, and
        ' the right padding of 10 keeps a gap before the text box.
        Me.PrintXdwLabel2.Padding = New System.Windows.Forms.Padding(0, 4, 10, 0)
        Me.PrintXdwLabel2.Size = New System.Drawing.Size(71, 24)
        Me.PrintXdwLabel2.TabIndex = 4
        Me.PrintXdwLabel2.Text = "ファイル"
        '*
        '* PrintXdwLabel3
        '*
        Me.PrintXdwLabel3.AutoSize = True
        Me.PrintXdwLabel3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' y = 72 leaves 12 pixels below the docked block, which ends at 18 + 42 = 60.
        Me.PrintXdwLabel3.Location = New System.Drawing.Point(10, 72)
        Me.PrintXdwLabel3.Name = "PrintXdwLabel3"
        Me.PrintXdwLabel3.Size = New System.Drawing.Size(301, 80)
        Me.PrintXdwLabel3.TabIndex = 12
        ' The ChrW(13) and ChrW(10) pairs break the note into four lines. It tells the user that
        ' printing happens at run time and that annotations are embedded in the document. It also
        ' says the step cannot be used while an XDW document is open and must be placed after the
        ' close step. AutoSize is on, so the 301x80 size is recalculated from this text.
        Me.PrintXdwLabel3.Text = "実行時にDocuWorksプリンタに印刷を行います。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "アノテーションは文書に埋め込まれます。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "XDW文書のオープン中は使用" &
    "できませんので、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "クローズの後に配置してください。"
        '*
        '* PrintXdwLabel1
        '*
        Me.PrintXdwLabel1.BackColor = System.Drawing.Color.Gray
        ' With a gray background and Dock Top, this label forms the heading strip across the full
        ' 411 width of the panel.
        Me.PrintXdwLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PrintXdwLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PrintXdwLabel1.Location = New System.Drawing.Point(0, 0)
        Me.PrintXdwLabel1.Name = "PrintXdwLabel1"
        Me.PrintXdwLabel1.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.PrintXdwLabel1.Size = New System.Drawing.Size(411, 18)
        Me.PrintXdwLabel1.TabIndex = 11
        Me.PrintXdwLabel1.Text = "再DocuWorks化"
        Me.PrintXdwLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

        ' The panel is added to the split container's second pane only after all of its children
        ' are attached and configured.
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelPrintXdw)
        Me.PanelPrintXdw.ResumeLayout(False)
        Me.PanelPrintXdw.PerformLayout()
        Me.PrintXdwPanel1.ResumeLayout(False)
        Me.PrintXdwPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub


    '*** PrintXdw ***
    Friend WithEvents PanelPrintXdw As System.Windows.Forms.Panel
    ''' <summary>
    ''' WithEvents lets handlers in FormConfig attach through Handles clauses. These fields are
    ''' Nothing until CreatePanelPrintXdw assigns them.
    ''' </summary>
    Friend WithEvents PrintXdwLabel3 As System.Windows.Forms.Label
    Friend WithEvents PrintXdwLabel1 As System.Windows.Forms.Label
    Friend WithEvents PrintXdwPanel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' InitializeControlOnPrintXdwType writes the default token into this box, so the box must
    ''' already exist when a node is selected.
    ''' </summary>
    Friend WithEvents txtPrintXdwInputFile As System.Windows.Forms.TextBox
    Friend WithEvents PrintXdwLabel2 As System.Windows.Forms.Label

    '*** ReadText ***
    Friend WithEvents PanelReadText As System.Windows.Forms.Panel
    ''' <summary>
    ''' These text-reading controls are only declared here. CreatePanelPrintXdw neither creates nor
    ''' lays them out, so they stay Nothing until assigned elsewhere.
    ''' </summary>
    Friend WithEvents TabReadText As System.Windows.Forms.TabControl
    Friend WithEvents TabReadTextMain As System.Windows.Forms.TabPage
    Friend WithEvents Panel29 As System.Windows.Forms.Panel
    Friend WithEvents txtReadTextSeparateCount As System.Windows.Forms.TextBox
    Friend WithEvents lblReadTextSeparateCount As System.Windows.Forms.Label
    Friend WithEvents chkReadTextSeparateCheck As System.Windows.Forms.CheckBox
    Friend WithEvents cboReadTextQuartProcType As System.Windows.Forms.ComboBox
    Friend WithEvents lblReadTextQuartProcType As System.Windows.Forms.Label
    Friend WithEvents Panel27 As System.Windows.Forms.Panel
    Friend WithEvents txtReadTextDataLine As System.Windows.Forms.TextBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents txtReadTextHeaderLine As System.Windows.Forms.TextBox
    Friend WithEvents lblReadTextHeaderLine As System.Windows.Forms.Label
    Friend WithEvents TabReadTextSkip As System.Windows.Forms.TabPage
    Friend WithEvents Panel30 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents livReadTextSkipList As System.Windows.Forms.ListView
    Friend WithEvents Panel31 As System.Windows.Forms.Panel
    Friend WithEvents Panel35 As System.Windows.Forms.Panel
    Friend WithEvents txtReadTextSkipItemValue As System.Windows.Forms.TextBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Panel33 As System.Windows.Forms.Panel
    Friend WithEvents cboReadTextSkipSign As System.Windows.Forms.ComboBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Panel34 As System.Windows.Forms.Panel
    Friend WithEvents txtReadTextSkipItemName As System.Windows.Forms.TextBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Panel36 As System.Windows.Forms.Panel
    Friend WithEvents cboReadTextSkipOperation As System.Windows.Forms.ComboBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents cboReadTextSkipItemType As System.Windows.Forms.ComboBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Panel32 As System.Windows.Forms.Panel
    Friend WithEvents btnReadTextSkipDown As System.Windows.Forms.Button
    Friend WithEvents btnReadTextSkipUp As System.Windows.Forms.Button
    Friend WithEvents btnReadTextSkipDelete As System.Windows.Forms.Button
    Friend WithEvents btnReadTextSkipAdd As System.Windows.Forms.Button
    Friend WithEvents Panel44 As System.Windows.Forms.Panel
    Friend WithEvents cboReadTextSkipBehavior As System.Windows.Forms.ComboBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Panel28 As System.Windows.Forms.Panel
    Friend WithEvents cboReadTextEncoding As System.Windows.Forms.ComboBox
    Friend WithEvents cboReadTextFileType As System.Windows.Forms.ComboBox
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Panel61 As System.Windows.Forms.Panel
End Class
