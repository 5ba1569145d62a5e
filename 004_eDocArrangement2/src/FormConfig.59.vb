' Builds one settings panel of the FormConfig window entirely in code and mounts it on Panel2 of
' SplitContainer1. CreatePanelSearchFile creates every control it lays out, suspends layout on
' each container, and nests the controls by docking. The result is a gray caption bar over a
' framed area and a bottom strip. The framed area holds a list filling its top, three entry rows
' and a check-box row beneath it, and a two-button column on its right; the strip holds two check
' boxes, each followed by a small seconds box. Layout resumes only after the finished tree is
' attached. The trailing fields belong to another panel and are only declared.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the file-search settings page and attaches it to the second pane of SplitContainer1.
    ''' This method does not create PanelSearchFile or SplitContainer1, so both must already be
    ''' assigned before it runs, or their first use throws NullReferenceException.
    ''' </summary>
    Private Sub CreatePanelSearchFile()
        ' Each call creates new controls and reassigns these fields, so any controls made by an
        ' earlier call stay in whatever container they were added to.
        Me.Panel79 = New System.Windows.Forms.Panel()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Panel77 = New System.Windows.Forms.Panel()
        Me.livSearchFileFolderList = New System.Windows.Forms.ListView()
        Me.Panel84 = New System.Windows.Forms.Panel()
        Me.Panel85 = New System.Windows.Forms.Panel()
        Me.txtSearchFileFolder = New System.Windows.Forms.TextBox()
        Me.Panel86 = New System.Windows.Forms.Panel()
        Me.btnSearchFileFolderRef = New System.Windows.Forms.Button()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.Panel80 = New System.Windows.Forms.Panel()
        Me.txtSearchFileFileName = New System.Windows.Forms.TextBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.chkSearchFileUnderFolder = New System.Windows.Forms.CheckBox()
        Me.Panel81 = New System.Windows.Forms.Panel()
        Me.btnSearchFileDel = New System.Windows.Forms.Button()
        Me.btnSearchFileAdd = New System.Windows.Forms.Button()
        Me.Label76 = New System.Windows.Forms.Label()
        ' PanelSearchFile1 is a separate strip inside PanelSearchFile that holds the two timed
        ' checks, not the page panel itself.
        Me.PanelSearchFile1 = New System.Windows.Forms.Panel()
        Me.PanelSearchFileSizeCheck = New System.Windows.Forms.Panel()
        Me.LabelSearchFile2 = New System.Windows.Forms.Label()
        Me.txtSearchFileSizeCheckTime = New System.Windows.Forms.TextBox()
        Me.chkSearchFileSizeCheck = New System.Windows.Forms.CheckBox()
        Me.PanelSearchFileOpenCheck = New System.Windows.Forms.Panel()
        Me.LabelSearchFile1 = New System.Windows.Forms.Label()
        Me.txtSearchFileOpenCheckTime = New System.Windows.Forms.TextBox()
        Me.chkSearchFileOpenCheck = New System.Windows.Forms.CheckBox()
        Me.SearchFilePanelFolderRegexp = New System.Windows.Forms.Panel()
        Me.txtSearchFileFolderRegexp = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.SearchFilePanel1 = New System.Windows.Forms.Panel()
        ' Layout is suspended on every container before its children are added and docked, so
        ' docking runs once at the end instead of after each property set. Each SuspendLayout here
        ' has a matching ResumeLayout below. Dropping one leaves that container's layout
        ' suspended.
        Me.PanelSearchFile.SuspendLayout()
        Me.Panel79.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.Panel77.SuspendLayout()
        Me.Panel84.SuspendLayout()
        Me.Panel85.SuspendLayout()
        Me.Panel86.SuspendLayout()
        Me.Panel80.SuspendLayout()
        Me.Panel81.SuspendLayout()
        Me.PanelSearchFile1.SuspendLayout()
        Me.PanelSearchFileSizeCheck.SuspendLayout()
        Me.PanelSearchFileOpenCheck.SuspendLayout()
        Me.SearchFilePanelFolderRegexp.SuspendLayout()
        Me.SearchFilePanel1.SuspendLayout()
        Me.SuspendLayout()
        'PanelSearchFile
        Me.PanelSearchFile.Controls.Add(Me.Panel79)
        Me.PanelSearchFile.Controls.Add(Me.Label76)
        Me.PanelSearchFile.Controls.Add(Me.PanelSearchFile1)
        ' With no Dock and the default top-left anchor, this 550 x 360 panel keeps its size when
        ' Panel2 is resized.
        Me.PanelSearchFile.Location = New System.Drawing.Point(125, 48)
        Me.PanelSearchFile.Name = "PanelSearchFile"
        Me.PanelSearchFile.Size = New System.Drawing.Size(550, 360)
        Me.PanelSearchFile.TabIndex = 19
        'Panel79
        Me.Panel79.Controls.Add(Me.GroupBox7)
        ' Padding 10,5,10,5 insets GroupBox7 to 550 - 20 = 530 wide and 307 - 10 = 297 high.
        Me.Panel79.Dock = System.Windows.Forms.DockStyle.Fill
        ' The Location and Size values stored on docked controls are replaced by docking when
        ' layout resumes; the stored numbers here match what docking computes.
        Me.Panel79.Location = New System.Drawing.Point(0, 18)
        Me.Panel79.Name = "Panel79"
        Me.Panel79.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.Panel79.Size = New System.Drawing.Size(550, 307)
        Me.Panel79.TabIndex = 0
        'GroupBox7
        Me.GroupBox7.Controls.Add(Me.Panel77)
        Me.GroupBox7.Controls.Add(Me.Panel84)
        Me.GroupBox7.Controls.Add(Me.Panel80)
        Me.GroupBox7.Controls.Add(Me.SearchFilePanel1)
        Me.GroupBox7.Controls.Add(Me.SearchFilePanelFolderRegexp)
        Me.GroupBox7.Controls.Add(Me.Panel81)
        Me.GroupBox7.Dock = System.Windows.Forms.DockStyle.Fill
        ' Children that set no Font of their own, such as Label73 and txtSearchFileFolderRegexp,
        ' inherit this one.
        Me.GroupBox7.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox7.Location = New System.Drawing.Point(10, 5)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(530, 297)
        Me.GroupBox7.TabIndex = 3
        ' The frame itself is left out of the Tab cycle, while its child controls can still
        ' receive focus.
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "検索フォルダリスト"
        'Panel77
        Me.Panel77.Controls.Add(Me.livSearchFileFolderList)
        Me.Panel77.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel77.Location = New System.Drawing.Point(3, 23)
        Me.Panel77.Name = "Panel77"
        ' Padding 5 on every side gives the list 461 - 10 = 451 by 127 - 10 = 117.
        Me.Panel77.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel77.Size = New System.Drawing.Size(461, 127)
        Me.Panel77.TabIndex = 0
        'livSearchFileFolderList
        Me.livSearchFileFolderList.Dock = System.Windows.Forms.DockStyle.Fill
        ' In Details view this highlights the whole row, not only the first column.
        Me.livSearchFileFolderList.FullRowSelect = True
        ' Keeps the selected row highlighted while focus is on another control, such as
        ' btnSearchFileDel.
        Me.livSearchFileFolderList.HideSelection = False
        Me.livSearchFileFolderList.Location = New System.Drawing.Point(5, 5)
        Me.livSearchFileFolderList.Name = "livSearchFileFolderList"
        Me.livSearchFileFolderList.Size = New System.Drawing.Size(451, 117)
        Me.livSearchFileFolderList.TabIndex = 0
        Me.livSearchFileFolderList.UseCompatibleStateImageBehavior = False
        ' In Details view, items show only under columns. No columns are added in this method.
        Me.livSearchFileFolderList.View = System.Windows.Forms.View.Details
        'Panel84
        Me.Panel84.Controls.Add(Me.Panel85)
        Me.Panel84.Controls.Add(Me.Label75)
        Me.Panel84.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel84.Location = New System.Drawing.Point(3, 150)
        Me.Panel84.Name = "Panel84"
        Me.Panel84.Size = New System.Drawing.Size(461, 41)
        Me.Panel84.TabIndex = 1
        'Panel85
        Me.Panel85.Controls.Add(Me.txtSearchFileFolder)
        Me.Panel85.Controls.Add(Me.Panel86)
        Me.Panel85.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel85.Location = New System.Drawing.Point(107, 0)
        Me.Panel85.Name = "Panel85"
        Me.Panel85.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel85.Size = New System.Drawing.Size(354, 41)
        Me.Panel85.TabIndex = 14
        'txtSearchFileFolder
        Me.txtSearchFileFolder.Dock = System.Windows.Forms.DockStyle.Fill
        ' An explicit font, even one equal to the 9.75-point font GroupBox7 already passes down,
        ' keeps this box unchanged if the group box font is later edited.
        Me.txtSearchFileFolder.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSearchFileFolder.Location = New System.Drawing.Point(10, 10)
        Me.txtSearchFileFolder.Name = "txtSearchFileFolder"
        ' A single-line TextBox keeps the 27 px height its font gives it, rather than the 26 px
        ' (41 - 10 - 5) that docking leaves.
        Me.txtSearchFileFolder.Size = New System.Drawing.Size(268, 27)
        Me.txtSearchFileFolder.TabIndex = 0
        'Panel86
        Me.Panel86.Controls.Add(Me.btnSearchFileFolderRef)
        Me.Panel86.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel86.Location = New System.Drawing.Point(278, 10)
        Me.Panel86.Name = "Panel86"
        ' The 10 px left padding is the gap between the folder box and the browse button.
        Me.Panel86.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        ' Its 66 px width is the 10 px gap plus the 56 px button that fills the rest.
        Me.Panel86.Size = New System.Drawing.Size(66, 26)
        Me.Panel86.TabIndex = 2
        'btnSearchFileFolderRef
        Me.btnSearchFileFolderRef.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSearchFileFolderRef.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearchFileFolderRef.Location = New System.Drawing.Point(10, 0)
        Me.btnSearchFileFolderRef.Name = "btnSearchFileFolderRef"
        Me.btnSearchFileFolderRef.Size = New System.Drawing.Size(56, 26)
        Me.btnSearchFileFolderRef.TabIndex = 1
        Me.btnSearchFileFolderRef.Text = "参照"
        Me.btnSearchFileFolderRef.UseVisualStyleBackColor = True
        'Label75
        Me.Label75.AutoSize = True
        Me.Label75.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label75.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label75.Location = New System.Drawing.Point(0, 0)
        Me.Label75.Name = "Label75"
        ' The 13 px top padding drops the caption toward the folder box, which starts 10 px down
        ' inside Panel85.
        Me.Label75.Padding = New System.Windows.Forms.Padding(10, 13, 10, 5)
        Me.Label75.Size = New System.Drawing.Size(107, 38)
        Me.Label75.TabIndex = 3
        Me.Label75.Text = "検索フォルダ"
        'Panel80
        Me.Panel80.Controls.Add(Me.txtSearchFileFileName)
        Me.Panel80.Controls.Add(Me.Label73)
        Me.Panel80.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel80.Location = New System.Drawing.Point(3, 191)
        Me.Panel80.Name = "Panel80"
        Me.Panel80.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.Panel80.Size = New System.Drawing.Size(461, 36)
        Me.Panel80.TabIndex = 2
        'txtSearchFileFileName
        Me.txtSearchFileFileName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSearchFileFileName.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSearchFileFileName.Location = New System.Drawing.Point(117, 5)
        Me.txtSearchFileFileName.Name = "txtSearchFileFileName"
        Me.txtSearchFileFileName.Size = New System.Drawing.Size(334, 27)
        Me.txtSearchFileFileName.TabIndex = 2
        'Label73
        Me.Label73.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label73.Location = New System.Drawing.Point(10, 5)
        Me.Label73.Name = "Label73"
        Me.Label73.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label73.Size = New System.Drawing.Size(107, 26)
        Me.Label73.TabIndex = 12
        Me.Label73.Text = "ファイル名"
        'chkSearchFileUnderFolder
        Me.chkSearchFileUnderFolder.AutoSize = True
        Me.chkSearchFileUnderFolder.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkSearchFileUnderFolder.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkSearchFileUnderFolder.Location = New System.Drawing.Point(0, 0)
        Me.chkSearchFileUnderFolder.Name = "chkSearchFileUnderFolder"
        Me.chkSearchFileUnderFolder.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkSearchFileUnderFolder.Size = New System.Drawing.Size(186, 32)
        Me.chkSearchFileUnderFolder.TabIndex = 3
        Me.chkSearchFileUnderFolder.Text = "下位フォルダを検索する"
        Me.chkSearchFileUnderFolder.UseVisualStyleBackColor = True
        'Panel81
        Me.Panel81.Controls.Add(Me.btnSearchFileDel)
        Me.Panel81.Controls.Add(Me.btnSearchFileAdd)
        Me.Panel81.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel81.Location = New System.Drawing.Point(464, 23)
        Me.Panel81.Name = "Panel81"
        Me.Panel81.Padding = New System.Windows.Forms.Padding(5, 0, 5, 5)
        ' As the first child of GroupBox7 to dock, it spans the group box's full inner height, 297
        ' - 23 - 3 = 271. The Bottom rows beside it therefore end at x 464.
        Me.Panel81.Size = New System.Drawing.Size(63, 271)
        Me.Panel81.TabIndex = 5
        'btnSearchFileDel
        Me.btnSearchFileDel.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnSearchFileDel.Location = New System.Drawing.Point(5, 0)
        Me.btnSearchFileDel.Name = "btnSearchFileDel"
        Me.btnSearchFileDel.Size = New System.Drawing.Size(53, 25)
        Me.btnSearchFileDel.TabIndex = 1
        Me.btnSearchFileDel.Text = "削除"
        Me.btnSearchFileDel.UseVisualStyleBackColor = True
        'btnSearchFileAdd
        Me.btnSearchFileAdd.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnSearchFileAdd.Location = New System.Drawing.Point(5, 241)
        Me.btnSearchFileAdd.Name = "btnSearchFileAdd"
        Me.btnSearchFileAdd.Size = New System.Drawing.Size(53, 25)
        Me.btnSearchFileAdd.TabIndex = 4
        Me.btnSearchFileAdd.Text = "追加"
        Me.btnSearchFileAdd.UseVisualStyleBackColor = True
        'Label76
        Me.Label76.BackColor = System.Drawing.Color.Gray
        Me.Label76.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label76.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label76.Location = New System.Drawing.Point(0, 0)
        Me.Label76.Name = "Label76"
        Me.Label76.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label76.Size = New System.Drawing.Size(550, 18)
        Me.Label76.TabIndex = 2
        Me.Label76.Text = "ファイル検索"
        Me.Label76.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'PanelSearchFile1
        Me.PanelSearchFile1.BackColor = System.Drawing.SystemColors.Control
        ' All four children dock Left, and the last added docks first, so they appear left to
        ' right in reverse Add order. The open-check box is at x 15 (after 15 px padding), its
        ' seconds panel at 174, the size-check box at 252 and its seconds panel at 399. Each
        ' seconds panel therefore sits just right of its own check box.
        Me.PanelSearchFile1.Controls.Add(Me.PanelSearchFileSizeCheck)
        Me.PanelSearchFile1.Controls.Add(Me.chkSearchFileSizeCheck)
        Me.PanelSearchFile1.Controls.Add(Me.PanelSearchFileOpenCheck)
        Me.PanelSearchFile1.Controls.Add(Me.chkSearchFileOpenCheck)
        Me.PanelSearchFile1.Dock = System.Windows.Forms.DockStyle.Bottom
        ' The check boxes and seconds boxes in this row inherit this 9-point font, smaller than
        ' the 9.75-point font used by the fields above.
        Me.PanelSearchFile1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PanelSearchFile1.Location = New System.Drawing.Point(0, 325)
        Me.PanelSearchFile1.Name = "PanelSearchFile1"
        ' The padding places the row's first control at x 15 and all four controls at y 4, each 35
        ' - 4 = 31 high.
        Me.PanelSearchFile1.Padding = New System.Windows.Forms.Padding(15, 4, 0, 0)
        Me.PanelSearchFile1.Size = New System.Drawing.Size(550, 35)
        Me.PanelSearchFile1.TabIndex = 19
        'PanelSearchFileSizeCheck
        Me.PanelSearchFileSizeCheck.Controls.Add(Me.LabelSearchFile2)
        Me.PanelSearchFileSizeCheck.Controls.Add(Me.txtSearchFileSizeCheckTime)
        Me.PanelSearchFileSizeCheck.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelSearchFileSizeCheck.Location = New System.Drawing.Point(399, 4)
        Me.PanelSearchFileSizeCheck.Name = "PanelSearchFileSizeCheck"
        Me.PanelSearchFileSizeCheck.Size = New System.Drawing.Size(69, 31)
        Me.PanelSearchFileSizeCheck.TabIndex = 6
        'LabelSearchFile2
        Me.LabelSearchFile2.AutoSize = True
        Me.LabelSearchFile2.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelSearchFile2.Location = New System.Drawing.Point(39, 8)
        ' A plain Panel positions children only by Location and Dock, so Margin values set in
        ' these small panels have no effect on placement.
        Me.LabelSearchFile2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelSearchFile2.Name = "LabelSearchFile2"
        Me.LabelSearchFile2.Size = New System.Drawing.Size(20, 18)
        Me.LabelSearchFile2.TabIndex = 15
        Me.LabelSearchFile2.Text = "秒"
        'txtSearchFileSizeCheckTime
        Me.txtSearchFileSizeCheckTime.Location = New System.Drawing.Point(6, 4)
        Me.txtSearchFileSizeCheckTime.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtSearchFileSizeCheckTime.Name = "txtSearchFileSizeCheckTime"
        Me.txtSearchFileSizeCheckTime.Size = New System.Drawing.Size(28, 25)
        Me.txtSearchFileSizeCheckTime.TabIndex = 14
        ' No length or numeric limit is set on this box, so any text can be typed into it.
        Me.txtSearchFileSizeCheckTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'chkSearchFileSizeCheck
        Me.chkSearchFileSizeCheck.AutoSize = True
        Me.chkSearchFileSizeCheck.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkSearchFileSizeCheck.Location = New System.Drawing.Point(252, 4)
        Me.chkSearchFileSizeCheck.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkSearchFileSizeCheck.Name = "chkSearchFileSizeCheck"
        Me.chkSearchFileSizeCheck.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.chkSearchFileSizeCheck.Size = New System.Drawing.Size(147, 31)
        Me.chkSearchFileSizeCheck.TabIndex = 5
        Me.chkSearchFileSizeCheck.Text = "サイズチェックを行う"
        Me.chkSearchFileSizeCheck.UseVisualStyleBackColor = True
        'PanelSearchFileOpenCheck
        Me.PanelSearchFileOpenCheck.Controls.Add(Me.LabelSearchFile1)
        Me.PanelSearchFileOpenCheck.Controls.Add(Me.txtSearchFileOpenCheckTime)
        Me.PanelSearchFileOpenCheck.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelSearchFileOpenCheck.Location = New System.Drawing.Point(174, 4)
        Me.PanelSearchFileOpenCheck.Name = "PanelSearchFileOpenCheck"
        Me.PanelSearchFileOpenCheck.Size = New System.Drawing.Size(78, 31)
        Me.PanelSearchFileOpenCheck.TabIndex = 4
        'LabelSearchFile1
        Me.LabelSearchFile1.AutoSize = True
        Me.LabelSearchFile1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelSearchFile1.Location = New System.Drawing.Point(38, 8)
        Me.LabelSearchFile1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelSearchFile1.Name = "LabelSearchFile1"
        Me.LabelSearchFile1.Size = New System.Drawing.Size(20, 18)
        Me.LabelSearchFile1.TabIndex = 15
        Me.LabelSearchFile1.Text = "秒"
        'txtSearchFileOpenCheckTime
        Me.txtSearchFileOpenCheckTime.Location = New System.Drawing.Point(5, 4)
        Me.txtSearchFileOpenCheckTime.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtSearchFileOpenCheckTime.Name = "txtSearchFileOpenCheckTime"
        Me.txtSearchFileOpenCheckTime.Size = New System.Drawing.Size(28, 25)
        Me.txtSearchFileOpenCheckTime.TabIndex = 14
        ' Like the size-check box, this box is right-aligned and sets no length or numeric limit.
        Me.txtSearchFileOpenCheckTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'chkSearchFileOpenCheck
        Me.chkSearchFileOpenCheck.AutoSize = True
        Me.chkSearchFileOpenCheck.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkSearchFileOpenCheck.Location = New System.Drawing.Point(15, 4)
        Me.chkSearchFileOpenCheck.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkSearchFileOpenCheck.Name = "chkSearchFileOpenCheck"
        Me.chkSearchFileOpenCheck.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.chkSearchFileOpenCheck.Size = New System.Drawing.Size(159, 31)
        ' TabIndex 3 to 6 across this row follows the on-screen order, left to right, not the Add
        ' order.
        Me.chkSearchFileOpenCheck.TabIndex = 3
        Me.chkSearchFileOpenCheck.Text = "オープンチェックを行う"
        Me.chkSearchFileOpenCheck.UseVisualStyleBackColor = True
        'SearchFilePanelFolderRegexp
        Me.SearchFilePanelFolderRegexp.Controls.Add(Me.txtSearchFileFolderRegexp)
        Me.SearchFilePanelFolderRegexp.Controls.Add(Me.Label16)
        ' Added after SearchFilePanel1, so it docks to the bottom first and ends up as the lowest
        ' row, below the subfolder option.
        Me.SearchFilePanelFolderRegexp.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SearchFilePanelFolderRegexp.Location = New System.Drawing.Point(3, 259)
        Me.SearchFilePanelFolderRegexp.Name = "SearchFilePanelFolderRegexp"
        ' Top padding 3 with no bottom padding puts the 27 px box in the upper part of this 35 px
        ' row.
        Me.SearchFilePanelFolderRegexp.Padding = New System.Windows.Forms.Padding(10, 3, 10, 0)
        Me.SearchFilePanelFolderRegexp.Size = New System.Drawing.Size(461, 35)
        Me.SearchFilePanelFolderRegexp.TabIndex = 4
        'txtSearchFileFolderRegexp
        Me.txtSearchFileFolderRegexp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSearchFileFolderRegexp.Location = New System.Drawing.Point(157, 3)
        Me.txtSearchFileFolderRegexp.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtSearchFileFolderRegexp.Name = "txtSearchFileFolderRegexp"
        Me.txtSearchFileFolderRegexp.Size = New System.Drawing.Size(294, 27)
        Me.txtSearchFileFolderRegexp.TabIndex = 14
        'Label16
        Me.Label16.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label16.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(10, 3)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Padding = New System.Windows.Forms.Padding(0, 5, 3, 0)
        Me.Label16.Size = New System.Drawing.Size(147, 32)
        Me.Label16.TabIndex = 17
        Me.Label16.Text = "対象フォルダ(正規表現)"
        'SearchFilePanel1
        Me.SearchFilePanel1.Controls.Add(Me.chkSearchFileUnderFolder)
        Me.SearchFilePanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SearchFilePanel1.Location = New System.Drawing.Point(3, 227)
        Me.SearchFilePanel1.Name = "SearchFilePanel1"
        Me.SearchFilePanel1.Size = New System.Drawing.Size(461, 32)
        Me.SearchFilePanel1.TabIndex = 3
        ' Attached only after all of its children are in place. It is not docked, so its fixed
        ' Location (125, 48) and size are in Panel2's coordinates.
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelSearchFile)
        ' ResumeLayout(False) re-enables layout without running it. The PerformLayout calls that
        ' follow force a pass on the containers listed with them.
        Me.PanelSearchFile.ResumeLayout(False)
        Me.Panel79.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.Panel77.ResumeLayout(False)
        Me.Panel84.ResumeLayout(False)
        ' PerformLayout follows only for containers whose direct children include an AutoSize
        ' control or a TextBox, whose sizes come from their text or font. Panel86, Panel77,
        ' Panel81 and the outer panels are only resumed.
        Me.Panel84.PerformLayout()
        Me.Panel85.ResumeLayout(False)
        Me.Panel85.PerformLayout()
        Me.Panel86.ResumeLayout(False)
        Me.Panel80.ResumeLayout(False)
        Me.Panel80.PerformLayout()
        Me.Panel81.ResumeLayout(False)
        Me.PanelSearchFile1.ResumeLayout(False)
        Me.PanelSearchFile1.PerformLayout()
        Me.PanelSearchFileSizeCheck.ResumeLayout(False)
        Me.PanelSearchFileSizeCheck.PerformLayout()
        Me.PanelSearchFileOpenCheck.ResumeLayout(False)
        Me.PanelSearchFileOpenCheck.PerformLayout()
        Me.SearchFilePanelFolderRegexp.ResumeLayout(False)
        Me.SearchFilePanelFolderRegexp.PerformLayout()
        Me.SearchFilePanel1.ResumeLayout(False)
        Me.SearchFilePanel1.PerformLayout()
        ' The form itself is resumed last, after every child container.
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Declared WithEvents so handlers can attach with Handles clauses. None of these fields is
    ''' created or added in this method.
    ''' </summary>
    Friend WithEvents PanelSearchProcess As System.Windows.Forms.Panel
    ''' <summary>
    ''' Friend makes these fields reachable from any code in the same assembly, not only from
    ''' FormConfig.
    ''' </summary>
    Friend WithEvents Panel102 As System.Windows.Forms.Panel
    Friend WithEvents Panel103 As System.Windows.Forms.Panel
    Friend WithEvents Panel105 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Assigning a new control to a WithEvents field detaches Handles-clause handlers from the old
    ''' control and attaches them to the new one.
    ''' </summary>
    Friend WithEvents txtProsessTitleCondition As System.Windows.Forms.TextBox
    Friend WithEvents cboProsessTitleCompareMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents Panel128 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Like the other fields in this group, it holds Nothing until some code assigns a control to
    ''' it.
    ''' </summary>
    Friend WithEvents cboProsessCondition As System.Windows.Forms.ComboBox
    Friend WithEvents Label95 As System.Windows.Forms.Label
    Friend WithEvents Panel104 As System.Windows.Forms.Panel
    Friend WithEvents Panel101 As System.Windows.Forms.Panel
    Friend WithEvents txtProsessModuleCondition As System.Windows.Forms.TextBox
    Friend WithEvents cboProsessModuleCompareMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label80 As System.Windows.Forms.Label
    ''' <summary>
    ''' Nothing in CreatePanelSearchFile reads these fields, so building the search-file panel does
    ''' not depend on them being set.
    ''' </summary>
    Friend WithEvents Label81 As System.Windows.Forms.Label
End Class
