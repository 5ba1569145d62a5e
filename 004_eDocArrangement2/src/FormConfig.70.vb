' Builds one settings page of the configuration form inside the already existing
' PanelXdwGetAnnotation, and places that page in SplitContainer1.Panel2 at the end. The method
' first creates every child control and suspends layout on each container. It then configures the
' containers from the outside in, adding children in an order that docking turns into the visual
' arrangement. Finally it resumes layout on every container it suspended. The page holds a gray
' header, an open-process combo, a page text box, a type combo with four location check boxes, a
' condition list with attribute, comparison, value and operation inputs and four buttons, and a
' split-mark option at the bottom. Nested Dock settings, not the Location values, decide where
' most controls land; the Location and Size values written here are what that docking produces for
' the given sizes.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' PanelXdwGetAnnotation and SplitContainer1 are used but not created here, so both must exist
    ''' before this runs. Calling it a second time would add a second set of children to
    ''' PanelXdwGetAnnotation, because the earlier children are never removed.
    ''' </summary>
    Private Sub CreatePanelXdwGetAnnotation()
        ' All children are created before any property is set, so each later Controls.Add can
        ' refer to any control no matter which section configures it.
        Me.Panel146 = New System.Windows.Forms.Panel()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.PanelGetXdwAnnotation2 = New System.Windows.Forms.Panel()
        Me.livXdwGetAnnotationList = New System.Windows.Forms.ListView()
        Me.Panel147 = New System.Windows.Forms.Panel()
        Me.XdwAnnoPanel2 = New System.Windows.Forms.Panel()
        Me.Label117 = New System.Windows.Forms.Label()
        Me.cboXdwGetAnnotationOperation = New System.Windows.Forms.ComboBox()
        Me.XdwAnnoPanelCondition = New System.Windows.Forms.Panel()
        Me.XdwAnnoPanel1 = New System.Windows.Forms.Panel()
        Me.Panel148 = New System.Windows.Forms.Panel()
        Me.txtXdwGetAnnotationValue = New System.Windows.Forms.TextBox()
        Me.Label114 = New System.Windows.Forms.Label()
        Me.Panel149 = New System.Windows.Forms.Panel()
        Me.cboXdwGetAnnotationSign = New System.Windows.Forms.ComboBox()
        Me.Label115 = New System.Windows.Forms.Label()
        Me.Panel150 = New System.Windows.Forms.Panel()
        Me.cboXdwGetAnnotationAttribute = New System.Windows.Forms.ComboBox()
        Me.Label116 = New System.Windows.Forms.Label()
        Me.Panel152 = New System.Windows.Forms.Panel()
        Me.btnXdwGetAnnotationDown = New System.Windows.Forms.Button()
        Me.btnXdwGetAnnotationUp = New System.Windows.Forms.Button()
        Me.btnXdwGetAnnotationDelete = New System.Windows.Forms.Button()
        Me.btnXdwGetAnnotationAdd = New System.Windows.Forms.Button()
        Me.PanelGetXdwAnnotation1 = New System.Windows.Forms.Panel()
        Me.chkXdwGetAnnotationSignEnabled = New System.Windows.Forms.CheckBox()
        Me.XdwAnnoGroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkXdwGetAnnotationCustom = New System.Windows.Forms.CheckBox()
        Me.chkXdwGetAnnotationGroup = New System.Windows.Forms.CheckBox()
        Me.chkXdwGetAnnotationFusen = New System.Windows.Forms.CheckBox()
        Me.chkXdwGetAnnotationPage = New System.Windows.Forms.CheckBox()
        Me.cboXdwGetAnnotationType = New System.Windows.Forms.ComboBox()
        Me.Label118 = New System.Windows.Forms.Label()
        Me.XdwGetAnnotationPanel20 = New System.Windows.Forms.Panel()
        Me.XdwGetAnnotationGroupBox12 = New System.Windows.Forms.GroupBox()
        Me.XdwGetAnnotationPanel21 = New System.Windows.Forms.Panel()
        Me.txtXdwGetAnnotationSplitData = New System.Windows.Forms.TextBox()
        Me.XdwGetAnnotationLabel30 = New System.Windows.Forms.Label()
        Me.chkXdwGetAnnotationSplitMark = New System.Windows.Forms.CheckBox()
        Me.Panel139 = New System.Windows.Forms.Panel()
        Me.txtXdwGetAnnotationPage = New System.Windows.Forms.TextBox()
        Me.Label113 = New System.Windows.Forms.Label()
        Me.Panel141 = New System.Windows.Forms.Panel()
        Me.Panel142 = New System.Windows.Forms.Panel()
        Me.cboXdwGetAnnotationOpenReference = New System.Windows.Forms.ComboBox()
        Me.Label108 = New System.Windows.Forms.Label()
        Me.Label109 = New System.Windows.Forms.Label()
        ' If PanelXdwGetAnnotation were Nothing, this first use would throw
        ' NullReferenceException. Suspending every container before adding children stops WinForms
        ' from recomputing the docked layout after each single property change.
        Me.PanelXdwGetAnnotation.SuspendLayout()
        Me.Panel146.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.PanelGetXdwAnnotation2.SuspendLayout()
        Me.Panel147.SuspendLayout()
        Me.XdwAnnoPanel2.SuspendLayout()
        Me.XdwAnnoPanelCondition.SuspendLayout()
        Me.XdwAnnoPanel1.SuspendLayout()
        Me.Panel148.SuspendLayout()
        Me.Panel149.SuspendLayout()
        Me.Panel150.SuspendLayout()
        Me.Panel152.SuspendLayout()
        Me.PanelGetXdwAnnotation1.SuspendLayout()
        Me.XdwAnnoGroupBox1.SuspendLayout()
        Me.XdwGetAnnotationPanel20.SuspendLayout()
        Me.XdwGetAnnotationGroupBox12.SuspendLayout()
        Me.XdwGetAnnotationPanel21.SuspendLayout()
        Me.Panel139.SuspendLayout()
        Me.Panel141.SuspendLayout()
        Me.Panel142.SuspendLayout()
        ' The form itself is suspended too; the final Me.ResumeLayout(False) undoes this.
        Me.SuspendLayout()
        '
        'PanelXdwGetAnnotation
        '
        Me.PanelXdwGetAnnotation.Controls.Add(Me.Panel146)
        ' Docked children are laid out from the last one added to the first, so these Add calls
        ' fix the vertical stack. Label109 (Top, 18 high) takes y 0, Panel141 (Top, 45) takes y
        ' 18, and Panel139 (Top, 38) takes y 63. XdwGetAnnotationPanel20 (Bottom, 72) takes y 509
        ' − 72 = 437 and PanelGetXdwAnnotation1 (Top, 84) takes y 101. Panel146 (Fill) gets the
        ' rest: y 185, height 437 − 185 = 252. Reordering the calls reorders the sections.
        Me.PanelXdwGetAnnotation.Controls.Add(Me.PanelGetXdwAnnotation1)
        Me.PanelXdwGetAnnotation.Controls.Add(Me.XdwGetAnnotationPanel20)
        Me.PanelXdwGetAnnotation.Controls.Add(Me.Panel139)
        Me.PanelXdwGetAnnotation.Controls.Add(Me.Panel141)
        Me.PanelXdwGetAnnotation.Controls.Add(Me.Label109)
        ' The page itself is not docked. It sits at a fixed offset in the splitter panel with a
        ' fixed 645 × 509 size, so the docked sections inside share exactly those 509 pixels of
        ' height.
        Me.PanelXdwGetAnnotation.Location = New System.Drawing.Point(92, 26)
        Me.PanelXdwGetAnnotation.Name = "PanelXdwGetAnnotation"
        Me.PanelXdwGetAnnotation.Size = New System.Drawing.Size(645, 509)
        Me.PanelXdwGetAnnotation.TabIndex = 28
        '
        'Panel146
        '
        Me.Panel146.Controls.Add(Me.GroupBox9)
        ' Fill makes this the only section whose height changes if the page height changes; the
        ' Top and Bottom sections keep their own heights.
        Me.Panel146.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel146.Location = New System.Drawing.Point(0, 185)
        Me.Panel146.Name = "Panel146"
        ' The 10-pixel right padding narrows the filling GroupBox9 to 645 − 10 = 635. Its right
        ' edge then lines up with Panel139, which uses the same 10-pixel right padding.
        Me.Panel146.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.Panel146.Size = New System.Drawing.Size(645, 252)
        Me.Panel146.TabIndex = 15
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.PanelGetXdwAnnotation2)
        Me.GroupBox9.Dock = System.Windows.Forms.DockStyle.Fill
        ' Controls inside GroupBox9 that set no Font of their own inherit this one through the
        ' ambient Font property. These are the labels 属性, 比較式, 値 and 条件 and the four buttons
        ' beside the list.
        Me.GroupBox9.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox9.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(635, 252)
        Me.GroupBox9.TabIndex = 12
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "条件"
        '
        'PanelGetXdwAnnotation2
        '
        Me.PanelGetXdwAnnotation2.Controls.Add(Me.livXdwGetAnnotationList)
        Me.PanelGetXdwAnnotation2.Controls.Add(Me.Panel147)
        Me.PanelGetXdwAnnotation2.Controls.Add(Me.Panel152)
        Me.PanelGetXdwAnnotation2.Dock = System.Windows.Forms.DockStyle.Fill
        ' (3, 23) and 629 × 226 are the group box's display rectangle, inset for its border and
        ' caption: 635 − 2 × 3 = 629 wide and 252 − 23 − 3 = 226 high.
        Me.PanelGetXdwAnnotation2.Location = New System.Drawing.Point(3, 23)
        Me.PanelGetXdwAnnotation2.Name = "PanelGetXdwAnnotation2"
        Me.PanelGetXdwAnnotation2.Size = New System.Drawing.Size(629, 226)
        Me.PanelGetXdwAnnotation2.TabIndex = 22
        '
        'livXdwGetAnnotationList
        '
        Me.livXdwGetAnnotationList.Dock = System.Windows.Forms.DockStyle.Fill
        ' FullRowSelect in Details view makes a click anywhere on a row select the whole row.
        ' HideSelection = False keeps that row highlighted while focus is on the buttons beside
        ' the list.
        Me.livXdwGetAnnotationList.FullRowSelect = True
        Me.livXdwGetAnnotationList.HideSelection = False
        Me.livXdwGetAnnotationList.Location = New System.Drawing.Point(0, 0)
        Me.livXdwGetAnnotationList.Name = "livXdwGetAnnotationList"
        ' This size is what docking leaves over after Panel152 and Panel147 take their share, so
        ' changing either of their sizes changes this one.
        Me.livXdwGetAnnotationList.Size = New System.Drawing.Size(566, 119)
        Me.livXdwGetAnnotationList.TabIndex = 0
        Me.livXdwGetAnnotationList.UseCompatibleStateImageBehavior = False
        Me.livXdwGetAnnotationList.View = System.Windows.Forms.View.Details
        '
        'Panel147
        '
        Me.Panel147.Controls.Add(Me.XdwAnnoPanel2)
        Me.Panel147.Controls.Add(Me.XdwAnnoPanelCondition)
        Me.Panel147.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel147.Location = New System.Drawing.Point(0, 119)
        Me.Panel147.Name = "Panel147"
        Me.Panel147.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Panel147.Size = New System.Drawing.Size(566, 107)
        Me.Panel147.TabIndex = 21
        '
        'XdwAnnoPanel2
        '
        Me.XdwAnnoPanel2.Controls.Add(Me.Label117)
        Me.XdwAnnoPanel2.Controls.Add(Me.cboXdwGetAnnotationOperation)
        Me.XdwAnnoPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.XdwAnnoPanel2.Location = New System.Drawing.Point(0, 72)
        Me.XdwAnnoPanel2.Name = "XdwAnnoPanel2"
        Me.XdwAnnoPanel2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        ' 34 high with 5-pixel top and bottom padding; the 28-pixel operation combo fits between y
        ' 3 and 31.
        Me.XdwAnnoPanel2.Size = New System.Drawing.Size(566, 34)
        Me.XdwAnnoPanel2.TabIndex = 3
        '
        'Label117
        '
        Me.Label117.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label117.AutoSize = True
        Me.Label117.Location = New System.Drawing.Point(447, 4)
        Me.Label117.Name = "Label117"
        Me.Label117.Padding = New System.Windows.Forms.Padding(10, 4, 0, 0)
        Me.Label117.Size = New System.Drawing.Size(45, 24)
        Me.Label117.TabIndex = 15
        Me.Label117.Text = "条件"
        '
        'cboXdwGetAnnotationOperation
        '
        Me.cboXdwGetAnnotationOperation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' DropDownList lets the user pick only items already in the list. This method adds none,
        ' so the combo is empty until items are put into it; the same holds for every DropDownList
        ' combo on this page.
        Me.cboXdwGetAnnotationOperation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboXdwGetAnnotationOperation.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboXdwGetAnnotationOperation.FormattingEnabled = True
        ' At the 566-pixel panel width the combo spans x 495 to 495 + 68 = 563, 3 pixels from the
        ' right edge, with the label just to its left from x 447.
        Me.cboXdwGetAnnotationOperation.Location = New System.Drawing.Point(495, 3)
        Me.cboXdwGetAnnotationOperation.Name = "cboXdwGetAnnotationOperation"
        Me.cboXdwGetAnnotationOperation.Size = New System.Drawing.Size(68, 28)
        Me.cboXdwGetAnnotationOperation.TabIndex = 15
        '
        'XdwAnnoPanelCondition
        '
        Me.XdwAnnoPanelCondition.Controls.Add(Me.XdwAnnoPanel1)
        Me.XdwAnnoPanelCondition.Dock = System.Windows.Forms.DockStyle.Top
        Me.XdwAnnoPanelCondition.Location = New System.Drawing.Point(0, 5)
        Me.XdwAnnoPanelCondition.Name = "XdwAnnoPanelCondition"
        Me.XdwAnnoPanelCondition.Size = New System.Drawing.Size(566, 67)
        Me.XdwAnnoPanelCondition.TabIndex = 2
        '
        'XdwAnnoPanel1
        '
        Me.XdwAnnoPanel1.Controls.Add(Me.Panel148)
        Me.XdwAnnoPanel1.Controls.Add(Me.Panel149)
        Me.XdwAnnoPanel1.Controls.Add(Me.Panel150)
        Me.XdwAnnoPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.XdwAnnoPanel1.Location = New System.Drawing.Point(0, 0)
        Me.XdwAnnoPanel1.Name = "XdwAnnoPanel1"
        Me.XdwAnnoPanel1.Size = New System.Drawing.Size(566, 60)
        Me.XdwAnnoPanel1.TabIndex = 1
        '
        'Panel148
        '
        Me.Panel148.Controls.Add(Me.txtXdwGetAnnotationValue)
        Me.Panel148.Controls.Add(Me.Label114)
        Me.Panel148.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel148.Location = New System.Drawing.Point(329, 0)
        Me.Panel148.Name = "Panel148"
        Me.Panel148.Size = New System.Drawing.Size(237, 60)
        Me.Panel148.TabIndex = 18
        '
        'txtXdwGetAnnotationValue
        '
        Me.txtXdwGetAnnotationValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtXdwGetAnnotationValue.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtXdwGetAnnotationValue.Location = New System.Drawing.Point(0, 24)
        Me.txtXdwGetAnnotationValue.Name = "txtXdwGetAnnotationValue"
        ' The text box height of 27 follows its font, not the panel. Label (24) plus box (27) use
        ' 51 of Panel148's 60 pixels.
        Me.txtXdwGetAnnotationValue.Size = New System.Drawing.Size(237, 27)
        Me.txtXdwGetAnnotationValue.TabIndex = 0
        '
        'Label114
        '
        Me.Label114.AutoSize = True
        Me.Label114.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label114.Location = New System.Drawing.Point(0, 0)
        Me.Label114.Name = "Label114"
        Me.Label114.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label114.Size = New System.Drawing.Size(22, 24)
        Me.Label114.TabIndex = 15
        Me.Label114.Text = "値"
        '
        'Panel149
        '
        Me.Panel149.Controls.Add(Me.cboXdwGetAnnotationSign)
        Me.Panel149.Controls.Add(Me.Label115)
        Me.Panel149.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel149.Location = New System.Drawing.Point(194, 0)
        Me.Panel149.Name = "Panel149"
        ' Padding of 10 on the left and right insets the Top-docked combo to x 10 and 135 − 20 =
        ' 115 wide, leaving a gap on each side of the comparison column.
        Me.Panel149.Padding = New System.Windows.Forms.Padding(10, 0, 10, 10)
        Me.Panel149.Size = New System.Drawing.Size(135, 60)
        Me.Panel149.TabIndex = 17
        '
        'cboXdwGetAnnotationSign
        '
        Me.cboXdwGetAnnotationSign.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboXdwGetAnnotationSign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboXdwGetAnnotationSign.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboXdwGetAnnotationSign.FormattingEnabled = True
        Me.cboXdwGetAnnotationSign.Location = New System.Drawing.Point(10, 24)
        Me.cboXdwGetAnnotationSign.Name = "cboXdwGetAnnotationSign"
        Me.cboXdwGetAnnotationSign.Size = New System.Drawing.Size(115, 28)
        Me.cboXdwGetAnnotationSign.TabIndex = 0
        '
        'Label115
        '
        Me.Label115.AutoSize = True
        Me.Label115.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label115.Location = New System.Drawing.Point(10, 0)
        Me.Label115.Name = "Label115"
        Me.Label115.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label115.Size = New System.Drawing.Size(48, 24)
        Me.Label115.TabIndex = 13
        Me.Label115.Text = "比較式"
        '
        'Panel150
        '
        Me.Panel150.Controls.Add(Me.cboXdwGetAnnotationAttribute)
        Me.Panel150.Controls.Add(Me.Label116)
        ' A fixed 194-pixel Left dock, so the attribute combo (Dock Top, also 194 wide) keeps its
        ' width when the row widens.
        Me.Panel150.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel150.Location = New System.Drawing.Point(0, 0)
        Me.Panel150.Name = "Panel150"
        Me.Panel150.Size = New System.Drawing.Size(194, 60)
        Me.Panel150.TabIndex = 16
        '
        'cboXdwGetAnnotationAttribute
        '
        Me.cboXdwGetAnnotationAttribute.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboXdwGetAnnotationAttribute.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboXdwGetAnnotationAttribute.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboXdwGetAnnotationAttribute.FormattingEnabled = True
        Me.cboXdwGetAnnotationAttribute.Location = New System.Drawing.Point(0, 24)
        Me.cboXdwGetAnnotationAttribute.Name = "cboXdwGetAnnotationAttribute"
        Me.cboXdwGetAnnotationAttribute.Size = New System.Drawing.Size(194, 28)
        Me.cboXdwGetAnnotationAttribute.TabIndex = 0
        '
        'Label116
        '
        Me.Label116.AutoSize = True
        Me.Label116.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label116.Location = New System.Drawing.Point(0, 0)
        Me.Label116.Name = "Label116"
        Me.Label116.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label116.Size = New System.Drawing.Size(35, 24)
        Me.Label116.TabIndex = 12
        Me.Label116.Text = "属性"
        '
        'Panel152
        '
        Me.Panel152.Controls.Add(Me.btnXdwGetAnnotationDown)
        Me.Panel152.Controls.Add(Me.btnXdwGetAnnotationUp)
        Me.Panel152.Controls.Add(Me.btnXdwGetAnnotationDelete)
        Me.Panel152.Controls.Add(Me.btnXdwGetAnnotationAdd)
        Me.Panel152.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel152.Location = New System.Drawing.Point(566, 0)
        Me.Panel152.Name = "Panel152"
        ' The 10-pixel left padding sets every button to x 10 and width 63 − 10 = 53, separating
        ' the button column from the list.
        Me.Panel152.Padding = New System.Windows.Forms.Padding(10, 0, 0, 2)
        Me.Panel152.Size = New System.Drawing.Size(63, 226)
        Me.Panel152.TabIndex = 30
        '
        'btnXdwGetAnnotationDown
        '
        Me.btnXdwGetAnnotationDown.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnXdwGetAnnotationDown.Location = New System.Drawing.Point(10, 60)
        Me.btnXdwGetAnnotationDown.Name = "btnXdwGetAnnotationDown"
        Me.btnXdwGetAnnotationDown.Size = New System.Drawing.Size(53, 30)
        Me.btnXdwGetAnnotationDown.TabIndex = 36
        Me.btnXdwGetAnnotationDown.Text = "下へ"
        Me.btnXdwGetAnnotationDown.UseVisualStyleBackColor = True
        '
        'btnXdwGetAnnotationUp
        '
        Me.btnXdwGetAnnotationUp.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnXdwGetAnnotationUp.Location = New System.Drawing.Point(10, 30)
        Me.btnXdwGetAnnotationUp.Name = "btnXdwGetAnnotationUp"
        Me.btnXdwGetAnnotationUp.Size = New System.Drawing.Size(53, 30)
        Me.btnXdwGetAnnotationUp.TabIndex = 35
        Me.btnXdwGetAnnotationUp.Text = "上へ"
        Me.btnXdwGetAnnotationUp.UseVisualStyleBackColor = True
        '
        'btnXdwGetAnnotationDelete
        '
        Me.btnXdwGetAnnotationDelete.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnXdwGetAnnotationDelete.Location = New System.Drawing.Point(10, 0)
        Me.btnXdwGetAnnotationDelete.Name = "btnXdwGetAnnotationDelete"
        Me.btnXdwGetAnnotationDelete.Size = New System.Drawing.Size(53, 30)
        Me.btnXdwGetAnnotationDelete.TabIndex = 34
        Me.btnXdwGetAnnotationDelete.Text = "削除"
        Me.btnXdwGetAnnotationDelete.UseVisualStyleBackColor = True
        '
        'btnXdwGetAnnotationAdd
        '
        Me.btnXdwGetAnnotationAdd.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnXdwGetAnnotationAdd.Location = New System.Drawing.Point(10, 194)
        Me.btnXdwGetAnnotationAdd.Name = "btnXdwGetAnnotationAdd"
        Me.btnXdwGetAnnotationAdd.Size = New System.Drawing.Size(53, 30)
        ' TabIndex 37 puts 追加 after 削除 (34), 上へ (35) and 下へ (36), so tab order matches the
        ' top-to-bottom arrangement with the bottom-docked button last.
        Me.btnXdwGetAnnotationAdd.TabIndex = 37
        Me.btnXdwGetAnnotationAdd.Text = "追加"
        Me.btnXdwGetAnnotationAdd.UseVisualStyleBackColor = True
        '
        'PanelGetXdwAnnotation1
        '
        Me.PanelGetXdwAnnotation1.Controls.Add(Me.chkXdwGetAnnotationSignEnabled)
        Me.PanelGetXdwAnnotation1.Controls.Add(Me.XdwAnnoGroupBox1)
        Me.PanelGetXdwAnnotation1.Controls.Add(Me.cboXdwGetAnnotationType)
        Me.PanelGetXdwAnnotation1.Controls.Add(Me.Label118)
        Me.PanelGetXdwAnnotation1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelGetXdwAnnotation1.Location = New System.Drawing.Point(0, 101)
        Me.PanelGetXdwAnnotation1.Name = "PanelGetXdwAnnotation1"
        Me.PanelGetXdwAnnotation1.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.PanelGetXdwAnnotation1.Size = New System.Drawing.Size(645, 84)
        Me.PanelGetXdwAnnotation1.TabIndex = 14
        '
        'chkXdwGetAnnotationSignEnabled
        '
        Me.chkXdwGetAnnotationSignEnabled.AutoSize = True
        Me.chkXdwGetAnnotationSignEnabled.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkXdwGetAnnotationSignEnabled.Location = New System.Drawing.Point(8, 48)
        Me.chkXdwGetAnnotationSignEnabled.Name = "chkXdwGetAnnotationSignEnabled"
        Me.chkXdwGetAnnotationSignEnabled.Padding = New System.Windows.Forms.Padding(2, 2, 0, 0)
        Me.chkXdwGetAnnotationSignEnabled.Size = New System.Drawing.Size(147, 26)
        Me.chkXdwGetAnnotationSignEnabled.TabIndex = 15
        Me.chkXdwGetAnnotationSignEnabled.Text = "属性条件を指定する"
        Me.chkXdwGetAnnotationSignEnabled.UseVisualStyleBackColor = True
        '
        'XdwAnnoGroupBox1
        '
        Me.XdwAnnoGroupBox1.Controls.Add(Me.chkXdwGetAnnotationCustom)
        Me.XdwAnnoGroupBox1.Controls.Add(Me.chkXdwGetAnnotationGroup)
        Me.XdwAnnoGroupBox1.Controls.Add(Me.chkXdwGetAnnotationFusen)
        Me.XdwAnnoGroupBox1.Controls.Add(Me.chkXdwGetAnnotationPage)
        Me.XdwAnnoGroupBox1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.XdwAnnoGroupBox1.Location = New System.Drawing.Point(249, 3)
        Me.XdwAnnoGroupBox1.Name = "XdwAnnoGroupBox1"
        Me.XdwAnnoGroupBox1.Size = New System.Drawing.Size(219, 74)
        Me.XdwAnnoGroupBox1.TabIndex = 16
        Me.XdwAnnoGroupBox1.TabStop = False
        Me.XdwAnnoGroupBox1.Text = "対象"
        '
        'chkXdwGetAnnotationCustom
        '
        Me.chkXdwGetAnnotationCustom.AutoSize = True
        Me.chkXdwGetAnnotationCustom.BackColor = System.Drawing.SystemColors.Control
        ' The check boxes use 9.0 point rather than the group box's 9.75 point, so each sets its
        ' font explicitly instead of inheriting it.
        Me.chkXdwGetAnnotationCustom.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkXdwGetAnnotationCustom.Location = New System.Drawing.Point(109, 46)
        Me.chkXdwGetAnnotationCustom.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkXdwGetAnnotationCustom.Name = "chkXdwGetAnnotationCustom"
        Me.chkXdwGetAnnotationCustom.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkXdwGetAnnotationCustom.Size = New System.Drawing.Size(91, 22)
        Me.chkXdwGetAnnotationCustom.TabIndex = 9
        Me.chkXdwGetAnnotationCustom.Text = "カスタム上"
        ' With UseVisualStyleBackColor = False, the explicit SystemColors.Control BackColor is
        ' what gets painted behind the check box, not the visual-style background.
        Me.chkXdwGetAnnotationCustom.UseVisualStyleBackColor = False
        '
        'chkXdwGetAnnotationGroup
        '
        Me.chkXdwGetAnnotationGroup.AutoSize = True
        Me.chkXdwGetAnnotationGroup.BackColor = System.Drawing.SystemColors.Control
        Me.chkXdwGetAnnotationGroup.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkXdwGetAnnotationGroup.Location = New System.Drawing.Point(7, 46)
        Me.chkXdwGetAnnotationGroup.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkXdwGetAnnotationGroup.Name = "chkXdwGetAnnotationGroup"
        Me.chkXdwGetAnnotationGroup.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkXdwGetAnnotationGroup.Size = New System.Drawing.Size(91, 22)
        Me.chkXdwGetAnnotationGroup.TabIndex = 8
        Me.chkXdwGetAnnotationGroup.Text = "グループ内"
        Me.chkXdwGetAnnotationGroup.UseVisualStyleBackColor = False
        '
        'chkXdwGetAnnotationFusen
        '
        Me.chkXdwGetAnnotationFusen.AutoSize = True
        Me.chkXdwGetAnnotationFusen.BackColor = System.Drawing.SystemColors.Control
        Me.chkXdwGetAnnotationFusen.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkXdwGetAnnotationFusen.Location = New System.Drawing.Point(109, 20)
        Me.chkXdwGetAnnotationFusen.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkXdwGetAnnotationFusen.Name = "chkXdwGetAnnotationFusen"
        Me.chkXdwGetAnnotationFusen.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkXdwGetAnnotationFusen.Size = New System.Drawing.Size(67, 22)
        Me.chkXdwGetAnnotationFusen.TabIndex = 7
        Me.chkXdwGetAnnotationFusen.Text = "付箋上"
        Me.chkXdwGetAnnotationFusen.UseVisualStyleBackColor = False
        '
        'chkXdwGetAnnotationPage
        '
        Me.chkXdwGetAnnotationPage.AutoSize = True
        Me.chkXdwGetAnnotationPage.BackColor = System.Drawing.SystemColors.Control
        Me.chkXdwGetAnnotationPage.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkXdwGetAnnotationPage.Location = New System.Drawing.Point(7, 20)
        Me.chkXdwGetAnnotationPage.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkXdwGetAnnotationPage.Name = "chkXdwGetAnnotationPage"
        Me.chkXdwGetAnnotationPage.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkXdwGetAnnotationPage.Size = New System.Drawing.Size(91, 22)
        Me.chkXdwGetAnnotationPage.TabIndex = 6
        Me.chkXdwGetAnnotationPage.Text = "ページ直下"
        Me.chkXdwGetAnnotationPage.UseVisualStyleBackColor = False
        '
        'cboXdwGetAnnotationType
        '
        Me.cboXdwGetAnnotationType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboXdwGetAnnotationType.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboXdwGetAnnotationType.FormattingEnabled = True
        ' The combo starts at x 43, where the auto-sized label 種類 ends (0 + 43 wide), and stays on
        ' the label's y 14 so both share a line.
        Me.cboXdwGetAnnotationType.Location = New System.Drawing.Point(43, 14)
        Me.cboXdwGetAnnotationType.Name = "cboXdwGetAnnotationType"
        Me.cboXdwGetAnnotationType.Size = New System.Drawing.Size(195, 28)
        Me.cboXdwGetAnnotationType.TabIndex = 14
        '
        'Label118
        '
        Me.Label118.AutoSize = True
        Me.Label118.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label118.Location = New System.Drawing.Point(0, 14)
        Me.Label118.Name = "Label118"
        Me.Label118.Padding = New System.Windows.Forms.Padding(4, 4, 4, 0)
        Me.Label118.Size = New System.Drawing.Size(43, 24)
        Me.Label118.TabIndex = 15
        Me.Label118.Text = "種類"
        '
        'XdwGetAnnotationPanel20
        '
        Me.XdwGetAnnotationPanel20.AutoSize = True
        Me.XdwGetAnnotationPanel20.Controls.Add(Me.XdwGetAnnotationGroupBox12)
        Me.XdwGetAnnotationPanel20.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.XdwGetAnnotationPanel20.Location = New System.Drawing.Point(0, 437)
        Me.XdwGetAnnotationPanel20.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.XdwGetAnnotationPanel20.Name = "XdwGetAnnotationPanel20"
        ' The 13-pixel right padding narrows the Top-docked group box to 645 − 13 = 632.
        Me.XdwGetAnnotationPanel20.Padding = New System.Windows.Forms.Padding(0, 0, 13, 8)
        Me.XdwGetAnnotationPanel20.Size = New System.Drawing.Size(645, 72)
        Me.XdwGetAnnotationPanel20.TabIndex = 16
        '
        'XdwGetAnnotationGroupBox12
        '
        Me.XdwGetAnnotationGroupBox12.Controls.Add(Me.XdwGetAnnotationPanel21)
        ' The group box has no Text. chkXdwGetAnnotationSplitMark is not docked but placed at (7,
        ' 0), so the check box sits where a caption would appear. XdwGetAnnotationPanel21 docks
        ' Top below it at y 17, inside the 4-pixel side padding, 632 − 8 = 624 wide.
        Me.XdwGetAnnotationGroupBox12.Controls.Add(Me.chkXdwGetAnnotationSplitMark)
        Me.XdwGetAnnotationGroupBox12.Dock = System.Windows.Forms.DockStyle.Top
        Me.XdwGetAnnotationGroupBox12.Location = New System.Drawing.Point(0, 0)
        Me.XdwGetAnnotationGroupBox12.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.XdwGetAnnotationGroupBox12.Name = "XdwGetAnnotationGroupBox12"
        Me.XdwGetAnnotationGroupBox12.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        ' 64 high: 17 down to Panel21, 33 for Panel21, and 14 left for the 5-pixel bottom padding
        ' and the lower border.
        Me.XdwGetAnnotationGroupBox12.Size = New System.Drawing.Size(632, 64)
        Me.XdwGetAnnotationGroupBox12.TabIndex = 12
        Me.XdwGetAnnotationGroupBox12.TabStop = False
        '
        'XdwGetAnnotationPanel21
        '
        Me.XdwGetAnnotationPanel21.Controls.Add(Me.txtXdwGetAnnotationSplitData)
        Me.XdwGetAnnotationPanel21.Controls.Add(Me.XdwGetAnnotationLabel30)
        Me.XdwGetAnnotationPanel21.Dock = System.Windows.Forms.DockStyle.Top
        Me.XdwGetAnnotationPanel21.Location = New System.Drawing.Point(4, 17)
        Me.XdwGetAnnotationPanel21.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.XdwGetAnnotationPanel21.Name = "XdwGetAnnotationPanel21"
        Me.XdwGetAnnotationPanel21.Padding = New System.Windows.Forms.Padding(0, 0, 6, 0)
        Me.XdwGetAnnotationPanel21.Size = New System.Drawing.Size(624, 33)
        Me.XdwGetAnnotationPanel21.TabIndex = 6
        '
        'txtXdwGetAnnotationSplitData
        '
        Me.txtXdwGetAnnotationSplitData.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtXdwGetAnnotationSplitData.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtXdwGetAnnotationSplitData.Location = New System.Drawing.Point(88, 0)
        Me.txtXdwGetAnnotationSplitData.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtXdwGetAnnotationSplitData.Name = "txtXdwGetAnnotationSplitData"
        Me.txtXdwGetAnnotationSplitData.Size = New System.Drawing.Size(530, 27)
        Me.txtXdwGetAnnotationSplitData.TabIndex = 5
        '
        'XdwGetAnnotationLabel30
        '
        Me.XdwGetAnnotationLabel30.Dock = System.Windows.Forms.DockStyle.Left
        Me.XdwGetAnnotationLabel30.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.XdwGetAnnotationLabel30.Location = New System.Drawing.Point(0, 0)
        Me.XdwGetAnnotationLabel30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.XdwGetAnnotationLabel30.Name = "XdwGetAnnotationLabel30"
        Me.XdwGetAnnotationLabel30.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.XdwGetAnnotationLabel30.Size = New System.Drawing.Size(88, 33)
        Me.XdwGetAnnotationLabel30.TabIndex = 6
        Me.XdwGetAnnotationLabel30.Text = "分割データ"
        '
        'chkXdwGetAnnotationSplitMark
        '
        Me.chkXdwGetAnnotationSplitMark.AutoSize = True
        Me.chkXdwGetAnnotationSplitMark.BackColor = System.Drawing.SystemColors.Control
        Me.chkXdwGetAnnotationSplitMark.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkXdwGetAnnotationSplitMark.Location = New System.Drawing.Point(7, 0)
        Me.chkXdwGetAnnotationSplitMark.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkXdwGetAnnotationSplitMark.Name = "chkXdwGetAnnotationSplitMark"
        Me.chkXdwGetAnnotationSplitMark.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkXdwGetAnnotationSplitMark.Size = New System.Drawing.Size(139, 22)
        Me.chkXdwGetAnnotationSplitMark.TabIndex = 5
        Me.chkXdwGetAnnotationSplitMark.Text = "分割マークをつける"
        Me.chkXdwGetAnnotationSplitMark.UseVisualStyleBackColor = False
        '
        'Panel139
        '
        Me.Panel139.Controls.Add(Me.txtXdwGetAnnotationPage)
        Me.Panel139.Controls.Add(Me.Label113)
        Me.Panel139.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel139.Location = New System.Drawing.Point(0, 63)
        Me.Panel139.Name = "Panel139"
        Me.Panel139.Padding = New System.Windows.Forms.Padding(0, 5, 10, 5)
        Me.Panel139.Size = New System.Drawing.Size(645, 38)
        Me.Panel139.TabIndex = 13
        '
        'txtXdwGetAnnotationPage
        '
        Me.txtXdwGetAnnotationPage.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtXdwGetAnnotationPage.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtXdwGetAnnotationPage.Location = New System.Drawing.Point(120, 5)
        Me.txtXdwGetAnnotationPage.Name = "txtXdwGetAnnotationPage"
        Me.txtXdwGetAnnotationPage.Size = New System.Drawing.Size(515, 27)
        Me.txtXdwGetAnnotationPage.TabIndex = 5
        '
        'Label113
        '
        Me.Label113.AutoSize = True
        Me.Label113.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label113.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label113.Location = New System.Drawing.Point(0, 5)
        Me.Label113.Name = "Label113"
        ' The 62-pixel right padding widens the auto-sized label to 120, which pushes the page
        ' text box to x 120 and narrows it to 645 − 10 − 120 = 515. Its left edge then matches the
        ' open-process combo above, which also starts at page x 120 and is 515 wide.
        Me.Label113.Padding = New System.Windows.Forms.Padding(10, 5, 62, 5)
        Me.Label113.Size = New System.Drawing.Size(120, 30)
        Me.Label113.TabIndex = 6
        Me.Label113.Text = "ページ"
        '
        'Panel141
        '
        Me.Panel141.AutoSize = True
        Me.Panel141.Controls.Add(Me.Panel142)
        Me.Panel141.Controls.Add(Me.Label108)
        Me.Panel141.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel141.Location = New System.Drawing.Point(0, 18)
        Me.Panel141.Name = "Panel141"
        Me.Panel141.Size = New System.Drawing.Size(645, 45)
        Me.Panel141.TabIndex = 12
        '
        'Panel142
        '
        Me.Panel142.Controls.Add(Me.cboXdwGetAnnotationOpenReference)
        Me.Panel142.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel142.Location = New System.Drawing.Point(110, 0)
        Me.Panel142.Name = "Panel142"
        ' Padding frames the Fill-docked combo at x 10 and 535 − 20 = 515 wide, so in page
        ' coordinates it starts at 110 + 10 = 120.
        Me.Panel142.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel142.Size = New System.Drawing.Size(535, 45)
        Me.Panel142.TabIndex = 5
        '
        'cboXdwGetAnnotationOpenReference
        '
        Me.cboXdwGetAnnotationOpenReference.Dock = System.Windows.Forms.DockStyle.Fill
        ' Like the other DropDownList combos here, it offers no choices until items are added.
        Me.cboXdwGetAnnotationOpenReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboXdwGetAnnotationOpenReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboXdwGetAnnotationOpenReference.FormattingEnabled = True
        Me.cboXdwGetAnnotationOpenReference.Location = New System.Drawing.Point(10, 10)
        Me.cboXdwGetAnnotationOpenReference.Name = "cboXdwGetAnnotationOpenReference"
        Me.cboXdwGetAnnotationOpenReference.Size = New System.Drawing.Size(515, 28)
        Me.cboXdwGetAnnotationOpenReference.TabIndex = 2
        '
        'Label108
        '
        Me.Label108.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label108.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label108.Location = New System.Drawing.Point(0, 0)
        Me.Label108.Name = "Label108"
        ' The 14-pixel top padding lowers the label text to the combo's line, which begins 10
        ' pixels down inside Panel142.
        Me.Label108.Padding = New System.Windows.Forms.Padding(10, 14, 10, 5)
        Me.Label108.Size = New System.Drawing.Size(110, 45)
        Me.Label108.TabIndex = 4
        Me.Label108.Text = "オープン処理名"
        '
        'Label109
        '
        Me.Label109.BackColor = System.Drawing.Color.Gray
        Me.Label109.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label109.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label109.Location = New System.Drawing.Point(0, 0)
        Me.Label109.Name = "Label109"
        Me.Label109.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        ' 18 pixels high, so every section below it starts at y 18 or lower.
        Me.Label109.Size = New System.Drawing.Size(645, 18)
        Me.Label109.TabIndex = 11
        Me.Label109.Text = "DWアノテーション取得"
        Me.Label109.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelXdwGetAnnotation)
        ' Each container gets ResumeLayout(False), which ends its suspension without an immediate
        ' layout pass. Some containers also get PerformLayout, which forces a layout pass on them
        ' now. Each SuspendLayout at the start has one matching ResumeLayout here; dropping one
        ' would leave that container's layout suspended.
        Me.PanelXdwGetAnnotation.ResumeLayout(False)
        Me.PanelXdwGetAnnotation.PerformLayout()
        Me.Panel146.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.PanelGetXdwAnnotation2.ResumeLayout(False)
        Me.Panel147.ResumeLayout(False)
        Me.XdwAnnoPanel2.ResumeLayout(False)
        Me.XdwAnnoPanel2.PerformLayout()
        Me.XdwAnnoPanelCondition.ResumeLayout(False)
        Me.XdwAnnoPanel1.ResumeLayout(False)
        Me.Panel148.ResumeLayout(False)
        Me.Panel148.PerformLayout()
        Me.Panel149.ResumeLayout(False)
        Me.Panel149.PerformLayout()
        Me.Panel150.ResumeLayout(False)
        Me.Panel150.PerformLayout()
        Me.Panel152.ResumeLayout(False)
        Me.PanelGetXdwAnnotation1.ResumeLayout(False)
        Me.PanelGetXdwAnnotation1.PerformLayout()
        Me.XdwAnnoGroupBox1.ResumeLayout(False)
        Me.XdwAnnoGroupBox1.PerformLayout()
        Me.XdwGetAnnotationPanel20.ResumeLayout(False)
        Me.XdwGetAnnotationGroupBox12.ResumeLayout(False)
        Me.XdwGetAnnotationGroupBox12.PerformLayout()
        Me.XdwGetAnnotationPanel21.ResumeLayout(False)
        Me.XdwGetAnnotationPanel21.PerformLayout()
        Me.Panel139.ResumeLayout(False)
        Me.Panel139.PerformLayout()
        Me.Panel141.ResumeLayout(False)
        Me.Panel142.ResumeLayout(False)
        ' The form's own layout resumes without an immediate pass, so the form next lays itself
        ' out on its next layout event.
        Me.ResumeLayout(False)
    End Sub

End Class
