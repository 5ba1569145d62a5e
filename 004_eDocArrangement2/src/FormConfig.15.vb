' Builds two settings pages of the configuration form and wires the handlers that act on them: a
' table-definition page with a DB file row, an SQL list and an SQL editor in a horizontal split,
' and a database-list page with a title bar, an add button and a hint. Each Create method assigns
' the Friend WithEvents fields, which attaches any Handles procedure such as the add-database
' click, and then places its page in SplitContainer1.Panel2. PanelDatabase, PanelDatabaseList and
' SplitContainer1 have to exist before the Create methods run. InitializeControlOnDbConnectType
' reads type names from mTreeCtrl and fills the connection page's combo box and check box.
Imports BelvoRo.Control
Imports BelvoRo.Data
Imports BelvoRo.QrUtility

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

#Region "メンバー"
#End Region
#Region "プロパティ"
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' データベースリストパネル
    ''' </summary>
    Friend WithEvents PanelDatabaseList As System.Windows.Forms.Panel
    ''' <summary>
    ''' Created by CreatePanelDatabaseList as the gray title bar docked across the top of the
    ''' database-list page.
    ''' </summary>
    Friend WithEvents Label65 As System.Windows.Forms.Label
    ''' <summary>
    ''' データベースリストパネル(データベースリスト説明パネル)
    ''' </summary>
    Friend WithEvents DatabaseListPanel2 As System.Windows.Forms.Panel
    ''' <summary>
    ''' データベースリストパネル(データベースリスト説明ラベル)
    ''' </summary>
    Friend WithEvents DatabaseListLabel3 As System.Windows.Forms.Label
    ''' <summary>
    ''' データベースリストパネル(コマンドパネル)
    ''' </summary>
    Friend WithEvents DatabaseListPanel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' データベースの追加ボタン
    ''' </summary>
    Friend WithEvents btnDatabaseListAddDatabase As System.Windows.Forms.Button
#End Region

#Region "コンポーネント"

    ''' <summary>
    ''' Builds the table-definition page and adds it to SplitContainer1.Panel2. PanelDatabase and
    ''' SplitContainer1 must already exist, because this method uses them but creates neither.
    ''' </summary>
    Private Sub CreatePanelDatabase()

        ' Every control is created here, before any property is set or any Add call runs, so the
        ' wiring below never meets an unassigned field. Assigning a WithEvents field also hooks
        ' its Handles procedures at this point.
        Me.splitDbTable = New System.Windows.Forms.SplitContainer()
        Me.Panel50 = New System.Windows.Forms.Panel()
        Me.livDatabaseDbTableSql = New System.Windows.Forms.ListView()
        Me.Panel52 = New System.Windows.Forms.Panel()
        Me.btnDatabaseDbTableSqlDelete = New System.Windows.Forms.Button()
        Me.Panel54 = New System.Windows.Forms.Panel()
        Me.txtDatabaseDbTableSql = New System.Windows.Forms.TextBox()
        Me.Panel53 = New System.Windows.Forms.Panel()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Panel55 = New System.Windows.Forms.Panel()
        Me.btnDatabaseDbTableSqlAdd = New System.Windows.Forms.Button()
        Me.Panel47 = New System.Windows.Forms.Panel()
        Me.txtDatabaseUserDbPath = New System.Windows.Forms.TextBox()
        Me.Panel49 = New System.Windows.Forms.Panel()
        Me.btnDatabaseUserDbPathRef = New System.Windows.Forms.Button()
        Me.Panel46 = New System.Windows.Forms.Panel()
        Me.btnDatabaseDbTableRead = New System.Windows.Forms.Button()
        Me.lblCommonUserDb = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        ' Layout is suspended on every container before children are added and resumed afterwards,
        ' so docking is worked out once rather than after each Add.
        Me.PanelDatabase.SuspendLayout()
        ' BeginInit here and EndInit near the end bracket the SplitContainer setup, so its size,
        ' orientation and SplitterDistance are applied together. Keep those property settings
        ' between the two calls.
        CType(Me.splitDbTable, System.ComponentModel.ISupportInitialize).BeginInit()
        ' The two SplitContainer panels are containers with their own children, so each is
        ' suspended on its own as well as the SplitContainer.
        Me.splitDbTable.Panel1.SuspendLayout()
        Me.splitDbTable.Panel2.SuspendLayout()
        Me.splitDbTable.SuspendLayout()
        Me.Panel50.SuspendLayout()
        Me.Panel52.SuspendLayout()
        Me.Panel54.SuspendLayout()
        Me.Panel53.SuspendLayout()
        Me.Panel55.SuspendLayout()
        Me.Panel47.SuspendLayout()
        Me.Panel49.SuspendLayout()
        Me.Panel46.SuspendLayout()
        ' Me is the form; its layout stays suspended until the final ResumeLayout, which comes
        ' after PanelDatabase has been added to SplitContainer1.Panel2.
        Me.SuspendLayout()
        '
        'PanelDatabase
        '
        Me.PanelDatabase.Controls.Add(Me.splitDbTable)
        ' Docked controls are laid out from the last one added back to the first. Within the
        ' 344-pixel height, Label66 takes y 0 to 18, Panel47 takes 18 to 62, and splitDbTable
        ' fills the remaining 282 pixels from y 62. Reordering these Add calls changes that
        ' stacking.
        Me.PanelDatabase.Controls.Add(Me.Panel47)
        Me.PanelDatabase.Controls.Add(Me.Label66)
        ' PanelDatabase has no Dock, so this Location and Size fix where it sits inside
        ' SplitContainer1.Panel2 and how much room its docked children share.
        Me.PanelDatabase.Location = New System.Drawing.Point(105, 53)
        Me.PanelDatabase.Name = "PanelDatabase"
        Me.PanelDatabase.Size = New System.Drawing.Size(591, 344)
        Me.PanelDatabase.TabIndex = 16
        '
        'splitDbTable
        '
        Me.splitDbTable.Dock = System.Windows.Forms.DockStyle.Fill
        ' Dock = Fill overrides this Location and the Size set below; both values match what
        ' docking computes, 0,62 and 591 by 282.
        Me.splitDbTable.Location = New System.Drawing.Point(0, 62)
        Me.splitDbTable.Name = "splitDbTable"
        ' Horizontal orientation stacks Panel1 above Panel2, so the SplitterDistance below is a
        ' height, not a width.
        Me.splitDbTable.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitDbTable.Panel1
        '
        Me.splitDbTable.Panel1.Controls.Add(Me.Panel50)
        Me.splitDbTable.Panel1.Controls.Add(Me.Panel52)
        '
        'splitDbTable.Panel2
        '
        Me.splitDbTable.Panel2.Controls.Add(Me.Panel54)
        ' Panel55 is added last, so it is docked first, on the right at x 501 and 90 wide. Panel53
        ' then takes the left 49 pixels, and Panel54 fills the 452 pixels between them.
        Me.splitDbTable.Panel2.Controls.Add(Me.Panel53)
        Me.splitDbTable.Panel2.Controls.Add(Me.Panel55)
        ' Panel2's height follows from this size. 282 minus the 130-pixel Panel1 minus the default
        ' 4-pixel splitter leaves 148, which is the height given to Panel53, Panel54 and Panel55.
        Me.splitDbTable.Size = New System.Drawing.Size(591, 282)
        ' Panel1 is 130 pixels high. The horizontal splitter lets the user move the boundary
        ' between the SQL list and the SQL editor.
        Me.splitDbTable.SplitterDistance = 130
        Me.splitDbTable.TabIndex = 1
        '
        'Panel50
        '
        Me.Panel50.Controls.Add(Me.livDatabaseDbTableSql)
        Me.Panel50.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel50.Location = New System.Drawing.Point(0, 0)
        Me.Panel50.Name = "Panel50"
        ' The list view's 486 by 115 size below is this panel's 501 by 130, less 10 plus 5 pixels
        ' of padding on each axis.
        Me.Panel50.Padding = New System.Windows.Forms.Padding(10, 10, 5, 5)
        Me.Panel50.Size = New System.Drawing.Size(501, 130)
        Me.Panel50.TabIndex = 4
        '
        'livDatabaseDbTableSql
        '
        Me.livDatabaseDbTableSql.Dock = System.Windows.Forms.DockStyle.Fill
        ' The last Font argument is the GDI character set. Every font set in these methods uses
        ' the same value.
        Me.livDatabaseDbTableSql.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.livDatabaseDbTableSql.FullRowSelect = True
        ' With HideSelection off, the chosen row stays highlighted after focus moves to the Delete
        ' button.
        Me.livDatabaseDbTableSql.HideSelection = False
        Me.livDatabaseDbTableSql.Location = New System.Drawing.Point(10, 10)
        Me.livDatabaseDbTableSql.Name = "livDatabaseDbTableSql"
        Me.livDatabaseDbTableSql.Size = New System.Drawing.Size(486, 115)
        Me.livDatabaseDbTableSql.TabIndex = 0
        Me.livDatabaseDbTableSql.UseCompatibleStateImageBehavior = False
        ' FullRowSelect, set above, has an effect only in this Details view.
        Me.livDatabaseDbTableSql.View = System.Windows.Forms.View.Details
        '
        'Panel52
        '
        Me.Panel52.Controls.Add(Me.btnDatabaseDbTableSqlDelete)
        ' Docked right with the full height of Panel1, this 90-pixel strip keeps the Delete button
        ' beside the list wherever the splitter is moved.
        Me.Panel52.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel52.Location = New System.Drawing.Point(501, 0)
        Me.Panel52.Name = "Panel52"
        Me.Panel52.Padding = New System.Windows.Forms.Padding(5, 10, 10, 5)
        Me.Panel52.Size = New System.Drawing.Size(90, 130)
        Me.Panel52.TabIndex = 6
        '
        'btnDatabaseDbTableSqlDelete
        '
        Me.btnDatabaseDbTableSqlDelete.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnDatabaseDbTableSqlDelete.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' Dock = Top stretches the button across the panel's 90 pixels less its 5 and 10 pixels of
        ' side padding, which gives the 75-pixel width. The 32-pixel height set below is kept.
        Me.btnDatabaseDbTableSqlDelete.Location = New System.Drawing.Point(5, 10)
        Me.btnDatabaseDbTableSqlDelete.Name = "btnDatabaseDbTableSqlDelete"
        Me.btnDatabaseDbTableSqlDelete.Size = New System.Drawing.Size(75, 32)
        Me.btnDatabaseDbTableSqlDelete.TabIndex = 0
        Me.btnDatabaseDbTableSqlDelete.Text = "削除"
        Me.btnDatabaseDbTableSqlDelete.UseVisualStyleBackColor = True
        '
        'Panel54
        '
        Me.Panel54.Controls.Add(Me.txtDatabaseDbTableSql)
        Me.Panel54.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel54.Location = New System.Drawing.Point(49, 0)
        Me.Panel54.Name = "Panel54"
        ' The editor's 442 by 133 size is this panel's 452 by 148 less 5 plus 5 pixels of side
        ' padding and 5 plus 10 pixels of top and bottom padding.
        Me.Panel54.Padding = New System.Windows.Forms.Padding(5, 5, 5, 10)
        Me.Panel54.Size = New System.Drawing.Size(452, 148)
        Me.Panel54.TabIndex = 7
        '
        'txtDatabaseDbTableSql
        '
        Me.txtDatabaseDbTableSql.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDatabaseDbTableSql.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDatabaseDbTableSql.Location = New System.Drawing.Point(5, 5)
        ' Multiline lets the SQL text span several lines and fill the docked area. Without it, a
        ' TextBox keeps a single-line height whatever its Dock.
        Me.txtDatabaseDbTableSql.Multiline = True
        Me.txtDatabaseDbTableSql.Name = "txtDatabaseDbTableSql"
        Me.txtDatabaseDbTableSql.Size = New System.Drawing.Size(442, 133)
        Me.txtDatabaseDbTableSql.TabIndex = 0
        '
        'Panel53
        '
        Me.Panel53.Controls.Add(Me.Label47)
        Me.Panel53.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel53.Location = New System.Drawing.Point(0, 0)
        Me.Panel53.Name = "Panel53"
        Me.Panel53.Padding = New System.Windows.Forms.Padding(10)
        Me.Panel53.Size = New System.Drawing.Size(49, 148)
        Me.Panel53.TabIndex = 2
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        ' AutoSize sizes the label's height to its one line of text, while Dock = Top sets its
        ' width to the panel's inner width.
        Me.Label47.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label47.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label47.Location = New System.Drawing.Point(10, 10)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(34, 20)
        Me.Label47.TabIndex = 0
        Me.Label47.Text = "SQL"
        '
        'Panel55
        '
        Me.Panel55.Controls.Add(Me.btnDatabaseDbTableSqlAdd)
        Me.Panel55.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel55.Location = New System.Drawing.Point(501, 0)
        Me.Panel55.Name = "Panel55"
        ' The 5-pixel top padding is the same as Panel54's, so the Add button's top edge lines up
        ' with the editor's.
        Me.Panel55.Padding = New System.Windows.Forms.Padding(5, 5, 10, 10)
        Me.Panel55.Size = New System.Drawing.Size(90, 148)
        Me.Panel55.TabIndex = 8
        '
        'btnDatabaseDbTableSqlAdd
        '
        Me.btnDatabaseDbTableSqlAdd.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnDatabaseDbTableSqlAdd.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDatabaseDbTableSqlAdd.Location = New System.Drawing.Point(5, 5)
        Me.btnDatabaseDbTableSqlAdd.Name = "btnDatabaseDbTableSqlAdd"
        Me.btnDatabaseDbTableSqlAdd.Size = New System.Drawing.Size(75, 32)
        Me.btnDatabaseDbTableSqlAdd.TabIndex = 0
        Me.btnDatabaseDbTableSqlAdd.Text = "追加"
        Me.btnDatabaseDbTableSqlAdd.UseVisualStyleBackColor = True
        '
        'Panel47
        '
        Me.Panel47.Controls.Add(Me.txtDatabaseUserDbPath)
        ' Docking runs from the last child added. The label takes x 10 to 90 on the left, Panel46
        ' takes 498 to 581 on the right, Panel49 takes 432 to 498 beside it, and the text box
        ' fills the 342 pixels from 90 to 432.
        Me.Panel47.Controls.Add(Me.Panel49)
        Me.Panel47.Controls.Add(Me.Panel46)
        Me.Panel47.Controls.Add(Me.lblCommonUserDb)
        ' Dock = Top keeps this row at 44 pixels. If PanelDatabase is resized, only splitDbTable
        ' grows or shrinks.
        Me.Panel47.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel47.Location = New System.Drawing.Point(0, 18)
        Me.Panel47.Name = "Panel47"
        Me.Panel47.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel47.Size = New System.Drawing.Size(591, 44)
        Me.Panel47.TabIndex = 0
        '
        'txtDatabaseUserDbPath
        '
        Me.txtDatabaseUserDbPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDatabaseUserDbPath.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDatabaseUserDbPath.Location = New System.Drawing.Point(90, 10)
        Me.txtDatabaseUserDbPath.Name = "txtDatabaseUserDbPath"
        Me.txtDatabaseUserDbPath.Size = New System.Drawing.Size(342, 27)
        ' In Panel47's tab order, this box comes first (0), then Panel49's browse button (1), then
        ' Panel46 (5). The label (4) is skipped because labels take no focus.
        Me.txtDatabaseUserDbPath.TabIndex = 0
        '
        'Panel49
        '
        Me.Panel49.Controls.Add(Me.btnDatabaseUserDbPathRef)
        Me.Panel49.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel49.Location = New System.Drawing.Point(432, 10)
        Me.Panel49.Name = "Panel49"
        ' The 10-pixel left padding leaves a gap between the text box and the browse button, so
        ' the button gets 56 of the panel's 66 pixels.
        Me.Panel49.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Panel49.Size = New System.Drawing.Size(66, 29)
        Me.Panel49.TabIndex = 1
        '
        'btnDatabaseUserDbPathRef
        '
        Me.btnDatabaseUserDbPathRef.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnDatabaseUserDbPathRef.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDatabaseUserDbPathRef.Location = New System.Drawing.Point(10, 0)
        Me.btnDatabaseUserDbPathRef.Name = "btnDatabaseUserDbPathRef"
        Me.btnDatabaseUserDbPathRef.Size = New System.Drawing.Size(56, 29)
        Me.btnDatabaseUserDbPathRef.TabIndex = 0
        Me.btnDatabaseUserDbPathRef.Text = "参照"
        Me.btnDatabaseUserDbPathRef.UseVisualStyleBackColor = True
        '
        'Panel46
        '
        Me.Panel46.Controls.Add(Me.btnDatabaseDbTableRead)
        Me.Panel46.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel46.Location = New System.Drawing.Point(498, 10)
        Me.Panel46.Name = "Panel46"
        Me.Panel46.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Panel46.Size = New System.Drawing.Size(83, 29)
        Me.Panel46.TabIndex = 5
        '
        'btnDatabaseDbTableRead
        '
        Me.btnDatabaseDbTableRead.Dock = System.Windows.Forms.DockStyle.Right
        ' Unlike the other controls in these methods, this button sets no Font, so it takes the
        ' font of its parent containers. Dock = Right inside a panel whose inner width, 83 less 10
        ' of padding, equals the button's 73 pixels makes it fill that space.
        Me.btnDatabaseDbTableRead.Location = New System.Drawing.Point(10, 0)
        Me.btnDatabaseDbTableRead.Name = "btnDatabaseDbTableRead"
        Me.btnDatabaseDbTableRead.Size = New System.Drawing.Size(73, 29)
        Me.btnDatabaseDbTableRead.TabIndex = 2
        Me.btnDatabaseDbTableRead.Text = "読み込み"
        Me.btnDatabaseDbTableRead.UseVisualStyleBackColor = True
        '
        'lblCommonUserDb
        '
        Me.lblCommonUserDb.AutoSize = True
        Me.lblCommonUserDb.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblCommonUserDb.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCommonUserDb.Location = New System.Drawing.Point(10, 10)
        Me.lblCommonUserDb.Name = "lblCommonUserDb"
        ' The 4-pixel top padding lowers the label text within the 29-pixel row, which is
        ' Panel47's 44 less its 10 and 5 pixels of vertical padding.
        Me.lblCommonUserDb.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        ' With AutoSize on, this size is recomputed from the text, font and padding, so it is only
        ' a starting value.
        Me.lblCommonUserDb.Size = New System.Drawing.Size(80, 24)
        Me.lblCommonUserDb.TabIndex = 4
        Me.lblCommonUserDb.Text = "DBファイル"
        '
        'Label66
        '
        Me.Label66.BackColor = System.Drawing.Color.Gray
        ' This gray, 18-pixel title bar has the same color, height, padding, font and alignment as
        ' Label65 on the database-list page.
        Me.Label66.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label66.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label66.Location = New System.Drawing.Point(0, 0)
        Me.Label66.Name = "Label66"
        Me.Label66.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label66.Size = New System.Drawing.Size(591, 18)
        Me.Label66.TabIndex = 11
        Me.Label66.Text = "データベーステーブル定義"
        Me.Label66.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormConfig
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelDatabase)
        ' ResumeLayout(False) skips the pending layout pass. The PerformLayout calls that follow
        ' force one only for the panels holding text boxes or auto-sized labels.
        Me.PanelDatabase.ResumeLayout(False)
        Me.splitDbTable.Panel1.ResumeLayout(False)
        Me.splitDbTable.Panel2.ResumeLayout(False)
        ' EndInit comes after both split panels are resumed and before splitDbTable's own
        ' ResumeLayout, which closes the BeginInit made before any of its properties were set.
        CType(Me.splitDbTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitDbTable.ResumeLayout(False)
        Me.Panel50.ResumeLayout(False)
        Me.Panel52.ResumeLayout(False)
        Me.Panel54.ResumeLayout(False)
        Me.Panel54.PerformLayout()
        Me.Panel53.ResumeLayout(False)
        Me.Panel53.PerformLayout()
        Me.Panel55.ResumeLayout(False)
        Me.Panel47.ResumeLayout(False)
        Me.Panel47.PerformLayout()
        Me.Panel49.ResumeLayout(False)
        Me.Panel46.ResumeLayout(False)
        ' Resuming the form last ends the suspension that began before the first property was set.
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Builds the database-list page. PanelDatabaseList and SplitContainer1 must already exist,
    ''' because they are used here but not created.
    ''' </summary>
    Private Sub CreatePanelDatabaseList()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.DatabaseListPanel2 = New System.Windows.Forms.Panel()
        Me.DatabaseListLabel3 = New System.Windows.Forms.Label()
        Me.DatabaseListPanel1 = New System.Windows.Forms.Panel()
        ' Assigning this WithEvents field is what attaches btnDatabaseListAddDatabase_Click
        ' through its Handles clause.
        Me.btnDatabaseListAddDatabase = New System.Windows.Forms.Button()
        Me.PanelDatabaseList.SuspendLayout()
        Me.DatabaseListPanel2.SuspendLayout()
        Me.DatabaseListPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelDatabaseList
        '
        Me.PanelDatabaseList.Controls.Add(Me.DatabaseListPanel2)
        ' Stacking runs from the last Add. Label65 docks at y 0 with 18 pixels, DatabaseListPanel1
        ' at y 18 with 55, and DatabaseListPanel2 at y 73 with 69. That leaves 148 pixels of the
        ' 290-pixel page empty below them.
        Me.PanelDatabaseList.Controls.Add(Me.DatabaseListPanel1)
        Me.PanelDatabaseList.Controls.Add(Me.Label65)
        ' This Location and Size differ from PanelDatabase's, and neither page is docked, so the
        ' two overlap if both are visible at once in SplitContainer1.Panel2.
        Me.PanelDatabaseList.Location = New System.Drawing.Point(171, 80)
        Me.PanelDatabaseList.Name = "PanelDatabaseList"
        Me.PanelDatabaseList.Size = New System.Drawing.Size(458, 290)
        Me.PanelDatabaseList.TabIndex = 15
        '
        'Label65
        '
        Me.Label65.BackColor = System.Drawing.Color.Gray
        Me.Label65.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label65.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label65.Location = New System.Drawing.Point(0, 0)
        Me.Label65.Name = "Label65"
        Me.Label65.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label65.Size = New System.Drawing.Size(458, 18)
        Me.Label65.TabIndex = 11
        Me.Label65.Text = "データベース設定"
        Me.Label65.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DatabaseListPanel2
        '
        Me.DatabaseListPanel2.Controls.Add(Me.DatabaseListLabel3)
        Me.DatabaseListPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.DatabaseListPanel2.Location = New System.Drawing.Point(0, 73)
        Me.DatabaseListPanel2.Name = "DatabaseListPanel2"
        ' The hint label's 438 by 49 size is this panel's 458 by 69 less 10 pixels of padding on
        ' every side.
        Me.DatabaseListPanel2.Padding = New System.Windows.Forms.Padding(10)
        Me.DatabaseListPanel2.Size = New System.Drawing.Size(458, 69)
        Me.DatabaseListPanel2.TabIndex = 24
        '
        'DatabaseListLabel3
        '
        Me.DatabaseListLabel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DatabaseListLabel3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DatabaseListLabel3.Location = New System.Drawing.Point(10, 10)
        Me.DatabaseListLabel3.Name = "DatabaseListLabel3"
        Me.DatabaseListLabel3.Size = New System.Drawing.Size(438, 49)
        Me.DatabaseListLabel3.TabIndex = 13
        Me.DatabaseListLabel3.Text = "ツリーのノードの右クリックメニューからも追加できます。"
        '
        'DatabaseListPanel1
        '
        Me.DatabaseListPanel1.Controls.Add(Me.btnDatabaseListAddDatabase)
        Me.DatabaseListPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DatabaseListPanel1.Location = New System.Drawing.Point(0, 18)
        Me.DatabaseListPanel1.Name = "DatabaseListPanel1"
        Me.DatabaseListPanel1.Size = New System.Drawing.Size(458, 55)
        Me.DatabaseListPanel1.TabIndex = 23
        '
        'btnDatabaseListAddDatabase
        '
        Me.btnDatabaseListAddDatabase.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' This button has no Dock, so it stays at 14,15 with a fixed 168 by 28 size inside the
        ' 55-pixel command panel and does not stretch with the page.
        Me.btnDatabaseListAddDatabase.Location = New System.Drawing.Point(14, 15)
        Me.btnDatabaseListAddDatabase.Name = "btnDatabaseListAddDatabase"
        Me.btnDatabaseListAddDatabase.Size = New System.Drawing.Size(168, 28)
        Me.btnDatabaseListAddDatabase.TabIndex = 12
        Me.btnDatabaseListAddDatabase.Text = "データベースの追加"
        Me.btnDatabaseListAddDatabase.UseVisualStyleBackColor = True
        '
        'FormConfig
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelDatabaseList)
        ' No PerformLayout follows here. The docked children are laid out on the next layout pass
        ' these containers run.
        Me.PanelDatabaseList.ResumeLayout(False)
        Me.DatabaseListPanel2.ResumeLayout(False)
        Me.DatabaseListPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' データベース接続パネル
    ''' </summary>
    Friend WithEvents PanelDbConnect As System.Windows.Forms.Panel
    ''' <summary>
    ''' InitializeControlOnDbConnectType sets this to checked every time it runs.
    ''' </summary>
    Friend WithEvents chkDbConnectTransactionStart As System.Windows.Forms.CheckBox
    Friend WithEvents Panel73 As System.Windows.Forms.Panel
    Friend WithEvents Panel74 As System.Windows.Forms.Panel
    ''' <summary>
    ''' InitializeControlOnDbConnectType fills this with KeyValuePair items, so its SelectedValue is
    ''' the Key string and SelectedItem is the pair itself.
    ''' </summary>
    Friend WithEvents cboDbConnectDbReference As System.Windows.Forms.ComboBox
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents Label68 As System.Windows.Forms.Label
#End Region

#Region "メソッド"
    ''' <summary>
    ''' Any exception from AddDatabase is shown through ModuleMain.ErrorMessage instead of leaving
    ''' the click handler.
    ''' </summary>
    Private Sub btnDatabaseListAddDatabase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDatabaseListAddDatabase.Click
        Try
            AddDatabase()
        Catch ex As Exception
            ModuleMain.ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the database-reference choice from the DatabaseType names found under
    ''' \Home\DatabaseList, then turns on the start-transaction option.
    ''' </summary>
    Private Sub InitializeControlOnDbConnectType(ByVal vNode As System.Windows.Forms.TreeNode)
        ' This is an untyped ArrayList, so the For Each below converts each element to String as
        ' it reads it.
        Dim typeNames As New ArrayList
        ' typeNames is filled by this call, in the order the call returns them. Nothing here
        ' removes duplicates, so a repeated name appears twice in the list.
        mTreeCtrl.FindTagEnumerateNamesFromTopToDown("DatabaseType", mTreeCtrl.GetNode("\Home\DatabaseList"), typeNames)
        ' An ArrayList is an IList, which is enough for the combo box's DataSource binding. Each
        ' element is a KeyValuePair whose Key and Value properties the member names below refer
        ' to.
        Dim items As New ArrayList
        With items
            For Each typeName As String In typeNames
                ' Key and value are the same name, so SelectedValue equals the displayed text.
                .Add(New KeyValuePair(Of String, String)(typeName, typeName))
            Next
        End With
        ' With no type names, the combo box keeps whatever items and selection it had before.
        If items.Count > 0 Then
            ' Assigning DataSource replaces the combo box's current list. Assigning DataSource,
            ' ValueMember and SelectedIndex can each raise its selection events, so handlers of
            ' this combo box may run inside this block. For example, type names A and B give two
            ' pairs, and the box ends up showing A as selected, with SelectedValue A.
            With cboDbConnectDbReference
                .DataSource = items
                ' Shows each pair's Value, which is the same type name as its Key.
                .DisplayMember = "Value"
                ' These member names bind to the Key and Value properties of KeyValuePair.
                .ValueMember = "Key"
                ' Selects the first name returned. Index 0 exists because the list is not empty
                ' here.
                .SelectedIndex = 0
            End With
        End If
        ' This is set whether or not any type name was found.
        chkDbConnectTransactionStart.Checked = True
    End Sub
#End Region
End Class
