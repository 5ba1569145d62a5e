' Builds the move/copy settings page of FormConfig and places it in the second pane of
' SplitContainer1. It creates the controls, nests them in panels and group boxes, and sets their
' docking, sizes, padding, fonts, captions and tab order. The page holds source and destination
' text boxes, a rename option with its own text box, a combo box for same-named files at the
' destination, several option check boxes, and a split section with a page-count check and a
' condition box. Layout is suspended on every container before any property is set and resumed at
' the end, so the whole tree is arranged once. Position depends on docking order: siblings docked
' to the same edge are placed starting from the last one added, so the order of the Controls.Add
' calls decides where each section appears. PanelMoveCopy and SplitContainer1 are not created here
' and must already exist when this method runs.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every other control field used below is first assigned in this method, so this must run
    ''' before any code reads or fills the move/copy controls.
    ''' </summary>
    Private Sub CreatePanelMoveCopy()
        ' All controls are created in one block before any property is set, so the Controls.Add
        ' calls below can refer to siblings that are configured later in the method.
        Me.MoveCopyPanel20 = New System.Windows.Forms.Panel()
        Me.MoveCopyGroupBox12 = New System.Windows.Forms.GroupBox()
        Me.MoveCopyPanel21 = New System.Windows.Forms.Panel()
        Me.MoveCopyPanel23 = New System.Windows.Forms.Panel()
        Me.MoveCopyGroupBox3 = New System.Windows.Forms.GroupBox()
        Me.MoveCopyPanel25 = New System.Windows.Forms.Panel()
        Me.txtMoveCopySplitCondition = New System.Windows.Forms.TextBox()
        Me.MoveCopyLabel4 = New System.Windows.Forms.Label()
        Me.chkMoveCopySplitCondition = New System.Windows.Forms.CheckBox()
        Me.MoveCopyPanel22 = New System.Windows.Forms.Panel()
        Me.MoveCopyGroupBox2 = New System.Windows.Forms.GroupBox()
        Me.MoveCopyPanel24 = New System.Windows.Forms.Panel()
        Me.MoveCopyLabel2 = New System.Windows.Forms.Label()
        Me.txtMoveCopySplitPageCheck = New System.Windows.Forms.TextBox()
        Me.MoveCopyLabel1 = New System.Windows.Forms.Label()
        Me.chkMoveCopySplitPageCheck = New System.Windows.Forms.CheckBox()
        Me.chkMoveCopySplit = New System.Windows.Forms.CheckBox()
        Me.MoveCopyPanel30 = New System.Windows.Forms.Panel()
        Me.chkMoveCopyMargeDocAttribute = New System.Windows.Forms.CheckBox()
        Me.chkMoveCopyCopyDelete = New System.Windows.Forms.CheckBox()
        Me.Panel156 = New System.Windows.Forms.Panel()
        Me.Panel157 = New System.Windows.Forms.Panel()
        Me.MoveCopyPanel5 = New System.Windows.Forms.Panel()
        Me.cboMoveCopyOverlap = New System.Windows.Forms.ComboBox()
        Me.lblMoveCopyOverlap = New System.Windows.Forms.Label()
        Me.Panel167 = New System.Windows.Forms.Panel()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.chkMoveCopyRename = New System.Windows.Forms.CheckBox()
        Me.MoveCopyPanel1 = New System.Windows.Forms.Panel()
        Me.txtMoveCopyRename = New System.Windows.Forms.TextBox()
        Me.Label135 = New System.Windows.Forms.Label()
        Me.Panel168 = New System.Windows.Forms.Panel()
        Me.Panel169 = New System.Windows.Forms.Panel()
        Me.txtMoveCopyFolderTo = New System.Windows.Forms.TextBox()
        Me.lblMoveCopyFolderTo = New System.Windows.Forms.Label()
        Me.Panel158 = New System.Windows.Forms.Panel()
        Me.Panel159 = New System.Windows.Forms.Panel()
        Me.txtMoveCopyFolderFrom = New System.Windows.Forms.TextBox()
        Me.lblMoveCopyFolderFrom = New System.Windows.Forms.Label()
        Me.lblMoveCopyTitle = New System.Windows.Forms.Label()
        Me.MoveCopyPanel31 = New System.Windows.Forms.Panel()
        Me.chkMoveCopySetFileNameToUserData = New System.Windows.Forms.CheckBox()
        ' Layout is suspended on each container that receives children, PanelMoveCopy included, so
        ' the many Dock, Size and Padding assignments below do not each start a relayout. Each
        ' call is paired with a ResumeLayout in the closing block.
        Me.PanelMoveCopy.SuspendLayout()
        Me.MoveCopyPanel20.SuspendLayout()
        Me.MoveCopyGroupBox12.SuspendLayout()
        Me.MoveCopyPanel21.SuspendLayout()
        Me.MoveCopyPanel23.SuspendLayout()
        Me.MoveCopyGroupBox3.SuspendLayout()
        Me.MoveCopyPanel25.SuspendLayout()
        Me.MoveCopyPanel22.SuspendLayout()
        Me.MoveCopyGroupBox2.SuspendLayout()
        Me.MoveCopyPanel24.SuspendLayout()
        Me.MoveCopyPanel30.SuspendLayout()
        Me.Panel156.SuspendLayout()
        Me.Panel157.SuspendLayout()
        Me.MoveCopyPanel5.SuspendLayout()
        Me.Panel167.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.MoveCopyPanel1.SuspendLayout()
        Me.Panel168.SuspendLayout()
        Me.Panel169.SuspendLayout()
        Me.Panel158.SuspendLayout()
        Me.Panel159.SuspendLayout()
        Me.MoveCopyPanel31.SuspendLayout()
        ' The form is suspended last and resumed last, so it brackets all the nested suspensions.
        Me.SuspendLayout()
        '
        'PanelMoveCopy
        '
        Me.PanelMoveCopy.Controls.Add(Me.MoveCopyPanel31)
        Me.PanelMoveCopy.Controls.Add(Me.MoveCopyPanel20)
        Me.PanelMoveCopy.Controls.Add(Me.MoveCopyPanel30)
        Me.PanelMoveCopy.Controls.Add(Me.Panel156)
        Me.PanelMoveCopy.Controls.Add(Me.Panel167)
        Me.PanelMoveCopy.Controls.Add(Me.Panel168)
        Me.PanelMoveCopy.Controls.Add(Me.Panel158)
        Me.PanelMoveCopy.Controls.Add(Me.lblMoveCopyTitle)
        ' PanelMoveCopy is not docked, so this fixed location and size hold inside
        ' SplitContainer1.Panel2 and the page does not stretch when the pane is resized.
        Me.PanelMoveCopy.Location = New System.Drawing.Point(152, 64)
        Me.PanelMoveCopy.Name = "PanelMoveCopy"
        Me.PanelMoveCopy.Size = New System.Drawing.Size(523, 406)
        Me.PanelMoveCopy.TabIndex = 30
        '
        'MoveCopyPanel20
        '
        Me.MoveCopyPanel20.Controls.Add(Me.MoveCopyGroupBox12)
        Me.MoveCopyPanel20.Dock = System.Windows.Forms.DockStyle.Top
        ' For docked controls the layout engine recomputes Location, so these values record the
        ' result of docking rather than set it.
        Me.MoveCopyPanel20.Location = New System.Drawing.Point(0, 249)
        Me.MoveCopyPanel20.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MoveCopyPanel20.Name = "MoveCopyPanel20"
        ' This padding narrows the docked group box: 523 minus 10 on the left and 13 on the right
        ' gives the 500-pixel width set on MoveCopyGroupBox12.
        Me.MoveCopyPanel20.Padding = New System.Windows.Forms.Padding(10, 0, 13, 8)
        Me.MoveCopyPanel20.Size = New System.Drawing.Size(523, 109)
        Me.MoveCopyPanel20.TabIndex = 18
        '
        'MoveCopyGroupBox12
        '
        Me.MoveCopyGroupBox12.Controls.Add(Me.MoveCopyPanel21)
        ' chkMoveCopySplit is not docked. Its absolute location at y −2 puts it across the top
        ' edge of the group box frame, where it acts as the caption of the split section.
        Me.MoveCopyGroupBox12.Controls.Add(Me.chkMoveCopySplit)
        Me.MoveCopyGroupBox12.Dock = System.Windows.Forms.DockStyle.Top
        Me.MoveCopyGroupBox12.Location = New System.Drawing.Point(10, 0)
        Me.MoveCopyGroupBox12.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MoveCopyGroupBox12.Name = "MoveCopyGroupBox12"
        Me.MoveCopyGroupBox12.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MoveCopyGroupBox12.Size = New System.Drawing.Size(500, 100)
        Me.MoveCopyGroupBox12.TabIndex = 12
        ' With TabStop off, Tab skips the group box itself and moves straight to the check boxes
        ' and text boxes inside it.
        Me.MoveCopyGroupBox12.TabStop = False
        '
        'MoveCopyPanel21
        '
        Me.MoveCopyPanel21.Controls.Add(Me.MoveCopyPanel23)
        Me.MoveCopyPanel21.Controls.Add(Me.MoveCopyPanel22)
        Me.MoveCopyPanel21.Dock = System.Windows.Forms.DockStyle.Top
        Me.MoveCopyPanel21.Location = New System.Drawing.Point(4, 17)
        Me.MoveCopyPanel21.Name = "MoveCopyPanel21"
        Me.MoveCopyPanel21.Size = New System.Drawing.Size(492, 66)
        Me.MoveCopyPanel21.TabIndex = 6
        '
        'MoveCopyPanel23
        '
        Me.MoveCopyPanel23.Controls.Add(Me.MoveCopyGroupBox3)
        Me.MoveCopyPanel23.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MoveCopyPanel23.Location = New System.Drawing.Point(209, 0)
        Me.MoveCopyPanel23.Name = "MoveCopyPanel23"
        ' The 6-pixel left padding separates the condition group from the page-count group. The
        ' 6-pixel top padding matches MoveCopyPanel22, so both inner group boxes start at the same
        ' height.
        Me.MoveCopyPanel23.Padding = New System.Windows.Forms.Padding(6, 6, 0, 0)
        Me.MoveCopyPanel23.Size = New System.Drawing.Size(283, 66)
        Me.MoveCopyPanel23.TabIndex = 1
        '
        'MoveCopyGroupBox3
        '
        Me.MoveCopyGroupBox3.Controls.Add(Me.MoveCopyPanel25)
        Me.MoveCopyGroupBox3.Controls.Add(Me.chkMoveCopySplitCondition)
        Me.MoveCopyGroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MoveCopyGroupBox3.Location = New System.Drawing.Point(6, 6)
        Me.MoveCopyGroupBox3.Name = "MoveCopyGroupBox3"
        Me.MoveCopyGroupBox3.Size = New System.Drawing.Size(277, 60)
        Me.MoveCopyGroupBox3.TabIndex = 1
        Me.MoveCopyGroupBox3.TabStop = False
        '
        'MoveCopyPanel25
        '
        Me.MoveCopyPanel25.Controls.Add(Me.txtMoveCopySplitCondition)
        Me.MoveCopyPanel25.Controls.Add(Me.MoveCopyLabel4)
        Me.MoveCopyPanel25.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MoveCopyPanel25.Location = New System.Drawing.Point(3, 15)
        Me.MoveCopyPanel25.Name = "MoveCopyPanel25"
        Me.MoveCopyPanel25.Padding = New System.Windows.Forms.Padding(0, 0, 6, 0)
        Me.MoveCopyPanel25.Size = New System.Drawing.Size(271, 42)
        Me.MoveCopyPanel25.TabIndex = 7
        '
        'txtMoveCopySplitCondition
        '
        Me.txtMoveCopySplitCondition.Dock = System.Windows.Forms.DockStyle.Fill
        ' Text boxes and labels use a 9.75-point font, while check boxes use 9.0. The final
        ' argument is the GDI character set, passed as a byte.
        Me.txtMoveCopySplitCondition.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMoveCopySplitCondition.Location = New System.Drawing.Point(40, 0)
        Me.txtMoveCopySplitCondition.Name = "txtMoveCopySplitCondition"
        Me.txtMoveCopySplitCondition.Size = New System.Drawing.Size(225, 27)
        Me.txtMoveCopySplitCondition.TabIndex = 9
        '
        'MoveCopyLabel4
        '
        Me.MoveCopyLabel4.AutoSize = True
        Me.MoveCopyLabel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.MoveCopyLabel4.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MoveCopyLabel4.Location = New System.Drawing.Point(0, 0)
        Me.MoveCopyLabel4.Name = "MoveCopyLabel4"
        Me.MoveCopyLabel4.Padding = New System.Windows.Forms.Padding(0, 4, 5, 0)
        Me.MoveCopyLabel4.Size = New System.Drawing.Size(40, 24)
        Me.MoveCopyLabel4.TabIndex = 8
        Me.MoveCopyLabel4.Text = "条件"
        '
        'chkMoveCopySplitCondition
        '
        Me.chkMoveCopySplitCondition.AutoSize = True
        ' An explicit Control back color with UseVisualStyleBackColor off makes the check box
        ' paint a solid background. This covers the part of the group box frame line it sits on at
        ' y −3.
        Me.chkMoveCopySplitCondition.BackColor = System.Drawing.SystemColors.Control
        Me.chkMoveCopySplitCondition.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkMoveCopySplitCondition.Location = New System.Drawing.Point(7, -3)
        Me.chkMoveCopySplitCondition.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkMoveCopySplitCondition.Name = "chkMoveCopySplitCondition"
        Me.chkMoveCopySplitCondition.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkMoveCopySplitCondition.Size = New System.Drawing.Size(151, 22)
        Me.chkMoveCopySplitCondition.TabIndex = 6
        Me.chkMoveCopySplitCondition.Text = "分割の条件を指定する"
        Me.chkMoveCopySplitCondition.UseVisualStyleBackColor = False
        '
        'MoveCopyPanel22
        '
        Me.MoveCopyPanel22.Controls.Add(Me.MoveCopyGroupBox2)
        ' MoveCopyPanel22 keeps a fixed 209-pixel width, so if the split row gets wider, only the
        ' condition side on the right grows.
        Me.MoveCopyPanel22.Dock = System.Windows.Forms.DockStyle.Left
        Me.MoveCopyPanel22.Location = New System.Drawing.Point(0, 0)
        Me.MoveCopyPanel22.Name = "MoveCopyPanel22"
        Me.MoveCopyPanel22.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.MoveCopyPanel22.Size = New System.Drawing.Size(209, 66)
        Me.MoveCopyPanel22.TabIndex = 0
        '
        'MoveCopyGroupBox2
        '
        Me.MoveCopyGroupBox2.Controls.Add(Me.MoveCopyPanel24)
        Me.MoveCopyGroupBox2.Controls.Add(Me.chkMoveCopySplitPageCheck)
        Me.MoveCopyGroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MoveCopyGroupBox2.Location = New System.Drawing.Point(0, 6)
        Me.MoveCopyGroupBox2.Name = "MoveCopyGroupBox2"
        Me.MoveCopyGroupBox2.Size = New System.Drawing.Size(209, 60)
        Me.MoveCopyGroupBox2.TabIndex = 0
        Me.MoveCopyGroupBox2.TabStop = False
        '
        'MoveCopyPanel24
        '
        Me.MoveCopyPanel24.Controls.Add(Me.MoveCopyLabel2)
        Me.MoveCopyPanel24.Controls.Add(Me.txtMoveCopySplitPageCheck)
        Me.MoveCopyPanel24.Controls.Add(Me.MoveCopyLabel1)
        ' Docked Top rather than Fill, so this row keeps its 31-pixel height inside the 60-pixel
        ' group box.
        Me.MoveCopyPanel24.Dock = System.Windows.Forms.DockStyle.Top
        Me.MoveCopyPanel24.Location = New System.Drawing.Point(3, 15)
        Me.MoveCopyPanel24.Name = "MoveCopyPanel24"
        Me.MoveCopyPanel24.Size = New System.Drawing.Size(203, 31)
        Me.MoveCopyPanel24.TabIndex = 7
        '
        'MoveCopyLabel2
        '
        Me.MoveCopyLabel2.AutoSize = True
        Me.MoveCopyLabel2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MoveCopyLabel2.Location = New System.Drawing.Point(169, 2)
        Me.MoveCopyLabel2.Name = "MoveCopyLabel2"
        Me.MoveCopyLabel2.Padding = New System.Windows.Forms.Padding(0, 4, 5, 0)
        Me.MoveCopyLabel2.Size = New System.Drawing.Size(27, 24)
        Me.MoveCopyLabel2.TabIndex = 10
        Me.MoveCopyLabel2.Text = "頁"
        '
        'txtMoveCopySplitPageCheck
        '
        Me.txtMoveCopySplitPageCheck.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMoveCopySplitPageCheck.Location = New System.Drawing.Point(83, 1)
        Me.txtMoveCopySplitPageCheck.Name = "txtMoveCopySplitPageCheck"
        Me.txtMoveCopySplitPageCheck.Size = New System.Drawing.Size(80, 27)
        Me.txtMoveCopySplitPageCheck.TabIndex = 9
        '
        'MoveCopyLabel1
        '
        Me.MoveCopyLabel1.AutoSize = True
        Me.MoveCopyLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MoveCopyLabel1.Location = New System.Drawing.Point(3, 2)
        Me.MoveCopyLabel1.Name = "MoveCopyLabel1"
        Me.MoveCopyLabel1.Padding = New System.Windows.Forms.Padding(0, 4, 5, 0)
        Me.MoveCopyLabel1.Size = New System.Drawing.Size(79, 24)
        Me.MoveCopyLabel1.TabIndex = 8
        Me.MoveCopyLabel1.Text = "分割後頁数"
        '
        'chkMoveCopySplitPageCheck
        '
        Me.chkMoveCopySplitPageCheck.AutoSize = True
        Me.chkMoveCopySplitPageCheck.BackColor = System.Drawing.SystemColors.Control
        Me.chkMoveCopySplitPageCheck.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' Same caption-over-frame placement as chkMoveCopySplitCondition, at the same (7, −3)
        ' offset, so the two inner group captions line up.
        Me.chkMoveCopySplitPageCheck.Location = New System.Drawing.Point(7, -3)
        Me.chkMoveCopySplitPageCheck.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkMoveCopySplitPageCheck.Name = "chkMoveCopySplitPageCheck"
        Me.chkMoveCopySplitPageCheck.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkMoveCopySplitPageCheck.Size = New System.Drawing.Size(187, 22)
        Me.chkMoveCopySplitPageCheck.TabIndex = 6
        Me.chkMoveCopySplitPageCheck.Text = "分割後の頁数をチェックする"
        Me.chkMoveCopySplitPageCheck.UseVisualStyleBackColor = False
        '
        'chkMoveCopySplit
        '
        Me.chkMoveCopySplit.AutoSize = True
        Me.chkMoveCopySplit.BackColor = System.Drawing.SystemColors.Control
        Me.chkMoveCopySplit.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkMoveCopySplit.Location = New System.Drawing.Point(7, -2)
        Me.chkMoveCopySplit.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkMoveCopySplit.Name = "chkMoveCopySplit"
        Me.chkMoveCopySplit.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkMoveCopySplit.Size = New System.Drawing.Size(199, 22)
        Me.chkMoveCopySplit.TabIndex = 5
        Me.chkMoveCopySplit.Text = "分割マークのある頁で分割する"
        Me.chkMoveCopySplit.UseVisualStyleBackColor = False
        '
        'MoveCopyPanel30
        '
        Me.MoveCopyPanel30.Controls.Add(Me.chkMoveCopyMargeDocAttribute)
        Me.MoveCopyPanel30.Controls.Add(Me.chkMoveCopyCopyDelete)
        Me.MoveCopyPanel30.Dock = System.Windows.Forms.DockStyle.Top
        Me.MoveCopyPanel30.Location = New System.Drawing.Point(0, 217)
        Me.MoveCopyPanel30.Name = "MoveCopyPanel30"
        Me.MoveCopyPanel30.Size = New System.Drawing.Size(523, 32)
        Me.MoveCopyPanel30.TabIndex = 17
        '
        'chkMoveCopyMargeDocAttribute
        '
        Me.chkMoveCopyMargeDocAttribute.AutoSize = True
        Me.chkMoveCopyMargeDocAttribute.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkMoveCopyMargeDocAttribute.Location = New System.Drawing.Point(247, 4)
        Me.chkMoveCopyMargeDocAttribute.Name = "chkMoveCopyMargeDocAttribute"
        ' The 5-pixel bottom padding makes these auto-sized check boxes 27 high instead of the 22
        ' of the caption check boxes, so they fill most of the 32-pixel row.
        Me.chkMoveCopyMargeDocAttribute.Padding = New System.Windows.Forms.Padding(11, 0, 0, 5)
        Me.chkMoveCopyMargeDocAttribute.Size = New System.Drawing.Size(158, 27)
        ' TabIndex 18 follows the 17 of chkMoveCopyCopyDelete, so Tab moves from the left box to
        ' the right one within this panel.
        Me.chkMoveCopyMargeDocAttribute.TabIndex = 18
        Me.chkMoveCopyMargeDocAttribute.Text = "文書属性をマージする"
        Me.chkMoveCopyMargeDocAttribute.UseVisualStyleBackColor = True
        '
        'chkMoveCopyCopyDelete
        '
        Me.chkMoveCopyCopyDelete.AutoSize = True
        Me.chkMoveCopyCopyDelete.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkMoveCopyCopyDelete.Location = New System.Drawing.Point(4, 3)
        Me.chkMoveCopyCopyDelete.Name = "chkMoveCopyCopyDelete"
        Me.chkMoveCopyCopyDelete.Padding = New System.Windows.Forms.Padding(11, 0, 0, 5)
        Me.chkMoveCopyCopyDelete.Size = New System.Drawing.Size(158, 27)
        Me.chkMoveCopyCopyDelete.TabIndex = 17
        Me.chkMoveCopyCopyDelete.Text = "コピー後に削除を行う"
        Me.chkMoveCopyCopyDelete.UseVisualStyleBackColor = True
        '
        'Panel156
        '
        Me.Panel156.Controls.Add(Me.Panel157)
        Me.Panel156.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel156.Location = New System.Drawing.Point(0, 176)
        Me.Panel156.Name = "Panel156"
        Me.Panel156.Size = New System.Drawing.Size(523, 41)
        Me.Panel156.TabIndex = 4
        '
        'Panel157
        '
        Me.Panel157.Controls.Add(Me.MoveCopyPanel5)
        Me.Panel157.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel157.Location = New System.Drawing.Point(0, 0)
        Me.Panel157.Name = "Panel157"
        Me.Panel157.Padding = New System.Windows.Forms.Padding(10, 6, 10, 5)
        Me.Panel157.Size = New System.Drawing.Size(523, 41)
        Me.Panel157.TabIndex = 6
        '
        'MoveCopyPanel5
        '
        Me.MoveCopyPanel5.Controls.Add(Me.cboMoveCopyOverlap)
        Me.MoveCopyPanel5.Controls.Add(Me.lblMoveCopyOverlap)
        Me.MoveCopyPanel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.MoveCopyPanel5.Location = New System.Drawing.Point(10, 6)
        Me.MoveCopyPanel5.Name = "MoveCopyPanel5"
        Me.MoveCopyPanel5.Size = New System.Drawing.Size(503, 36)
        Me.MoveCopyPanel5.TabIndex = 5
        '
        'cboMoveCopyOverlap
        '
        Me.cboMoveCopyOverlap.Dock = System.Windows.Forms.DockStyle.Fill
        ' In DropDownList style the user can only pick one of the combo box's Items and cannot
        ' type a value, so the selection is either an entry of Items or nothing.
        Me.cboMoveCopyOverlap.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMoveCopyOverlap.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboMoveCopyOverlap.FormattingEnabled = True
        Me.cboMoveCopyOverlap.Location = New System.Drawing.Point(248, 0)
        Me.cboMoveCopyOverlap.Name = "cboMoveCopyOverlap"
        Me.cboMoveCopyOverlap.Size = New System.Drawing.Size(255, 28)
        Me.cboMoveCopyOverlap.TabIndex = 5
        '
        'lblMoveCopyOverlap
        '
        Me.lblMoveCopyOverlap.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblMoveCopyOverlap.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMoveCopyOverlap.Location = New System.Drawing.Point(0, 0)
        Me.lblMoveCopyOverlap.Name = "lblMoveCopyOverlap"
        Me.lblMoveCopyOverlap.Padding = New System.Windows.Forms.Padding(10, 4, 5, 5)
        Me.lblMoveCopyOverlap.Size = New System.Drawing.Size(248, 36)
        Me.lblMoveCopyOverlap.TabIndex = 6
        Me.lblMoveCopyOverlap.Text = "移動先に同名のファイルがある場合"
        '
        'Panel167
        '
        Me.Panel167.AutoSize = True
        Me.Panel167.Controls.Add(Me.GroupBox12)
        Me.Panel167.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel167.Location = New System.Drawing.Point(0, 100)
        Me.Panel167.Name = "Panel167"
        Me.Panel167.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel167.Size = New System.Drawing.Size(523, 76)
        Me.Panel167.TabIndex = 3
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.chkMoveCopyRename)
        Me.GroupBox12.Controls.Add(Me.MoveCopyPanel1)
        Me.GroupBox12.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox12.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.GroupBox12.Size = New System.Drawing.Size(503, 61)
        Me.GroupBox12.TabIndex = 12
        Me.GroupBox12.TabStop = False
        '
        'chkMoveCopyRename
        '
        Me.chkMoveCopyRename.AutoSize = True
        Me.chkMoveCopyRename.BackColor = System.Drawing.SystemColors.Control
        Me.chkMoveCopyRename.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkMoveCopyRename.Location = New System.Drawing.Point(6, -3)
        Me.chkMoveCopyRename.Name = "chkMoveCopyRename"
        Me.chkMoveCopyRename.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.chkMoveCopyRename.Size = New System.Drawing.Size(176, 22)
        Me.chkMoveCopyRename.TabIndex = 5
        Me.chkMoveCopyRename.Text = "ファイル名をリネームする"
        Me.chkMoveCopyRename.UseVisualStyleBackColor = False
        '
        'MoveCopyPanel1
        '
        Me.MoveCopyPanel1.Controls.Add(Me.txtMoveCopyRename)
        Me.MoveCopyPanel1.Controls.Add(Me.Label135)
        Me.MoveCopyPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MoveCopyPanel1.Location = New System.Drawing.Point(3, 12)
        Me.MoveCopyPanel1.Name = "MoveCopyPanel1"
        ' Inside this padding, Label135 docks left at its auto-sized width of 79.
        ' txtMoveCopyRename fills 497 − 13 − 79 = 405 pixels, starting at x 79 and 7 pixels down.
        Me.MoveCopyPanel1.Padding = New System.Windows.Forms.Padding(0, 7, 13, 6)
        Me.MoveCopyPanel1.Size = New System.Drawing.Size(497, 46)
        Me.MoveCopyPanel1.TabIndex = 7
        '
        'txtMoveCopyRename
        '
        Me.txtMoveCopyRename.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMoveCopyRename.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMoveCopyRename.Location = New System.Drawing.Point(79, 7)
        Me.txtMoveCopyRename.Name = "txtMoveCopyRename"
        Me.txtMoveCopyRename.Size = New System.Drawing.Size(405, 27)
        Me.txtMoveCopyRename.TabIndex = 8
        '
        'Label135
        '
        Me.Label135.AutoSize = True
        Me.Label135.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label135.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label135.Location = New System.Drawing.Point(0, 7)
        Me.Label135.Name = "Label135"
        Me.Label135.Padding = New System.Windows.Forms.Padding(0, 4, 5, 0)
        Me.Label135.Size = New System.Drawing.Size(79, 24)
        Me.Label135.TabIndex = 7
        Me.Label135.Text = "ファイル名"
        '
        'Panel168
        '
        Me.Panel168.Controls.Add(Me.Panel169)
        Me.Panel168.Controls.Add(Me.lblMoveCopyFolderTo)
        Me.Panel168.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel168.Location = New System.Drawing.Point(0, 59)
        Me.Panel168.Name = "Panel168"
        Me.Panel168.Size = New System.Drawing.Size(523, 41)
        Me.Panel168.TabIndex = 2
        '
        'Panel169
        '
        Me.Panel169.Controls.Add(Me.txtMoveCopyFolderTo)
        Me.Panel169.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel169.Location = New System.Drawing.Point(130, 0)
        Me.Panel169.Name = "Panel169"
        Me.Panel169.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel169.Size = New System.Drawing.Size(393, 41)
        Me.Panel169.TabIndex = 14
        '
        'txtMoveCopyFolderTo
        '
        Me.txtMoveCopyFolderTo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMoveCopyFolderTo.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMoveCopyFolderTo.Location = New System.Drawing.Point(10, 10)
        Me.txtMoveCopyFolderTo.Name = "txtMoveCopyFolderTo"
        Me.txtMoveCopyFolderTo.Size = New System.Drawing.Size(373, 27)
        Me.txtMoveCopyFolderTo.TabIndex = 0
        '
        'lblMoveCopyFolderTo
        '
        Me.lblMoveCopyFolderTo.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblMoveCopyFolderTo.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMoveCopyFolderTo.Location = New System.Drawing.Point(0, 0)
        Me.lblMoveCopyFolderTo.Name = "lblMoveCopyFolderTo"
        Me.lblMoveCopyFolderTo.Padding = New System.Windows.Forms.Padding(10, 13, 5, 5)
        Me.lblMoveCopyFolderTo.Size = New System.Drawing.Size(130, 41)
        Me.lblMoveCopyFolderTo.TabIndex = 3
        Me.lblMoveCopyFolderTo.Text = "コピー先フォルダ"
        '
        'Panel158
        '
        Me.Panel158.Controls.Add(Me.Panel159)
        Me.Panel158.Controls.Add(Me.lblMoveCopyFolderFrom)
        Me.Panel158.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel158.Location = New System.Drawing.Point(0, 18)
        Me.Panel158.Name = "Panel158"
        Me.Panel158.Size = New System.Drawing.Size(523, 41)
        Me.Panel158.TabIndex = 1
        '
        'Panel159
        '
        Me.Panel159.Controls.Add(Me.txtMoveCopyFolderFrom)
        Me.Panel159.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel159.Location = New System.Drawing.Point(130, 0)
        Me.Panel159.Name = "Panel159"
        Me.Panel159.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel159.Size = New System.Drawing.Size(393, 41)
        Me.Panel159.TabIndex = 14
        '
        'txtMoveCopyFolderFrom
        '
        Me.txtMoveCopyFolderFrom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMoveCopyFolderFrom.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMoveCopyFolderFrom.Location = New System.Drawing.Point(10, 10)
        Me.txtMoveCopyFolderFrom.Name = "txtMoveCopyFolderFrom"
        Me.txtMoveCopyFolderFrom.Size = New System.Drawing.Size(373, 27)
        ' Each TabIndex counts only among the controls of the same parent, so the 0 here does not
        ' clash with the 0 on txtMoveCopyFolderTo in Panel169.
        Me.txtMoveCopyFolderFrom.TabIndex = 0
        '
        'lblMoveCopyFolderFrom
        '
        Me.lblMoveCopyFolderFrom.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblMoveCopyFolderFrom.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMoveCopyFolderFrom.Location = New System.Drawing.Point(0, 0)
        Me.lblMoveCopyFolderFrom.Name = "lblMoveCopyFolderFrom"
        Me.lblMoveCopyFolderFrom.Padding = New System.Windows.Forms.Padding(10, 13, 5, 5)
        Me.lblMoveCopyFolderFrom.Size = New System.Drawing.Size(130, 41)
        Me.lblMoveCopyFolderFrom.TabIndex = 3
        Me.lblMoveCopyFolderFrom.Text = "コピー元ファイル"
        '
        'lblMoveCopyTitle
        '
        Me.lblMoveCopyTitle.BackColor = System.Drawing.Color.Gray
        Me.lblMoveCopyTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblMoveCopyTitle.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMoveCopyTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblMoveCopyTitle.Name = "lblMoveCopyTitle"
        Me.lblMoveCopyTitle.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.lblMoveCopyTitle.Size = New System.Drawing.Size(523, 18)
        Me.lblMoveCopyTitle.TabIndex = 3
        Me.lblMoveCopyTitle.Text = "ファイル移動・コピー"
        Me.lblMoveCopyTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MoveCopyPanel31
        '
        Me.MoveCopyPanel31.Controls.Add(Me.chkMoveCopySetFileNameToUserData)
        Me.MoveCopyPanel31.Dock = System.Windows.Forms.DockStyle.Top
        ' MoveCopyPanel31 was the first control added to PanelMoveCopy, so it is docked last and
        ' ends up at y 358, below MoveCopyPanel20.
        Me.MoveCopyPanel31.Location = New System.Drawing.Point(0, 358)
        Me.MoveCopyPanel31.Name = "MoveCopyPanel31"
        Me.MoveCopyPanel31.Size = New System.Drawing.Size(523, 32)
        Me.MoveCopyPanel31.TabIndex = 19
        '
        'chkMoveCopySetFileNameToUserData
        '
        Me.chkMoveCopySetFileNameToUserData.AutoSize = True
        Me.chkMoveCopySetFileNameToUserData.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkMoveCopySetFileNameToUserData.Location = New System.Drawing.Point(4, 3)
        Me.chkMoveCopySetFileNameToUserData.Name = "chkMoveCopySetFileNameToUserData"
        Me.chkMoveCopySetFileNameToUserData.Padding = New System.Windows.Forms.Padding(11, 0, 0, 5)
        ' The 326-pixel width comes from AutoSize and includes the 11-pixel left padding, so a
        ' longer caption widens the box to the right.
        Me.chkMoveCopySetFileNameToUserData.Size = New System.Drawing.Size(326, 27)
        Me.chkMoveCopySetFileNameToUserData.TabIndex = 0
        Me.chkMoveCopySetFileNameToUserData.Text = "コピー後のファイル名をユーザーデータにセットする"
        Me.chkMoveCopySetFileNameToUserData.UseVisualStyleBackColor = True
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelMoveCopy)
        ' ResumeLayout(False) lifts each suspension without laying out right away. PerformLayout
        ' then runs one pass on the containers whose children include auto-sized labels or check
        ' boxes or text boxes, so their sizes are settled. The containers that are only resumed
        ' are arranged when their parents lay out.
        Me.PanelMoveCopy.ResumeLayout(False)
        Me.PanelMoveCopy.PerformLayout()
        Me.MoveCopyPanel20.ResumeLayout(False)
        Me.MoveCopyGroupBox12.ResumeLayout(False)
        Me.MoveCopyGroupBox12.PerformLayout()
        Me.MoveCopyPanel21.ResumeLayout(False)
        Me.MoveCopyPanel23.ResumeLayout(False)
        Me.MoveCopyGroupBox3.ResumeLayout(False)
        Me.MoveCopyGroupBox3.PerformLayout()
        Me.MoveCopyPanel25.ResumeLayout(False)
        Me.MoveCopyPanel25.PerformLayout()
        Me.MoveCopyPanel22.ResumeLayout(False)
        Me.MoveCopyGroupBox2.ResumeLayout(False)
        Me.MoveCopyGroupBox2.PerformLayout()
        Me.MoveCopyPanel24.ResumeLayout(False)
        Me.MoveCopyPanel24.PerformLayout()
        Me.MoveCopyPanel30.ResumeLayout(False)
        Me.MoveCopyPanel30.PerformLayout()
        Me.Panel156.ResumeLayout(False)
        Me.Panel157.ResumeLayout(False)
        Me.MoveCopyPanel5.ResumeLayout(False)
        Me.Panel167.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.MoveCopyPanel1.ResumeLayout(False)
        Me.MoveCopyPanel1.PerformLayout()
        Me.Panel168.ResumeLayout(False)
        Me.Panel169.ResumeLayout(False)
        Me.Panel169.PerformLayout()
        Me.Panel158.ResumeLayout(False)
        Me.Panel159.ResumeLayout(False)
        Me.Panel159.PerformLayout()
        Me.MoveCopyPanel31.ResumeLayout(False)
        Me.MoveCopyPanel31.PerformLayout()
        ' This closes the outermost suspension opened on the form. Because the argument is False,
        ' the form does not lay out here but at its next layout pass.
        Me.ResumeLayout(False)

    End Sub

End Class
