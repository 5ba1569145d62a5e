' Builds the OCR settings page of the configuration form entirely in code and attaches it to the
' second pane of SplitContainer1. CreatePanelOcr first creates every control, then suspends layout
' on each container, then sets dock, size, padding, font and caption properties and links the
' control tree together, and finally resumes layout. The page stacks a heading strip, an
' open-process selector, a page field, a detection-method group (tag pair or regular expression),
' a split-mark group, a text-extraction switch, and a four-page tab control. The tabs hold the
' general OCR options, two engine-specific option sets and a list editor for OCR rectangles.
' Placement relies almost entirely on docking, so the order of the Controls.Add calls decides
' where each control lands. PanelOcr and SplitContainer1 must already exist before the method
' runs.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only creates and arranges controls. Nothing here fills the combo boxes, reads or writes
    ''' settings, or attaches event handlers. Call it once: a second call would add a fresh set of
    ''' child panels to PanelOcr beside the first set, because PanelOcr itself is reused rather than
    ''' recreated.
    ''' </summary>
    Private Sub CreatePanelOcr()
        ' Every field gets a new instance before any property is touched. The setup steps below
        ' reach across the tree in no fixed order; for example, TabOcr is added to OcrPanel22 well
        ' before TabOcr is configured, and OcrPanel41 is configured at the very end. A field still
        ' Nothing at that point would raise NullReferenceException.
        Me.OcrPanel22 = New System.Windows.Forms.Panel()
        Me.TabOcr = New System.Windows.Forms.TabControl()
        Me.TabOcrMain = New System.Windows.Forms.TabPage()
        Me.OcrPanel4 = New System.Windows.Forms.Panel()
        Me.cboOcrHalfSizeChar = New System.Windows.Forms.ComboBox()
        Me.OcrLabel24 = New System.Windows.Forms.Label()
        Me.OcrPanel14 = New System.Windows.Forms.Panel()
        Me.cboOcrInsertSpaceCharacter = New System.Windows.Forms.ComboBox()
        Me.OcrLabel125 = New System.Windows.Forms.Label()
        Me.cboOcrEngineLevel = New System.Windows.Forms.ComboBox()
        Me.OcrLabel25 = New System.Windows.Forms.Label()
        Me.OcrPanel29 = New System.Windows.Forms.Panel()
        Me.cboOcrColumn = New System.Windows.Forms.ComboBox()
        Me.OcrLabel18 = New System.Windows.Forms.Label()
        Me.cboOcrForm = New System.Windows.Forms.ComboBox()
        Me.OcrLabel16 = New System.Windows.Forms.Label()
        Me.OcrPanel27 = New System.Windows.Forms.Panel()
        Me.cboOcrNoiseReduction = New System.Windows.Forms.ComboBox()
        Me.OcrLabel9 = New System.Windows.Forms.Label()
        Me.cboOcrAutoDeskew = New System.Windows.Forms.ComboBox()
        Me.OcrLabel38 = New System.Windows.Forms.Label()
        Me.TabOCRv9 = New System.Windows.Forms.TabPage()
        Me.OcrPanel34 = New System.Windows.Forms.Panel()
        Me.cboOcrPriorityV9 = New System.Windows.Forms.ComboBox()
        Me.OcrLabel27 = New System.Windows.Forms.Label()
        Me.OcrPanel37 = New System.Windows.Forms.Panel()
        Me.OcrPanel40 = New System.Windows.Forms.Panel()
        Me.chkOcrLanguagesV9Tagalog = New System.Windows.Forms.CheckBox()
        Me.chkOcrLanguagesV9Malay = New System.Windows.Forms.CheckBox()
        Me.OcrPanel39 = New System.Windows.Forms.Panel()
        Me.chkOcrLanguagesV9Indonesian = New System.Windows.Forms.CheckBox()
        Me.chkOcrLanguagesV9Vietnamese = New System.Windows.Forms.CheckBox()
        Me.chkOcrLanguagesV9Korean = New System.Windows.Forms.CheckBox()
        Me.chkOcrLanguagesV9Thai = New System.Windows.Forms.CheckBox()
        Me.OcrPanel38 = New System.Windows.Forms.Panel()
        Me.chkOcrLanguagesV9TraditionalChinese = New System.Windows.Forms.CheckBox()
        Me.chkOcrLanguagesV9SimplifiedChinese = New System.Windows.Forms.CheckBox()
        Me.chkOcrLanguagesV9English = New System.Windows.Forms.CheckBox()
        Me.chkOcrLanguagesV9Japanese = New System.Windows.Forms.CheckBox()
        Me.OcrLabel28 = New System.Windows.Forms.Label()
        Me.TabOCRv7 = New System.Windows.Forms.TabPage()
        Me.OcrPanel33 = New System.Windows.Forms.Panel()
        Me.cboOcrPriorityV7 = New System.Windows.Forms.ComboBox()
        Me.OcrLabel7 = New System.Windows.Forms.Label()
        Me.cboOcrLanguageV7 = New System.Windows.Forms.ComboBox()
        Me.OcrLabel17 = New System.Windows.Forms.Label()
        Me.TabOcrArea = New System.Windows.Forms.TabPage()
        Me.OcrPanel30 = New System.Windows.Forms.Panel()
        Me.OcrGroupBox6 = New System.Windows.Forms.GroupBox()
        Me.livOcrAreaRectsList = New System.Windows.Forms.ListView()
        Me.OcrPanel31 = New System.Windows.Forms.Panel()
        Me.OcrPanel16 = New System.Windows.Forms.Panel()
        Me.txtOcrAreaRectsHeight = New System.Windows.Forms.TextBox()
        Me.OcrLabel21 = New System.Windows.Forms.Label()
        Me.txtOcrAreaRectsWidth = New System.Windows.Forms.TextBox()
        Me.OcrLabel22 = New System.Windows.Forms.Label()
        Me.OcrPanel15 = New System.Windows.Forms.Panel()
        Me.txtOcrAreaRectsY = New System.Windows.Forms.TextBox()
        Me.OcrLabel23 = New System.Windows.Forms.Label()
        Me.txtOcrAreaRectsX = New System.Windows.Forms.TextBox()
        Me.OcrLabel20 = New System.Windows.Forms.Label()
        Me.OcrPanel32 = New System.Windows.Forms.Panel()
        Me.btnOcrAreaRectsDown = New System.Windows.Forms.Button()
        Me.btnOcrAreaRectsUp = New System.Windows.Forms.Button()
        Me.btnOcrAreaRectsDelete = New System.Windows.Forms.Button()
        Me.btnOcrAreaRectsAdd = New System.Windows.Forms.Button()
        Me.OcrPanel12 = New System.Windows.Forms.Panel()
        Me.chkOcrTextExtraction = New System.Windows.Forms.CheckBox()
        Me.OcrPanel20 = New System.Windows.Forms.Panel()
        Me.OcrGroupBox12 = New System.Windows.Forms.GroupBox()
        Me.OcrPanel21 = New System.Windows.Forms.Panel()
        Me.txtOcrSplitData = New System.Windows.Forms.TextBox()
        Me.OcrLabel30 = New System.Windows.Forms.Label()
        Me.chkOcrSplitMark = New System.Windows.Forms.CheckBox()
        Me.OcrPanel7 = New System.Windows.Forms.Panel()
        Me.OcrGroupBox1 = New System.Windows.Forms.GroupBox()
        Me.OcrPanel8 = New System.Windows.Forms.Panel()
        Me.OcrPanel13 = New System.Windows.Forms.Panel()
        Me.txtOcrRegexp = New System.Windows.Forms.TextBox()
        Me.chkOcrGlobalMatch = New System.Windows.Forms.CheckBox()
        Me.OcrLabel4 = New System.Windows.Forms.Label()
        Me.OcrPanel10 = New System.Windows.Forms.Panel()
        Me.OcrLabel5 = New System.Windows.Forms.Label()
        Me.txtOcrEndTag = New System.Windows.Forms.TextBox()
        Me.OcrLabel8 = New System.Windows.Forms.Label()
        Me.txtOcrStartTag = New System.Windows.Forms.TextBox()
        Me.OcrPanel9 = New System.Windows.Forms.Panel()
        Me.rdoOcrRegexp = New System.Windows.Forms.RadioButton()
        Me.rdoOcrTag = New System.Windows.Forms.RadioButton()
        Me.OcrPanel3 = New System.Windows.Forms.Panel()
        Me.txtOcrPage = New System.Windows.Forms.TextBox()
        Me.OcrLabel3 = New System.Windows.Forms.Label()
        Me.OcrPanel2 = New System.Windows.Forms.Panel()
        Me.OcrPanel11 = New System.Windows.Forms.Panel()
        Me.cboOcrOpenReference = New System.Windows.Forms.ComboBox()
        Me.OcrLabel2 = New System.Windows.Forms.Label()
        Me.OcrLabel1 = New System.Windows.Forms.Label()
        Me.OcrPanel41 = New System.Windows.Forms.Panel()
        Me.cboOcrLanguageMixedRateV7 = New System.Windows.Forms.ComboBox()
        Me.OcrLabel39 = New System.Windows.Forms.Label()
        ' PanelOcr is not created here, so it must already be instantiated when this line runs.
        ' Each container that receives children has its layout suspended, so the many property
        ' changes below cause no intermediate layout passes. Every SuspendLayout in this list is
        ' paired with a ResumeLayout near the end of the method; adding a container means adding
        ' both calls, or its layout stays suspended.
        Me.PanelOcr.SuspendLayout()
        Me.OcrPanel22.SuspendLayout()
        Me.TabOcr.SuspendLayout()
        Me.TabOcrMain.SuspendLayout()
        Me.OcrPanel4.SuspendLayout()
        Me.OcrPanel14.SuspendLayout()
        Me.OcrPanel29.SuspendLayout()
        Me.OcrPanel27.SuspendLayout()
        Me.TabOCRv9.SuspendLayout()
        Me.OcrPanel34.SuspendLayout()
        Me.OcrPanel37.SuspendLayout()
        Me.OcrPanel40.SuspendLayout()
        Me.OcrPanel39.SuspendLayout()
        Me.OcrPanel38.SuspendLayout()
        Me.TabOCRv7.SuspendLayout()
        Me.OcrPanel33.SuspendLayout()
        Me.TabOcrArea.SuspendLayout()
        Me.OcrPanel30.SuspendLayout()
        Me.OcrGroupBox6.SuspendLayout()
        Me.OcrPanel31.SuspendLayout()
        Me.OcrPanel16.SuspendLayout()
        Me.OcrPanel15.SuspendLayout()
        Me.OcrPanel32.SuspendLayout()
        Me.OcrPanel12.SuspendLayout()
        Me.OcrPanel20.SuspendLayout()
        Me.OcrGroupBox12.SuspendLayout()
        Me.OcrPanel21.SuspendLayout()
        Me.OcrPanel7.SuspendLayout()
        Me.OcrGroupBox1.SuspendLayout()
        Me.OcrPanel8.SuspendLayout()
        Me.OcrPanel13.SuspendLayout()
        Me.OcrPanel10.SuspendLayout()
        Me.OcrPanel9.SuspendLayout()
        Me.OcrPanel3.SuspendLayout()
        Me.OcrPanel2.SuspendLayout()
        Me.OcrPanel11.SuspendLayout()
        Me.OcrPanel41.SuspendLayout()
        ' The form itself is suspended as well, paired with Me.ResumeLayout(False) as the final
        ' statement of the method.
        Me.SuspendLayout()
        'PanelOcr
        Me.PanelOcr.Controls.Add(Me.OcrPanel22)
        Me.PanelOcr.Controls.Add(Me.OcrPanel12)
        Me.PanelOcr.Controls.Add(Me.OcrPanel20)
        Me.PanelOcr.Controls.Add(Me.OcrPanel7)
        Me.PanelOcr.Controls.Add(Me.OcrPanel3)
        Me.PanelOcr.Controls.Add(Me.OcrPanel2)
        Me.PanelOcr.Controls.Add(Me.OcrLabel1)
        ' PanelOcr is not docked, so this Location and the 779x530 Size are final. Every child
        ' width below derives from them; the Location and Size stored on docked children are only
        ' starting values that the docking pass recomputes.
        Me.PanelOcr.Location = New System.Drawing.Point(13, 25)
        Me.PanelOcr.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelOcr.Name = "PanelOcr"
        Me.PanelOcr.Size = New System.Drawing.Size(779, 530)
        Me.PanelOcr.TabIndex = 36
        'OcrPanel22
        Me.OcrPanel22.Controls.Add(Me.TabOcr)
        ' Fill makes this panel absorb whatever height the Top-docked rows leave, which is 261 at
        ' the current sizes. Its right padding of 13 narrows TabOcr to 779-13=766, the same width
        ' as the two group boxes above, which sit in panels with the same right padding.
        Me.OcrPanel22.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OcrPanel22.Location = New System.Drawing.Point(0, 269)
        Me.OcrPanel22.Name = "OcrPanel22"
        Me.OcrPanel22.Padding = New System.Windows.Forms.Padding(0, 0, 13, 0)
        Me.OcrPanel22.Size = New System.Drawing.Size(779, 261)
        Me.OcrPanel22.TabIndex = 16
        'TabOcr
        Me.TabOcr.Controls.Add(Me.TabOcrMain)
        Me.TabOcr.Controls.Add(Me.TabOCRv9)
        Me.TabOcr.Controls.Add(Me.TabOCRv7)
        Me.TabOcr.Controls.Add(Me.TabOcrArea)
        Me.TabOcr.Dock = System.Windows.Forms.DockStyle.Fill
        ' Font is ambient. The tab pages, and any descendant without its own Font such as the v9
        ' language check boxes, inherit this 9.75-point face. Most controls below set the same
        ' font again explicitly.
        Me.TabOcr.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabOcr.Location = New System.Drawing.Point(0, 0)
        Me.TabOcr.Name = "TabOcr"
        ' Index 0 makes the general options page the one shown first.
        Me.TabOcr.SelectedIndex = 0
        Me.TabOcr.Size = New System.Drawing.Size(766, 261)
        Me.TabOcr.TabIndex = 15
        'TabOcrMain
        Me.TabOcrMain.Controls.Add(Me.OcrPanel4)
        Me.TabOcrMain.Controls.Add(Me.OcrPanel14)
        Me.TabOcrMain.Controls.Add(Me.OcrPanel29)
        Me.TabOcrMain.Controls.Add(Me.OcrPanel27)
        ' The page bounds follow from the tab control's 766x261 size minus the tab strip and
        ' borders: 766-8=758 wide and 261-29-4=228 high. The tab control sets these itself when it
        ' lays out its pages.
        Me.TabOcrMain.Location = New System.Drawing.Point(4, 29)
        Me.TabOcrMain.Name = "TabOcrMain"
        Me.TabOcrMain.Padding = New System.Windows.Forms.Padding(3)
        Me.TabOcrMain.Size = New System.Drawing.Size(758, 228)
        Me.TabOcrMain.TabIndex = 0
        Me.TabOcrMain.Text = "OCRオプション"
        Me.TabOcrMain.UseVisualStyleBackColor = True
        'OcrPanel4
        Me.OcrPanel4.Controls.Add(Me.cboOcrHalfSizeChar)
        Me.OcrPanel4.Controls.Add(Me.OcrLabel24)
        Me.OcrPanel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel4.Location = New System.Drawing.Point(3, 116)
        Me.OcrPanel4.Name = "OcrPanel4"
        ' Padding of 5 above and below a 28-pixel combo gives the 38-pixel row height. The right
        ' padding of 10 keeps the controls off the page edge.
        Me.OcrPanel4.Padding = New System.Windows.Forms.Padding(0, 5, 10, 5)
        Me.OcrPanel4.Size = New System.Drawing.Size(752, 38)
        Me.OcrPanel4.TabIndex = 9
        'cboOcrHalfSizeChar
        Me.cboOcrHalfSizeChar.Dock = System.Windows.Forms.DockStyle.Left
        ' DropDownList lets the user pick only items already in the list and not type free text.
        ' No items are added in this method, so SelectedIndex stays -1 until the combo is filled
        ' and a value is chosen.
        Me.cboOcrHalfSizeChar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOcrHalfSizeChar.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboOcrHalfSizeChar.FormattingEnabled = True
        Me.cboOcrHalfSizeChar.Location = New System.Drawing.Point(109, 5)
        Me.cboOcrHalfSizeChar.Name = "cboOcrHalfSizeChar"
        Me.cboOcrHalfSizeChar.Size = New System.Drawing.Size(66, 28)
        Me.cboOcrHalfSizeChar.TabIndex = 16
        'OcrLabel24
        Me.OcrLabel24.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel24.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel24.Location = New System.Drawing.Point(0, 5)
        Me.OcrLabel24.Name = "OcrLabel24"
        Me.OcrLabel24.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.OcrLabel24.Size = New System.Drawing.Size(109, 28)
        Me.OcrLabel24.TabIndex = 10
        Me.OcrLabel24.Text = "半角変換"
        'OcrPanel14
        Me.OcrPanel14.Controls.Add(Me.cboOcrInsertSpaceCharacter)
        Me.OcrPanel14.Controls.Add(Me.OcrLabel125)
        Me.OcrPanel14.Controls.Add(Me.cboOcrEngineLevel)
        Me.OcrPanel14.Controls.Add(Me.OcrLabel25)
        Me.OcrPanel14.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel14.Location = New System.Drawing.Point(3, 78)
        Me.OcrPanel14.Name = "OcrPanel14"
        Me.OcrPanel14.Padding = New System.Windows.Forms.Padding(0, 5, 10, 5)
        Me.OcrPanel14.Size = New System.Drawing.Size(752, 38)
        Me.OcrPanel14.TabIndex = 8
        'cboOcrInsertSpaceCharacter
        Me.cboOcrInsertSpaceCharacter.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboOcrInsertSpaceCharacter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOcrInsertSpaceCharacter.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboOcrInsertSpaceCharacter.FormattingEnabled = True
        Me.cboOcrInsertSpaceCharacter.Location = New System.Drawing.Point(321, 5)
        Me.cboOcrInsertSpaceCharacter.Name = "cboOcrInsertSpaceCharacter"
        Me.cboOcrInsertSpaceCharacter.Size = New System.Drawing.Size(66, 28)
        Me.cboOcrInsertSpaceCharacter.TabIndex = 15
        'OcrLabel125
        Me.OcrLabel125.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel125.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel125.Location = New System.Drawing.Point(207, 5)
        Me.OcrLabel125.Name = "OcrLabel125"
        ' A left padding of 20 places the caption text at 207+20=227, leaving a gap after the
        ' first combo. The second-column labels in the other rows use the same 20, so their text
        ' lines up with this one.
        Me.OcrLabel125.Padding = New System.Windows.Forms.Padding(20, 4, 1, 0)
        Me.OcrLabel125.Size = New System.Drawing.Size(114, 28)
        Me.OcrLabel125.TabIndex = 14
        Me.OcrLabel125.Text = "スペース挿入"
        'cboOcrEngineLevel
        Me.cboOcrEngineLevel.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboOcrEngineLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOcrEngineLevel.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboOcrEngineLevel.FormattingEnabled = True
        Me.cboOcrEngineLevel.Location = New System.Drawing.Point(109, 5)
        Me.cboOcrEngineLevel.Name = "cboOcrEngineLevel"
        Me.cboOcrEngineLevel.Size = New System.Drawing.Size(98, 28)
        ' The Tab key visits controls by ascending TabIndex: 12 for this combo, 15 for the
        ' space-insertion combo. Focus therefore moves left to right even though the Add order
        ' runs right to left. Labels do not take focus.
        Me.cboOcrEngineLevel.TabIndex = 12
        'OcrLabel25
        Me.OcrLabel25.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel25.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel25.Location = New System.Drawing.Point(0, 5)
        Me.OcrLabel25.Name = "OcrLabel25"
        Me.OcrLabel25.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.OcrLabel25.Size = New System.Drawing.Size(109, 28)
        Me.OcrLabel25.TabIndex = 13
        Me.OcrLabel25.Text = "認識精度レベル"
        'OcrPanel29
        Me.OcrPanel29.Controls.Add(Me.cboOcrColumn)
        Me.OcrPanel29.Controls.Add(Me.OcrLabel18)
        Me.OcrPanel29.Controls.Add(Me.cboOcrForm)
        Me.OcrPanel29.Controls.Add(Me.OcrLabel16)
        Me.OcrPanel29.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel29.Location = New System.Drawing.Point(3, 40)
        Me.OcrPanel29.Name = "OcrPanel29"
        Me.OcrPanel29.Padding = New System.Windows.Forms.Padding(0, 5, 10, 5)
        Me.OcrPanel29.Size = New System.Drawing.Size(752, 38)
        Me.OcrPanel29.TabIndex = 7
        'cboOcrColumn
        Me.cboOcrColumn.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboOcrColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOcrColumn.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboOcrColumn.FormattingEnabled = True
        Me.cboOcrColumn.Location = New System.Drawing.Point(321, 5)
        Me.cboOcrColumn.Name = "cboOcrColumn"
        Me.cboOcrColumn.Size = New System.Drawing.Size(98, 28)
        Me.cboOcrColumn.TabIndex = 10
        'OcrLabel18
        Me.OcrLabel18.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel18.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel18.Location = New System.Drawing.Point(207, 5)
        Me.OcrLabel18.Name = "OcrLabel18"
        Me.OcrLabel18.Padding = New System.Windows.Forms.Padding(20, 4, 0, 0)
        Me.OcrLabel18.Size = New System.Drawing.Size(114, 28)
        Me.OcrLabel18.TabIndex = 9
        Me.OcrLabel18.Text = "段組指定"
        'cboOcrForm
        Me.cboOcrForm.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboOcrForm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOcrForm.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboOcrForm.FormattingEnabled = True
        Me.cboOcrForm.Location = New System.Drawing.Point(109, 5)
        Me.cboOcrForm.Name = "cboOcrForm"
        Me.cboOcrForm.Size = New System.Drawing.Size(98, 28)
        Me.cboOcrForm.TabIndex = 8
        'OcrLabel16
        Me.OcrLabel16.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel16.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel16.Location = New System.Drawing.Point(0, 5)
        Me.OcrLabel16.Name = "OcrLabel16"
        Me.OcrLabel16.Padding = New System.Windows.Forms.Padding(0, 4, 1, 0)
        Me.OcrLabel16.Size = New System.Drawing.Size(109, 28)
        Me.OcrLabel16.TabIndex = 6
        Me.OcrLabel16.Text = "レイアウト構成"
        'OcrPanel27
        Me.OcrPanel27.Controls.Add(Me.cboOcrNoiseReduction)
        Me.OcrPanel27.Controls.Add(Me.OcrLabel9)
        Me.OcrPanel27.Controls.Add(Me.cboOcrAutoDeskew)
        Me.OcrPanel27.Controls.Add(Me.OcrLabel38)
        Me.OcrPanel27.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel27.Location = New System.Drawing.Point(3, 3)
        Me.OcrPanel27.Name = "OcrPanel27"
        Me.OcrPanel27.Padding = New System.Windows.Forms.Padding(0, 5, 10, 5)
        Me.OcrPanel27.Size = New System.Drawing.Size(752, 37)
        ' Row TabIndex values 6, 7, 8 and 9 belong to OcrPanel27, 29, 14 and 4, which matches
        ' their top-to-bottom order on screen. Tab therefore walks down the page row by row.
        Me.OcrPanel27.TabIndex = 6
        'cboOcrNoiseReduction
        Me.cboOcrNoiseReduction.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboOcrNoiseReduction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOcrNoiseReduction.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboOcrNoiseReduction.FormattingEnabled = True
        Me.cboOcrNoiseReduction.Location = New System.Drawing.Point(321, 5)
        Me.cboOcrNoiseReduction.Name = "cboOcrNoiseReduction"
        Me.cboOcrNoiseReduction.Size = New System.Drawing.Size(64, 28)
        Me.cboOcrNoiseReduction.TabIndex = 12
        'OcrLabel9
        Me.OcrLabel9.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel9.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel9.Location = New System.Drawing.Point(173, 5)
        Me.OcrLabel9.Name = "OcrLabel9"
        Me.OcrLabel9.Padding = New System.Windows.Forms.Padding(54, 4, 0, 0)
        Me.OcrLabel9.Size = New System.Drawing.Size(148, 27)
        Me.OcrLabel9.TabIndex = 11
        Me.OcrLabel9.Text = "ノイズ除去"
        'cboOcrAutoDeskew
        Me.cboOcrAutoDeskew.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboOcrAutoDeskew.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOcrAutoDeskew.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboOcrAutoDeskew.FormattingEnabled = True
        Me.cboOcrAutoDeskew.Location = New System.Drawing.Point(109, 5)
        Me.cboOcrAutoDeskew.Name = "cboOcrAutoDeskew"
        Me.cboOcrAutoDeskew.Size = New System.Drawing.Size(64, 28)
        Me.cboOcrAutoDeskew.TabIndex = 10
        'OcrLabel38
        Me.OcrLabel38.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel38.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel38.Location = New System.Drawing.Point(0, 5)
        Me.OcrLabel38.Name = "OcrLabel38"
        Me.OcrLabel38.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.OcrLabel38.Size = New System.Drawing.Size(109, 27)
        Me.OcrLabel38.TabIndex = 7
        Me.OcrLabel38.Text = "傾き補正"
        'TabOCRv9
        Me.TabOCRv9.Controls.Add(Me.OcrPanel34)
        Me.TabOCRv9.Controls.Add(Me.OcrPanel37)
        Me.TabOCRv9.Location = New System.Drawing.Point(4, 29)
        Me.TabOCRv9.Name = "TabOCRv9"
        Me.TabOCRv9.Padding = New System.Windows.Forms.Padding(3)
        Me.TabOCRv9.Size = New System.Drawing.Size(758, 228)
        Me.TabOCRv9.TabIndex = 2
        Me.TabOCRv9.Text = "OCRオプション(v9)"
        Me.TabOCRv9.UseVisualStyleBackColor = True
        'OcrPanel34
        Me.OcrPanel34.Controls.Add(Me.cboOcrPriorityV9)
        Me.OcrPanel34.Controls.Add(Me.OcrLabel27)
        Me.OcrPanel34.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel34.Location = New System.Drawing.Point(3, 116)
        Me.OcrPanel34.Name = "OcrPanel34"
        Me.OcrPanel34.Padding = New System.Windows.Forms.Padding(0, 5, 10, 5)
        Me.OcrPanel34.Size = New System.Drawing.Size(752, 37)
        Me.OcrPanel34.TabIndex = 15
        'cboOcrPriorityV9
        Me.cboOcrPriorityV9.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboOcrPriorityV9.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOcrPriorityV9.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboOcrPriorityV9.FormattingEnabled = True
        Me.cboOcrPriorityV9.Location = New System.Drawing.Point(113, 5)
        Me.cboOcrPriorityV9.Name = "cboOcrPriorityV9"
        Me.cboOcrPriorityV9.Size = New System.Drawing.Size(121, 28)
        Me.cboOcrPriorityV9.TabIndex = 13
        'OcrLabel27
        Me.OcrLabel27.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel27.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel27.Location = New System.Drawing.Point(0, 5)
        Me.OcrLabel27.Name = "OcrLabel27"
        Me.OcrLabel27.Padding = New System.Windows.Forms.Padding(0, 4, 1, 0)
        Me.OcrLabel27.Size = New System.Drawing.Size(113, 27)
        Me.OcrLabel27.TabIndex = 12
        Me.OcrLabel27.Text = "カラー前処理"
        'OcrPanel37
        Me.OcrPanel37.Controls.Add(Me.OcrPanel40)
        Me.OcrPanel37.Controls.Add(Me.OcrPanel39)
        Me.OcrPanel37.Controls.Add(Me.OcrPanel38)
        Me.OcrPanel37.Controls.Add(Me.OcrLabel28)
        Me.OcrPanel37.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel37.Location = New System.Drawing.Point(3, 3)
        Me.OcrPanel37.Name = "OcrPanel37"
        Me.OcrPanel37.Padding = New System.Windows.Forms.Padding(0, 5, 10, 5)
        Me.OcrPanel37.Size = New System.Drawing.Size(752, 113)
        Me.OcrPanel37.TabIndex = 14
        'OcrPanel40
        Me.OcrPanel40.Controls.Add(Me.chkOcrLanguagesV9Tagalog)
        Me.OcrPanel40.Controls.Add(Me.chkOcrLanguagesV9Malay)
        Me.OcrPanel40.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrPanel40.Location = New System.Drawing.Point(287, 5)
        Me.OcrPanel40.Name = "OcrPanel40"
        Me.OcrPanel40.Size = New System.Drawing.Size(112, 103)
        Me.OcrPanel40.TabIndex = 14
        'chkOcrLanguagesV9Tagalog
        Me.chkOcrLanguagesV9Tagalog.AutoSize = True
        Me.chkOcrLanguagesV9Tagalog.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkOcrLanguagesV9Tagalog.Location = New System.Drawing.Point(0, 26)
        Me.chkOcrLanguagesV9Tagalog.Name = "chkOcrLanguagesV9Tagalog"
        ' The 10-pixel left padding indents each box from its column edge. Top docking stretches
        ' the check box to the full column width while AutoSize decides only its height.
        Me.chkOcrLanguagesV9Tagalog.Padding = New System.Windows.Forms.Padding(10, 2, 0, 0)
        Me.chkOcrLanguagesV9Tagalog.Size = New System.Drawing.Size(112, 26)
        Me.chkOcrLanguagesV9Tagalog.TabIndex = 23
        Me.chkOcrLanguagesV9Tagalog.Text = "タガログ語"
        Me.chkOcrLanguagesV9Tagalog.UseVisualStyleBackColor = True
        'chkOcrLanguagesV9Malay
        Me.chkOcrLanguagesV9Malay.AutoSize = True
        Me.chkOcrLanguagesV9Malay.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkOcrLanguagesV9Malay.Location = New System.Drawing.Point(0, 0)
        Me.chkOcrLanguagesV9Malay.Name = "chkOcrLanguagesV9Malay"
        Me.chkOcrLanguagesV9Malay.Padding = New System.Windows.Forms.Padding(10, 2, 0, 0)
        Me.chkOcrLanguagesV9Malay.Size = New System.Drawing.Size(112, 26)
        Me.chkOcrLanguagesV9Malay.TabIndex = 22
        Me.chkOcrLanguagesV9Malay.Text = "マレー語"
        Me.chkOcrLanguagesV9Malay.UseVisualStyleBackColor = True
        'OcrPanel39
        Me.OcrPanel39.Controls.Add(Me.chkOcrLanguagesV9Indonesian)
        Me.OcrPanel39.Controls.Add(Me.chkOcrLanguagesV9Vietnamese)
        Me.OcrPanel39.Controls.Add(Me.chkOcrLanguagesV9Korean)
        Me.OcrPanel39.Controls.Add(Me.chkOcrLanguagesV9Thai)
        Me.OcrPanel39.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrPanel39.Location = New System.Drawing.Point(152, 5)
        Me.OcrPanel39.Name = "OcrPanel39"
        Me.OcrPanel39.Size = New System.Drawing.Size(135, 103)
        Me.OcrPanel39.TabIndex = 13
        'chkOcrLanguagesV9Indonesian
        Me.chkOcrLanguagesV9Indonesian.AutoSize = True
        Me.chkOcrLanguagesV9Indonesian.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkOcrLanguagesV9Indonesian.Location = New System.Drawing.Point(0, 78)
        Me.chkOcrLanguagesV9Indonesian.Name = "chkOcrLanguagesV9Indonesian"
        Me.chkOcrLanguagesV9Indonesian.Padding = New System.Windows.Forms.Padding(10, 2, 0, 0)
        Me.chkOcrLanguagesV9Indonesian.Size = New System.Drawing.Size(135, 26)
        Me.chkOcrLanguagesV9Indonesian.TabIndex = 21
        Me.chkOcrLanguagesV9Indonesian.Text = "インドネシア語"
        Me.chkOcrLanguagesV9Indonesian.UseVisualStyleBackColor = True
        'chkOcrLanguagesV9Vietnamese
        Me.chkOcrLanguagesV9Vietnamese.AutoSize = True
        Me.chkOcrLanguagesV9Vietnamese.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkOcrLanguagesV9Vietnamese.Location = New System.Drawing.Point(0, 52)
        Me.chkOcrLanguagesV9Vietnamese.Name = "chkOcrLanguagesV9Vietnamese"
        Me.chkOcrLanguagesV9Vietnamese.Padding = New System.Windows.Forms.Padding(10, 2, 0, 0)
        Me.chkOcrLanguagesV9Vietnamese.Size = New System.Drawing.Size(135, 26)
        Me.chkOcrLanguagesV9Vietnamese.TabIndex = 20
        Me.chkOcrLanguagesV9Vietnamese.Text = "ベトナム語"
        Me.chkOcrLanguagesV9Vietnamese.UseVisualStyleBackColor = True
        'chkOcrLanguagesV9Korean
        Me.chkOcrLanguagesV9Korean.AutoSize = True
        Me.chkOcrLanguagesV9Korean.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkOcrLanguagesV9Korean.Location = New System.Drawing.Point(0, 26)
        Me.chkOcrLanguagesV9Korean.Name = "chkOcrLanguagesV9Korean"
        Me.chkOcrLanguagesV9Korean.Padding = New System.Windows.Forms.Padding(10, 2, 0, 0)
        Me.chkOcrLanguagesV9Korean.Size = New System.Drawing.Size(135, 26)
        Me.chkOcrLanguagesV9Korean.TabIndex = 19
        Me.chkOcrLanguagesV9Korean.Text = "韓国語"
        Me.chkOcrLanguagesV9Korean.UseVisualStyleBackColor = True
        'chkOcrLanguagesV9Thai
        Me.chkOcrLanguagesV9Thai.AutoSize = True
        Me.chkOcrLanguagesV9Thai.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkOcrLanguagesV9Thai.Location = New System.Drawing.Point(0, 0)
        Me.chkOcrLanguagesV9Thai.Name = "chkOcrLanguagesV9Thai"
        Me.chkOcrLanguagesV9Thai.Padding = New System.Windows.Forms.Padding(10, 2, 0, 0)
        Me.chkOcrLanguagesV9Thai.Size = New System.Drawing.Size(135, 26)
        Me.chkOcrLanguagesV9Thai.TabIndex = 18
        Me.chkOcrLanguagesV9Thai.Text = "タイ語"
        Me.chkOcrLanguagesV9Thai.UseVisualStyleBackColor = True
        'OcrPanel38
        Me.OcrPanel38.Controls.Add(Me.chkOcrLanguagesV9TraditionalChinese)
        Me.OcrPanel38.Controls.Add(Me.chkOcrLanguagesV9SimplifiedChinese)
        Me.OcrPanel38.Controls.Add(Me.chkOcrLanguagesV9English)
        Me.OcrPanel38.Controls.Add(Me.chkOcrLanguagesV9Japanese)
        Me.OcrPanel38.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrPanel38.Location = New System.Drawing.Point(40, 5)
        Me.OcrPanel38.Name = "OcrPanel38"
        Me.OcrPanel38.Size = New System.Drawing.Size(112, 103)
        Me.OcrPanel38.TabIndex = 12
        'chkOcrLanguagesV9TraditionalChinese
        Me.chkOcrLanguagesV9TraditionalChinese.AutoSize = True
        Me.chkOcrLanguagesV9TraditionalChinese.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkOcrLanguagesV9TraditionalChinese.Location = New System.Drawing.Point(0, 78)
        Me.chkOcrLanguagesV9TraditionalChinese.Name = "chkOcrLanguagesV9TraditionalChinese"
        Me.chkOcrLanguagesV9TraditionalChinese.Padding = New System.Windows.Forms.Padding(10, 2, 0, 0)
        Me.chkOcrLanguagesV9TraditionalChinese.Size = New System.Drawing.Size(112, 26)
        Me.chkOcrLanguagesV9TraditionalChinese.TabIndex = 17
        Me.chkOcrLanguagesV9TraditionalChinese.Text = "中国語_繁体字"
        Me.chkOcrLanguagesV9TraditionalChinese.UseVisualStyleBackColor = True
        'chkOcrLanguagesV9SimplifiedChinese
        Me.chkOcrLanguagesV9SimplifiedChinese.AutoSize = True
        Me.chkOcrLanguagesV9SimplifiedChinese.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkOcrLanguagesV9SimplifiedChinese.Location = New System.Drawing.Point(0, 52)
        Me.chkOcrLanguagesV9SimplifiedChinese.Name = "chkOcrLanguagesV9SimplifiedChinese"
        Me.chkOcrLanguagesV9SimplifiedChinese.Padding = New System.Windows.Forms.Padding(10, 2, 0, 0)
        Me.chkOcrLanguagesV9SimplifiedChinese.Size = New System.Drawing.Size(112, 26)
        Me.chkOcrLanguagesV9SimplifiedChinese.TabIndex = 16
        Me.chkOcrLanguagesV9SimplifiedChinese.Text = "中国語_簡体字"
        Me.chkOcrLanguagesV9SimplifiedChinese.UseVisualStyleBackColor = True
        'chkOcrLanguagesV9English
        Me.chkOcrLanguagesV9English.AutoSize = True
        Me.chkOcrLanguagesV9English.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkOcrLanguagesV9English.Location = New System.Drawing.Point(0, 26)
        Me.chkOcrLanguagesV9English.Name = "chkOcrLanguagesV9English"
        Me.chkOcrLanguagesV9English.Padding = New System.Windows.Forms.Padding(10, 2, 0, 0)
        Me.chkOcrLanguagesV9English.Size = New System.Drawing.Size(112, 26)
        Me.chkOcrLanguagesV9English.TabIndex = 15
        Me.chkOcrLanguagesV9English.Text = "英語"
        Me.chkOcrLanguagesV9English.UseVisualStyleBackColor = True
        'chkOcrLanguagesV9Japanese
        Me.chkOcrLanguagesV9Japanese.AutoSize = True
        Me.chkOcrLanguagesV9Japanese.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkOcrLanguagesV9Japanese.Location = New System.Drawing.Point(0, 0)
        Me.chkOcrLanguagesV9Japanese.Name = "chkOcrLanguagesV9Japanese"
        Me.chkOcrLanguagesV9Japanese.Padding = New System.Windows.Forms.Padding(10, 2, 0, 0)
        Me.chkOcrLanguagesV9Japanese.Size = New System.Drawing.Size(112, 26)
        Me.chkOcrLanguagesV9Japanese.TabIndex = 12
        Me.chkOcrLanguagesV9Japanese.Text = "日本語"
        Me.chkOcrLanguagesV9Japanese.UseVisualStyleBackColor = True
        'OcrLabel28
        Me.OcrLabel28.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel28.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel28.Location = New System.Drawing.Point(0, 5)
        Me.OcrLabel28.Name = "OcrLabel28"
        Me.OcrLabel28.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        ' The caption spans the full 103-pixel column height. With the default top-left text
        ' alignment and a 4-pixel top padding, its text sits level with the first check box row.
        Me.OcrLabel28.Size = New System.Drawing.Size(40, 103)
        Me.OcrLabel28.TabIndex = 10
        Me.OcrLabel28.Text = "言語"
        'TabOCRv7
        Me.TabOCRv7.Controls.Add(Me.OcrPanel41)
        Me.TabOCRv7.Controls.Add(Me.OcrPanel33)
        Me.TabOCRv7.Location = New System.Drawing.Point(4, 29)
        Me.TabOCRv7.Name = "TabOCRv7"
        Me.TabOCRv7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabOCRv7.Size = New System.Drawing.Size(758, 228)
        Me.TabOCRv7.TabIndex = 3
        Me.TabOCRv7.Text = "OCRオプション(v7)"
        Me.TabOCRv7.UseVisualStyleBackColor = True
        'OcrPanel33
        Me.OcrPanel33.Controls.Add(Me.cboOcrPriorityV7)
        Me.OcrPanel33.Controls.Add(Me.OcrLabel7)
        Me.OcrPanel33.Controls.Add(Me.cboOcrLanguageV7)
        Me.OcrPanel33.Controls.Add(Me.OcrLabel17)
        Me.OcrPanel33.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel33.Location = New System.Drawing.Point(3, 3)
        Me.OcrPanel33.Name = "OcrPanel33"
        Me.OcrPanel33.Padding = New System.Windows.Forms.Padding(0, 5, 10, 5)
        Me.OcrPanel33.Size = New System.Drawing.Size(752, 37)
        Me.OcrPanel33.TabIndex = 12
        'cboOcrPriorityV7
        Me.cboOcrPriorityV7.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboOcrPriorityV7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOcrPriorityV7.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboOcrPriorityV7.FormattingEnabled = True
        Me.cboOcrPriorityV7.Location = New System.Drawing.Point(329, 5)
        Me.cboOcrPriorityV7.Name = "cboOcrPriorityV7"
        Me.cboOcrPriorityV7.Size = New System.Drawing.Size(98, 28)
        Me.cboOcrPriorityV7.TabIndex = 13
        'OcrLabel7
        Me.OcrLabel7.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel7.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel7.Location = New System.Drawing.Point(216, 5)
        Me.OcrLabel7.Name = "OcrLabel7"
        Me.OcrLabel7.Padding = New System.Windows.Forms.Padding(20, 4, 1, 0)
        Me.OcrLabel7.Size = New System.Drawing.Size(113, 27)
        Me.OcrLabel7.TabIndex = 12
        Me.OcrLabel7.Text = "カラー前処理"
        'cboOcrLanguageV7
        Me.cboOcrLanguageV7.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboOcrLanguageV7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOcrLanguageV7.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboOcrLanguageV7.FormattingEnabled = True
        Me.cboOcrLanguageV7.Location = New System.Drawing.Point(96, 5)
        Me.cboOcrLanguageV7.Name = "cboOcrLanguageV7"
        Me.cboOcrLanguageV7.Size = New System.Drawing.Size(120, 28)
        Me.cboOcrLanguageV7.TabIndex = 11
        'OcrLabel17
        Me.OcrLabel17.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel17.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel17.Location = New System.Drawing.Point(0, 5)
        Me.OcrLabel17.Name = "OcrLabel17"
        Me.OcrLabel17.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.OcrLabel17.Size = New System.Drawing.Size(96, 27)
        Me.OcrLabel17.TabIndex = 10
        Me.OcrLabel17.Text = "言語"
        'TabOcrArea
        Me.TabOcrArea.Controls.Add(Me.OcrPanel30)
        Me.TabOcrArea.Location = New System.Drawing.Point(4, 29)
        Me.TabOcrArea.Name = "TabOcrArea"
        Me.TabOcrArea.Padding = New System.Windows.Forms.Padding(3)
        Me.TabOcrArea.Size = New System.Drawing.Size(758, 228)
        Me.TabOcrArea.TabIndex = 1
        Me.TabOcrArea.Text = "部分OCR"
        Me.TabOcrArea.UseVisualStyleBackColor = True
        'OcrPanel30
        Me.OcrPanel30.Controls.Add(Me.OcrGroupBox6)
        Me.OcrPanel30.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OcrPanel30.Location = New System.Drawing.Point(3, 3)
        Me.OcrPanel30.Name = "OcrPanel30"
        Me.OcrPanel30.Size = New System.Drawing.Size(752, 222)
        Me.OcrPanel30.TabIndex = 0
        'OcrGroupBox6
        Me.OcrGroupBox6.Controls.Add(Me.livOcrAreaRectsList)
        Me.OcrGroupBox6.Controls.Add(Me.OcrPanel31)
        Me.OcrGroupBox6.Controls.Add(Me.OcrPanel32)
        Me.OcrGroupBox6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OcrGroupBox6.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrGroupBox6.Location = New System.Drawing.Point(0, 0)
        Me.OcrGroupBox6.Name = "OcrGroupBox6"
        Me.OcrGroupBox6.Size = New System.Drawing.Size(752, 222)
        Me.OcrGroupBox6.TabIndex = 12
        Me.OcrGroupBox6.TabStop = False
        Me.OcrGroupBox6.Text = "OCRエリア"
        'livOcrAreaRectsList
        Me.livOcrAreaRectsList.AllowDrop = True
        Me.livOcrAreaRectsList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.livOcrAreaRectsList.FullRowSelect = True
        ' With HideSelection off, the selected row stays highlighted while focus moves to the
        ' coordinate boxes or buttons beside the list.
        Me.livOcrAreaRectsList.HideSelection = False
        Me.livOcrAreaRectsList.Location = New System.Drawing.Point(3, 23)
        Me.livOcrAreaRectsList.Name = "livOcrAreaRectsList"
        Me.livOcrAreaRectsList.Size = New System.Drawing.Size(683, 118)
        Me.livOcrAreaRectsList.TabIndex = 0
        Me.livOcrAreaRectsList.UseCompatibleStateImageBehavior = False
        ' Details view shows each item as a row under column headers, and FullRowSelect highlights
        ' the whole row. No columns are defined in this method.
        Me.livOcrAreaRectsList.View = System.Windows.Forms.View.Details
        'OcrPanel31
        Me.OcrPanel31.AutoSize = True
        Me.OcrPanel31.Controls.Add(Me.OcrPanel16)
        Me.OcrPanel31.Controls.Add(Me.OcrPanel15)
        Me.OcrPanel31.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.OcrPanel31.Location = New System.Drawing.Point(3, 141)
        Me.OcrPanel31.Name = "OcrPanel31"
        Me.OcrPanel31.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.OcrPanel31.Size = New System.Drawing.Size(683, 78)
        Me.OcrPanel31.TabIndex = 15
        'OcrPanel16
        Me.OcrPanel16.Controls.Add(Me.txtOcrAreaRectsHeight)
        Me.OcrPanel16.Controls.Add(Me.OcrLabel21)
        Me.OcrPanel16.Controls.Add(Me.txtOcrAreaRectsWidth)
        Me.OcrPanel16.Controls.Add(Me.OcrLabel22)
        Me.OcrPanel16.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel16.Location = New System.Drawing.Point(0, 39)
        Me.OcrPanel16.Name = "OcrPanel16"
        Me.OcrPanel16.Padding = New System.Windows.Forms.Padding(0, 5, 10, 5)
        Me.OcrPanel16.Size = New System.Drawing.Size(683, 34)
        Me.OcrPanel16.TabIndex = 10
        'txtOcrAreaRectsHeight
        Me.txtOcrAreaRectsHeight.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtOcrAreaRectsHeight.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOcrAreaRectsHeight.Location = New System.Drawing.Point(189, 5)
        Me.txtOcrAreaRectsHeight.Name = "txtOcrAreaRectsHeight"
        Me.txtOcrAreaRectsHeight.Size = New System.Drawing.Size(99, 27)
        Me.txtOcrAreaRectsHeight.TabIndex = 9
        ' Each coordinate box starts at 0 and is right-aligned like a numeric field. A TextBox
        ' still accepts any text, so whatever reads these values has to cope with entries that are
        ' not numbers.
        Me.txtOcrAreaRectsHeight.Text = "0"
        Me.txtOcrAreaRectsHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'OcrLabel21
        Me.OcrLabel21.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel21.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel21.Location = New System.Drawing.Point(139, 5)
        Me.OcrLabel21.Name = "OcrLabel21"
        Me.OcrLabel21.Padding = New System.Windows.Forms.Padding(10, 4, 1, 0)
        Me.OcrLabel21.Size = New System.Drawing.Size(50, 24)
        Me.OcrLabel21.TabIndex = 8
        Me.OcrLabel21.Text = "高さ"
        'txtOcrAreaRectsWidth
        Me.txtOcrAreaRectsWidth.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtOcrAreaRectsWidth.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOcrAreaRectsWidth.Location = New System.Drawing.Point(40, 5)
        Me.txtOcrAreaRectsWidth.Name = "txtOcrAreaRectsWidth"
        Me.txtOcrAreaRectsWidth.Size = New System.Drawing.Size(99, 27)
        Me.txtOcrAreaRectsWidth.TabIndex = 7
        Me.txtOcrAreaRectsWidth.Text = "0"
        Me.txtOcrAreaRectsWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'OcrLabel22
        Me.OcrLabel22.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel22.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel22.Location = New System.Drawing.Point(0, 5)
        Me.OcrLabel22.Name = "OcrLabel22"
        Me.OcrLabel22.Padding = New System.Windows.Forms.Padding(0, 4, 1, 0)
        Me.OcrLabel22.Size = New System.Drawing.Size(40, 24)
        Me.OcrLabel22.TabIndex = 6
        Me.OcrLabel22.Text = "幅"
        'OcrPanel15
        Me.OcrPanel15.Controls.Add(Me.txtOcrAreaRectsY)
        Me.OcrPanel15.Controls.Add(Me.OcrLabel23)
        Me.OcrPanel15.Controls.Add(Me.txtOcrAreaRectsX)
        Me.OcrPanel15.Controls.Add(Me.OcrLabel20)
        Me.OcrPanel15.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel15.Location = New System.Drawing.Point(0, 5)
        Me.OcrPanel15.Name = "OcrPanel15"
        Me.OcrPanel15.Padding = New System.Windows.Forms.Padding(0, 5, 10, 5)
        Me.OcrPanel15.Size = New System.Drawing.Size(683, 34)
        Me.OcrPanel15.TabIndex = 9
        'txtOcrAreaRectsY
        Me.txtOcrAreaRectsY.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtOcrAreaRectsY.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOcrAreaRectsY.Location = New System.Drawing.Point(189, 5)
        Me.txtOcrAreaRectsY.Name = "txtOcrAreaRectsY"
        Me.txtOcrAreaRectsY.Size = New System.Drawing.Size(99, 27)
        Me.txtOcrAreaRectsY.TabIndex = 9
        Me.txtOcrAreaRectsY.Text = "0"
        Me.txtOcrAreaRectsY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'OcrLabel23
        Me.OcrLabel23.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel23.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel23.Location = New System.Drawing.Point(139, 5)
        Me.OcrLabel23.Name = "OcrLabel23"
        Me.OcrLabel23.Padding = New System.Windows.Forms.Padding(10, 4, 1, 0)
        Me.OcrLabel23.Size = New System.Drawing.Size(50, 24)
        Me.OcrLabel23.TabIndex = 8
        Me.OcrLabel23.Text = "Y"
        'txtOcrAreaRectsX
        Me.txtOcrAreaRectsX.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtOcrAreaRectsX.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOcrAreaRectsX.Location = New System.Drawing.Point(40, 5)
        Me.txtOcrAreaRectsX.Name = "txtOcrAreaRectsX"
        Me.txtOcrAreaRectsX.Size = New System.Drawing.Size(99, 27)
        Me.txtOcrAreaRectsX.TabIndex = 7
        Me.txtOcrAreaRectsX.Text = "0"
        Me.txtOcrAreaRectsX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'OcrLabel20
        Me.OcrLabel20.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel20.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel20.Location = New System.Drawing.Point(0, 5)
        Me.OcrLabel20.Name = "OcrLabel20"
        Me.OcrLabel20.Padding = New System.Windows.Forms.Padding(0, 4, 1, 0)
        Me.OcrLabel20.Size = New System.Drawing.Size(40, 24)
        Me.OcrLabel20.TabIndex = 6
        Me.OcrLabel20.Text = "X"
        'OcrPanel32
        Me.OcrPanel32.Controls.Add(Me.btnOcrAreaRectsDown)
        Me.OcrPanel32.Controls.Add(Me.btnOcrAreaRectsUp)
        Me.OcrPanel32.Controls.Add(Me.btnOcrAreaRectsDelete)
        Me.OcrPanel32.Controls.Add(Me.btnOcrAreaRectsAdd)
        Me.OcrPanel32.Dock = System.Windows.Forms.DockStyle.Right
        Me.OcrPanel32.Location = New System.Drawing.Point(686, 23)
        Me.OcrPanel32.Name = "OcrPanel32"
        Me.OcrPanel32.Padding = New System.Windows.Forms.Padding(10, 0, 0, 2)
        Me.OcrPanel32.Size = New System.Drawing.Size(63, 196)
        Me.OcrPanel32.TabIndex = 20
        'btnOcrAreaRectsDown
        Me.btnOcrAreaRectsDown.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnOcrAreaRectsDown.Location = New System.Drawing.Point(10, 60)
        Me.btnOcrAreaRectsDown.Name = "btnOcrAreaRectsDown"
        Me.btnOcrAreaRectsDown.Size = New System.Drawing.Size(53, 30)
        Me.btnOcrAreaRectsDown.TabIndex = 3
        Me.btnOcrAreaRectsDown.Text = "下へ"
        Me.btnOcrAreaRectsDown.UseVisualStyleBackColor = True
        'btnOcrAreaRectsUp
        Me.btnOcrAreaRectsUp.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnOcrAreaRectsUp.Location = New System.Drawing.Point(10, 30)
        Me.btnOcrAreaRectsUp.Name = "btnOcrAreaRectsUp"
        Me.btnOcrAreaRectsUp.Size = New System.Drawing.Size(53, 30)
        Me.btnOcrAreaRectsUp.TabIndex = 2
        Me.btnOcrAreaRectsUp.Text = "上へ"
        Me.btnOcrAreaRectsUp.UseVisualStyleBackColor = True
        'btnOcrAreaRectsDelete
        Me.btnOcrAreaRectsDelete.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnOcrAreaRectsDelete.Location = New System.Drawing.Point(10, 0)
        Me.btnOcrAreaRectsDelete.Name = "btnOcrAreaRectsDelete"
        Me.btnOcrAreaRectsDelete.Size = New System.Drawing.Size(53, 30)
        Me.btnOcrAreaRectsDelete.TabIndex = 0
        Me.btnOcrAreaRectsDelete.Text = "削除"
        Me.btnOcrAreaRectsDelete.UseVisualStyleBackColor = True
        'btnOcrAreaRectsAdd
        Me.btnOcrAreaRectsAdd.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnOcrAreaRectsAdd.Location = New System.Drawing.Point(10, 164)
        Me.btnOcrAreaRectsAdd.Name = "btnOcrAreaRectsAdd"
        Me.btnOcrAreaRectsAdd.Size = New System.Drawing.Size(53, 30)
        ' TabIndex 1 makes this the second stop in keyboard order, after Delete (0) and before Up
        ' (2) and Down (3), even though it is drawn at the bottom.
        Me.btnOcrAreaRectsAdd.TabIndex = 1
        Me.btnOcrAreaRectsAdd.Text = "追加"
        Me.btnOcrAreaRectsAdd.UseVisualStyleBackColor = True
        'OcrPanel12
        Me.OcrPanel12.Controls.Add(Me.chkOcrTextExtraction)
        Me.OcrPanel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel12.Location = New System.Drawing.Point(0, 245)
        Me.OcrPanel12.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OcrPanel12.Name = "OcrPanel12"
        Me.OcrPanel12.Padding = New System.Windows.Forms.Padding(0, 0, 13, 0)
        Me.OcrPanel12.Size = New System.Drawing.Size(779, 24)
        Me.OcrPanel12.TabIndex = 14
        'chkOcrTextExtraction
        Me.chkOcrTextExtraction.AutoSize = True
        ' Left docking with AutoSize sizes the check box to its caption, 274 wide including the
        ' 10-pixel indent, at the left of the 24-pixel strip.
        Me.chkOcrTextExtraction.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkOcrTextExtraction.Location = New System.Drawing.Point(0, 0)
        Me.chkOcrTextExtraction.Name = "chkOcrTextExtraction"
        Me.chkOcrTextExtraction.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.chkOcrTextExtraction.Size = New System.Drawing.Size(274, 24)
        Me.chkOcrTextExtraction.TabIndex = 10
        Me.chkOcrTextExtraction.Text = "OCR処理は行わずテキスト抽出のみ行う"
        Me.chkOcrTextExtraction.UseVisualStyleBackColor = True
        'OcrPanel20
        Me.OcrPanel20.AutoSize = True
        Me.OcrPanel20.Controls.Add(Me.OcrGroupBox12)
        Me.OcrPanel20.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel20.Location = New System.Drawing.Point(0, 183)
        Me.OcrPanel20.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OcrPanel20.Name = "OcrPanel20"
        Me.OcrPanel20.Padding = New System.Windows.Forms.Padding(0, 0, 13, 4)
        Me.OcrPanel20.Size = New System.Drawing.Size(779, 62)
        Me.OcrPanel20.TabIndex = 13
        'OcrGroupBox12
        Me.OcrGroupBox12.Controls.Add(Me.OcrPanel21)
        Me.OcrGroupBox12.Controls.Add(Me.chkOcrSplitMark)
        Me.OcrGroupBox12.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrGroupBox12.Location = New System.Drawing.Point(0, 0)
        Me.OcrGroupBox12.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OcrGroupBox12.Name = "OcrGroupBox12"
        Me.OcrGroupBox12.Padding = New System.Windows.Forms.Padding(4, 5, 4, 2)
        Me.OcrGroupBox12.Size = New System.Drawing.Size(766, 58)
        Me.OcrGroupBox12.TabIndex = 12
        Me.OcrGroupBox12.TabStop = False
        'OcrPanel21
        Me.OcrPanel21.AutoSize = True
        Me.OcrPanel21.Controls.Add(Me.txtOcrSplitData)
        Me.OcrPanel21.Controls.Add(Me.OcrLabel30)
        Me.OcrPanel21.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel21.Location = New System.Drawing.Point(4, 25)
        Me.OcrPanel21.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OcrPanel21.Name = "OcrPanel21"
        Me.OcrPanel21.Padding = New System.Windows.Forms.Padding(0, 0, 6, 4)
        Me.OcrPanel21.Size = New System.Drawing.Size(758, 31)
        Me.OcrPanel21.TabIndex = 6
        'txtOcrSplitData
        Me.txtOcrSplitData.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtOcrSplitData.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOcrSplitData.Location = New System.Drawing.Point(87, 0)
        Me.txtOcrSplitData.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtOcrSplitData.Name = "txtOcrSplitData"
        Me.txtOcrSplitData.Size = New System.Drawing.Size(665, 27)
        Me.txtOcrSplitData.TabIndex = 5
        'OcrLabel30
        Me.OcrLabel30.AutoSize = True
        Me.OcrLabel30.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel30.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel30.Location = New System.Drawing.Point(0, 0)
        Me.OcrLabel30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.OcrLabel30.Name = "OcrLabel30"
        Me.OcrLabel30.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.OcrLabel30.Size = New System.Drawing.Size(87, 34)
        Me.OcrLabel30.TabIndex = 6
        Me.OcrLabel30.Text = "分割データ"
        'chkOcrSplitMark
        Me.chkOcrSplitMark.AutoSize = True
        ' An opaque SystemColors.Control background, with visual-style colouring turned off,
        ' paints over the group box border behind the check box so it reads like a heading. Its
        ' 9-point font is smaller than the 9.75 used elsewhere on the page.
        Me.chkOcrSplitMark.BackColor = System.Drawing.SystemColors.Control
        Me.chkOcrSplitMark.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkOcrSplitMark.Location = New System.Drawing.Point(7, 0)
        Me.chkOcrSplitMark.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkOcrSplitMark.Name = "chkOcrSplitMark"
        Me.chkOcrSplitMark.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkOcrSplitMark.Size = New System.Drawing.Size(139, 22)
        Me.chkOcrSplitMark.TabIndex = 5
        Me.chkOcrSplitMark.Text = "分割マークをつける"
        Me.chkOcrSplitMark.UseVisualStyleBackColor = False
        'OcrPanel7
        Me.OcrPanel7.AutoSize = True
        Me.OcrPanel7.Controls.Add(Me.OcrGroupBox1)
        Me.OcrPanel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel7.Location = New System.Drawing.Point(0, 99)
        Me.OcrPanel7.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OcrPanel7.Name = "OcrPanel7"
        Me.OcrPanel7.Padding = New System.Windows.Forms.Padding(0, 0, 13, 4)
        Me.OcrPanel7.Size = New System.Drawing.Size(779, 84)
        Me.OcrPanel7.TabIndex = 12
        'OcrGroupBox1
        Me.OcrGroupBox1.Controls.Add(Me.OcrPanel8)
        Me.OcrGroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.OcrGroupBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OcrGroupBox1.Name = "OcrGroupBox1"
        Me.OcrGroupBox1.Padding = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.OcrGroupBox1.Size = New System.Drawing.Size(766, 80)
        Me.OcrGroupBox1.TabIndex = 12
        Me.OcrGroupBox1.TabStop = False
        Me.OcrGroupBox1.Text = "文字検出方法"
        'OcrPanel8
        Me.OcrPanel8.Controls.Add(Me.OcrPanel13)
        Me.OcrPanel8.Controls.Add(Me.OcrPanel10)
        Me.OcrPanel8.Controls.Add(Me.OcrPanel9)
        Me.OcrPanel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel8.Location = New System.Drawing.Point(4, 20)
        Me.OcrPanel8.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OcrPanel8.Name = "OcrPanel8"
        Me.OcrPanel8.Size = New System.Drawing.Size(758, 58)
        Me.OcrPanel8.TabIndex = 20
        'OcrPanel13
        Me.OcrPanel13.Controls.Add(Me.txtOcrRegexp)
        Me.OcrPanel13.Controls.Add(Me.chkOcrGlobalMatch)
        Me.OcrPanel13.Controls.Add(Me.OcrLabel4)
        Me.OcrPanel13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OcrPanel13.Location = New System.Drawing.Point(437, 0)
        Me.OcrPanel13.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OcrPanel13.Name = "OcrPanel13"
        Me.OcrPanel13.Padding = New System.Windows.Forms.Padding(4, 4, 4, 8)
        Me.OcrPanel13.Size = New System.Drawing.Size(321, 58)
        Me.OcrPanel13.TabIndex = 4
        'txtOcrRegexp
        Me.txtOcrRegexp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtOcrRegexp.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOcrRegexp.Location = New System.Drawing.Point(4, 24)
        Me.txtOcrRegexp.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtOcrRegexp.Name = "txtOcrRegexp"
        Me.txtOcrRegexp.Size = New System.Drawing.Size(313, 27)
        Me.txtOcrRegexp.TabIndex = 17
        'chkOcrGlobalMatch
        Me.chkOcrGlobalMatch.AutoSize = True
        Me.chkOcrGlobalMatch.BackColor = System.Drawing.SystemColors.Control
        Me.chkOcrGlobalMatch.Location = New System.Drawing.Point(89, 2)
        Me.chkOcrGlobalMatch.Name = "chkOcrGlobalMatch"
        Me.chkOcrGlobalMatch.Size = New System.Drawing.Size(132, 24)
        Me.chkOcrGlobalMatch.TabIndex = 16
        Me.chkOcrGlobalMatch.Text = "グローバルマッチ"
        Me.chkOcrGlobalMatch.UseVisualStyleBackColor = False
        'OcrLabel4
        Me.OcrLabel4.AutoSize = True
        Me.OcrLabel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrLabel4.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel4.Location = New System.Drawing.Point(4, 4)
        Me.OcrLabel4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.OcrLabel4.Name = "OcrLabel4"
        Me.OcrLabel4.Padding = New System.Windows.Forms.Padding(0, 0, 13, 0)
        Me.OcrLabel4.Size = New System.Drawing.Size(74, 20)
        Me.OcrLabel4.TabIndex = 11
        Me.OcrLabel4.Text = "正規表現"
        'OcrPanel10
        Me.OcrPanel10.Controls.Add(Me.OcrLabel5)
        Me.OcrPanel10.Controls.Add(Me.txtOcrEndTag)
        Me.OcrPanel10.Controls.Add(Me.OcrLabel8)
        Me.OcrPanel10.Controls.Add(Me.txtOcrStartTag)
        Me.OcrPanel10.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrPanel10.Location = New System.Drawing.Point(159, 0)
        Me.OcrPanel10.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OcrPanel10.Name = "OcrPanel10"
        Me.OcrPanel10.Padding = New System.Windows.Forms.Padding(4, 4, 0, 8)
        Me.OcrPanel10.Size = New System.Drawing.Size(278, 58)
        Me.OcrPanel10.TabIndex = 3
        'OcrLabel5
        Me.OcrLabel5.AutoSize = True
        Me.OcrLabel5.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel5.Location = New System.Drawing.Point(140, 4)
        Me.OcrLabel5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.OcrLabel5.Name = "OcrLabel5"
        Me.OcrLabel5.Padding = New System.Windows.Forms.Padding(0, 0, 13, 0)
        Me.OcrLabel5.Size = New System.Drawing.Size(74, 20)
        Me.OcrLabel5.TabIndex = 20
        Me.OcrLabel5.Text = "終了タグ"
        'txtOcrEndTag
        Me.txtOcrEndTag.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOcrEndTag.Location = New System.Drawing.Point(144, 24)
        Me.txtOcrEndTag.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtOcrEndTag.Name = "txtOcrEndTag"
        Me.txtOcrEndTag.Size = New System.Drawing.Size(123, 27)
        Me.txtOcrEndTag.TabIndex = 19
        'OcrLabel8
        Me.OcrLabel8.AutoSize = True
        Me.OcrLabel8.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel8.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel8.Location = New System.Drawing.Point(4, 4)
        Me.OcrLabel8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.OcrLabel8.Name = "OcrLabel8"
        Me.OcrLabel8.Padding = New System.Windows.Forms.Padding(0, 0, 13, 0)
        Me.OcrLabel8.Size = New System.Drawing.Size(74, 20)
        Me.OcrLabel8.TabIndex = 11
        Me.OcrLabel8.Text = "開始タグ"
        'txtOcrStartTag
        Me.txtOcrStartTag.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOcrStartTag.Location = New System.Drawing.Point(8, 24)
        Me.txtOcrStartTag.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtOcrStartTag.Name = "txtOcrStartTag"
        Me.txtOcrStartTag.Size = New System.Drawing.Size(123, 27)
        Me.txtOcrStartTag.TabIndex = 17
        'OcrPanel9
        Me.OcrPanel9.Controls.Add(Me.rdoOcrRegexp)
        Me.OcrPanel9.Controls.Add(Me.rdoOcrTag)
        Me.OcrPanel9.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrPanel9.Location = New System.Drawing.Point(0, 0)
        Me.OcrPanel9.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OcrPanel9.Name = "OcrPanel9"
        Me.OcrPanel9.Padding = New System.Windows.Forms.Padding(0, 4, 0, 8)
        Me.OcrPanel9.Size = New System.Drawing.Size(159, 58)
        Me.OcrPanel9.TabIndex = 2
        'rdoOcrRegexp
        Me.rdoOcrRegexp.AutoSize = True
        Me.rdoOcrRegexp.Location = New System.Drawing.Point(13, 29)
        Me.rdoOcrRegexp.Name = "rdoOcrRegexp"
        Me.rdoOcrRegexp.Size = New System.Drawing.Size(144, 24)
        Me.rdoOcrRegexp.TabIndex = 1
        Me.rdoOcrRegexp.TabStop = True
        Me.rdoOcrRegexp.Text = "正規表現による検出"
        Me.rdoOcrRegexp.UseVisualStyleBackColor = True
        'rdoOcrTag
        Me.rdoOcrTag.AutoSize = True
        Me.rdoOcrTag.Location = New System.Drawing.Point(13, 4)
        Me.rdoOcrTag.Name = "rdoOcrTag"
        Me.rdoOcrTag.Size = New System.Drawing.Size(144, 24)
        Me.rdoOcrTag.TabIndex = 0
        Me.rdoOcrTag.TabStop = True
        Me.rdoOcrTag.Text = "識別タグによる検出"
        Me.rdoOcrTag.UseVisualStyleBackColor = True
        'OcrPanel3
        Me.OcrPanel3.Controls.Add(Me.txtOcrPage)
        Me.OcrPanel3.Controls.Add(Me.OcrLabel3)
        Me.OcrPanel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel3.Location = New System.Drawing.Point(0, 59)
        Me.OcrPanel3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OcrPanel3.Name = "OcrPanel3"
        Me.OcrPanel3.Padding = New System.Windows.Forms.Padding(0, 8, 13, 0)
        Me.OcrPanel3.Size = New System.Drawing.Size(779, 40)
        Me.OcrPanel3.TabIndex = 2
        'txtOcrPage
        Me.txtOcrPage.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtOcrPage.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOcrPage.Location = New System.Drawing.Point(116, 8)
        Me.txtOcrPage.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtOcrPage.Name = "txtOcrPage"
        Me.txtOcrPage.Size = New System.Drawing.Size(650, 27)
        Me.txtOcrPage.TabIndex = 5
        'OcrLabel3
        Me.OcrLabel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel3.Location = New System.Drawing.Point(0, 8)
        Me.OcrLabel3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.OcrLabel3.Name = "OcrLabel3"
        Me.OcrLabel3.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.OcrLabel3.Size = New System.Drawing.Size(116, 32)
        Me.OcrLabel3.TabIndex = 6
        Me.OcrLabel3.Text = "ページ"
        'OcrPanel2
        Me.OcrPanel2.AutoSize = True
        Me.OcrPanel2.Controls.Add(Me.OcrPanel11)
        Me.OcrPanel2.Controls.Add(Me.OcrLabel2)
        Me.OcrPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel2.Location = New System.Drawing.Point(0, 18)
        Me.OcrPanel2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OcrPanel2.Name = "OcrPanel2"
        Me.OcrPanel2.Padding = New System.Windows.Forms.Padding(0, 10, 13, 0)
        Me.OcrPanel2.Size = New System.Drawing.Size(779, 41)
        ' PanelOcr's row TabIndex values rise from top to bottom (1, 2, 12, 13, 14, 16), so
        ' keyboard focus moves down the page in the order the rows are drawn.
        Me.OcrPanel2.TabIndex = 1
        'OcrPanel11
        Me.OcrPanel11.Controls.Add(Me.cboOcrOpenReference)
        Me.OcrPanel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel11.Location = New System.Drawing.Point(116, 10)
        Me.OcrPanel11.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OcrPanel11.Name = "OcrPanel11"
        Me.OcrPanel11.Padding = New System.Windows.Forms.Padding(0, 0, 0, 8)
        Me.OcrPanel11.Size = New System.Drawing.Size(650, 31)
        Me.OcrPanel11.TabIndex = 5
        'cboOcrOpenReference
        Me.cboOcrOpenReference.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboOcrOpenReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOcrOpenReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboOcrOpenReference.FormattingEnabled = True
        Me.cboOcrOpenReference.Location = New System.Drawing.Point(0, 0)
        Me.cboOcrOpenReference.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cboOcrOpenReference.Name = "cboOcrOpenReference"
        Me.cboOcrOpenReference.Size = New System.Drawing.Size(650, 28)
        Me.cboOcrOpenReference.TabIndex = 2
        'OcrLabel2
        Me.OcrLabel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel2.Location = New System.Drawing.Point(0, 10)
        Me.OcrLabel2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.OcrLabel2.Name = "OcrLabel2"
        Me.OcrLabel2.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.OcrLabel2.Size = New System.Drawing.Size(116, 31)
        Me.OcrLabel2.TabIndex = 4
        Me.OcrLabel2.Text = "オープン処理名"
        'OcrLabel1
        Me.OcrLabel1.BackColor = System.Drawing.Color.Gray
        Me.OcrLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel1.Location = New System.Drawing.Point(0, 0)
        Me.OcrLabel1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.OcrLabel1.Name = "OcrLabel1"
        Me.OcrLabel1.Padding = New System.Windows.Forms.Padding(7, 0, 0, 0)
        Me.OcrLabel1.Size = New System.Drawing.Size(779, 18)
        Me.OcrLabel1.TabIndex = 11
        Me.OcrLabel1.Text = "OCR読み取り"
        Me.OcrLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'OcrPanel41
        Me.OcrPanel41.Controls.Add(Me.cboOcrLanguageMixedRateV7)
        Me.OcrPanel41.Controls.Add(Me.OcrLabel39)
        Me.OcrPanel41.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrPanel41.Location = New System.Drawing.Point(3, 40)
        Me.OcrPanel41.Name = "OcrPanel41"
        Me.OcrPanel41.Padding = New System.Windows.Forms.Padding(0, 5, 10, 5)
        Me.OcrPanel41.Size = New System.Drawing.Size(752, 37)
        Me.OcrPanel41.TabIndex = 13
        'cboOcrLanguageMixedRateV7
        Me.cboOcrLanguageMixedRateV7.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboOcrLanguageMixedRateV7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOcrLanguageMixedRateV7.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboOcrLanguageMixedRateV7.FormattingEnabled = True
        Me.cboOcrLanguageMixedRateV7.Location = New System.Drawing.Point(96, 5)
        Me.cboOcrLanguageMixedRateV7.Name = "cboOcrLanguageMixedRateV7"
        Me.cboOcrLanguageMixedRateV7.Size = New System.Drawing.Size(120, 28)
        Me.cboOcrLanguageMixedRateV7.TabIndex = 11
        'OcrLabel39
        Me.OcrLabel39.Dock = System.Windows.Forms.DockStyle.Left
        Me.OcrLabel39.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OcrLabel39.Location = New System.Drawing.Point(0, 5)
        Me.OcrLabel39.Name = "OcrLabel39"
        Me.OcrLabel39.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.OcrLabel39.Size = New System.Drawing.Size(96, 27)
        Me.OcrLabel39.TabIndex = 10
        Me.OcrLabel39.Text = "日英混在比率"
        'SplitContainer1.Panel2
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelOcr)
        ' ResumeLayout(False) re-enables layout without running it. The PerformLayout calls that
        ' follow, made for containers that hold auto-sizing labels, check boxes, radio buttons,
        ' panels or text boxes, each force one pass so those computed sizes settle before the form
        ' is shown.
        Me.PanelOcr.ResumeLayout(False)
        Me.PanelOcr.PerformLayout()
        Me.OcrPanel22.ResumeLayout(False)
        Me.TabOcr.ResumeLayout(False)
        Me.TabOcrMain.ResumeLayout(False)
        Me.OcrPanel4.ResumeLayout(False)
        Me.OcrPanel14.ResumeLayout(False)
        Me.OcrPanel29.ResumeLayout(False)
        Me.OcrPanel27.ResumeLayout(False)
        Me.TabOCRv9.ResumeLayout(False)
        Me.OcrPanel34.ResumeLayout(False)
        Me.OcrPanel37.ResumeLayout(False)
        Me.OcrPanel40.ResumeLayout(False)
        Me.OcrPanel40.PerformLayout()
        Me.OcrPanel39.ResumeLayout(False)
        Me.OcrPanel39.PerformLayout()
        Me.OcrPanel38.ResumeLayout(False)
        Me.OcrPanel38.PerformLayout()
        Me.TabOCRv7.ResumeLayout(False)
        Me.OcrPanel33.ResumeLayout(False)
        Me.TabOcrArea.ResumeLayout(False)
        Me.OcrPanel30.ResumeLayout(False)
        Me.OcrGroupBox6.ResumeLayout(False)
        Me.OcrGroupBox6.PerformLayout()
        Me.OcrPanel31.ResumeLayout(False)
        Me.OcrPanel16.ResumeLayout(False)
        Me.OcrPanel16.PerformLayout()
        Me.OcrPanel15.ResumeLayout(False)
        Me.OcrPanel15.PerformLayout()
        Me.OcrPanel32.ResumeLayout(False)
        Me.OcrPanel12.ResumeLayout(False)
        Me.OcrPanel12.PerformLayout()
        Me.OcrPanel20.ResumeLayout(False)
        Me.OcrGroupBox12.ResumeLayout(False)
        Me.OcrGroupBox12.PerformLayout()
        Me.OcrPanel21.ResumeLayout(False)
        Me.OcrPanel21.PerformLayout()
        Me.OcrPanel7.ResumeLayout(False)
        Me.OcrGroupBox1.ResumeLayout(False)
        Me.OcrPanel8.ResumeLayout(False)
        Me.OcrPanel13.ResumeLayout(False)
        Me.OcrPanel13.PerformLayout()
        Me.OcrPanel10.ResumeLayout(False)
        Me.OcrPanel10.PerformLayout()
        Me.OcrPanel9.ResumeLayout(False)
        Me.OcrPanel9.PerformLayout()
        Me.OcrPanel3.ResumeLayout(False)
        Me.OcrPanel3.PerformLayout()
        Me.OcrPanel2.ResumeLayout(False)
        Me.OcrPanel11.ResumeLayout(False)
        Me.OcrPanel41.ResumeLayout(False)
        ' The form resumes last, after all of its descendants, which mirrors the suspension at the
        ' start and does not force an immediate layout.
        Me.ResumeLayout(False)

    End Sub

End Class
