' Creates the controls of the PDF conversion settings page: a title bar, a target-file row, a
' destination-folder row with a browse button, and two tab pages of file-name and output options.
' The method first creates every control and suspends the layout of each container. It then sets
' each control's docking, padding, size, font and caption while adding it to its parent, attaches
' the finished tree to the split container, and resumes layout. Positions come from docking, so
' the order of the Controls.Add calls decides where rows and columns land. Nothing here fills the
' drop-down lists, sets initial values or attaches event handlers.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the PDF conversion page inside PanelConvertPdf and puts it in SplitContainer1.Panel2.
    ''' Neither of those is created here, so both must already exist when this runs; otherwise the
    ''' first SuspendLayout call on PanelConvertPdf throws a NullReferenceException.
    ''' </summary>
    Private Sub CreatePanelConvertPdf()
        ' Every field gets a new control before any property is set, because parents add children
        ' long before those children's own blocks run; a field left Nothing would throw
        ' NullReferenceException at its first property assignment. Each call creates a fresh set
        ' and adds it to the same PanelConvertPdf, so a second call would leave two tab controls
        ' and two sets of rows there.
        Me.TabConvertPdf = New System.Windows.Forms.TabControl()
        Me.TabConvertPdfFileName = New System.Windows.Forms.TabPage()
        Me.chkConvertPdfSetFileNameToUserData = New System.Windows.Forms.CheckBox()
        Me.ConvertPdfPanel12 = New System.Windows.Forms.Panel()
        Me.cboConvertPdfOverlap = New System.Windows.Forms.ComboBox()
        Me.ConvertPdfLabel5 = New System.Windows.Forms.Label()
        Me.ConvertPdfGroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtConvertPdfRename = New System.Windows.Forms.TextBox()
        Me.lblConvertPdfRename = New System.Windows.Forms.Label()
        Me.chkConvertPdfRename = New System.Windows.Forms.CheckBox()
        Me.TabConvertPdfOption = New System.Windows.Forms.TabPage()
        Me.ConvertPdfGroupBox12 = New System.Windows.Forms.GroupBox()
        Me.chkConvertPdfBeforePdfToImageAntiAliasingPath = New System.Windows.Forms.CheckBox()
        Me.chkConvertPdfBeforePdfToImageAntiAliasingImage = New System.Windows.Forms.CheckBox()
        Me.chkConvertPdfBeforePdfToImageAntiAliasingText = New System.Windows.Forms.CheckBox()
        Me.ConvertPdfGroupBox6 = New System.Windows.Forms.GroupBox()
        Me.ConvertPdfGroupBox9 = New System.Windows.Forms.GroupBox()
        Me.txtConvertPdfSizeFile = New System.Windows.Forms.TextBox()
        Me.lblConvertPdfSizeFile = New System.Windows.Forms.Label()
        Me.chkConvertPdfSizeFile = New System.Windows.Forms.CheckBox()
        Me.ConvertPdfPanel30 = New System.Windows.Forms.Panel()
        Me.cboConvertPdfSizeSelect = New System.Windows.Forms.ComboBox()
        Me.lblConvertPdfSizeSelect = New System.Windows.Forms.Label()
        Me.cboConvertPdfSizePattern = New System.Windows.Forms.ComboBox()
        Me.PanelConvertPdf10 = New System.Windows.Forms.Panel()
        Me.cboConvertPdfColorReduction = New System.Windows.Forms.ComboBox()
        Me.ConvertPdfLabel52 = New System.Windows.Forms.Label()
        Me.PanelConvertPdf20 = New System.Windows.Forms.Panel()
        Me.ConvertPdfLabel7 = New System.Windows.Forms.Label()
        Me.txtConvertPdfDpi = New System.Windows.Forms.TextBox()
        Me.cboConvertPdfDpi = New System.Windows.Forms.ComboBox()
        Me.ConvertPdfLabel51 = New System.Windows.Forms.Label()
        Me.ConvertPdfPanel29 = New System.Windows.Forms.Panel()
        Me.cboConvertPdfCompress = New System.Windows.Forms.ComboBox()
        Me.ConvertPdfLabel8 = New System.Windows.Forms.Label()
        Me.ConvertpdfPanel22 = New System.Windows.Forms.Panel()
        Me.ConvertPdfPanel27 = New System.Windows.Forms.Panel()
        Me.ConvertPdfPanel14 = New System.Windows.Forms.Panel()
        Me.txtConvertPdfToFolder = New System.Windows.Forms.TextBox()
        Me.ConvertPdfPanel13 = New System.Windows.Forms.Panel()
        Me.btnConvertPdfRefToFolder = New System.Windows.Forms.Button()
        Me.lblConvertPdfToFolder = New System.Windows.Forms.Label()
        Me.ConvertPdfPanel15 = New System.Windows.Forms.Panel()
        Me.ConvertPdfPanel23 = New System.Windows.Forms.Panel()
        Me.txtConvertPdfTargetFile = New System.Windows.Forms.TextBox()
        Me.ConvertPdfPanel3 = New System.Windows.Forms.Panel()
        Me.cboConvertPdfTargetFile = New System.Windows.Forms.ComboBox()
        Me.ConvertPdfPanel24 = New System.Windows.Forms.Panel()
        Me.ConvertPdfLabel2 = New System.Windows.Forms.Label()
        Me.lblConvertPdfTitle = New System.Windows.Forms.Label()
        ' Layout is suspended on every container before any Dock, Size or child is set, so docking
        ' is worked out once on resume rather than after each property. Every container suspended
        ' here has a matching ResumeLayout at the end, and one left unmatched stays suspended.
        Me.PanelConvertPdf.SuspendLayout()
        ' Suspension applies to one control only and does not reach its children, which is why
        ' each nested container below gets its own SuspendLayout call instead of relying on
        ' PanelConvertPdf's.
        Me.TabConvertPdf.SuspendLayout()
        Me.TabConvertPdfFileName.SuspendLayout()
        Me.ConvertPdfPanel12.SuspendLayout()
        Me.ConvertPdfGroupBox3.SuspendLayout()
        Me.TabConvertPdfOption.SuspendLayout()
        Me.ConvertPdfGroupBox12.SuspendLayout()
        Me.ConvertPdfGroupBox6.SuspendLayout()
        Me.ConvertPdfGroupBox9.SuspendLayout()
        Me.ConvertPdfPanel30.SuspendLayout()
        Me.PanelConvertPdf10.SuspendLayout()
        Me.PanelConvertPdf20.SuspendLayout()
        Me.ConvertPdfPanel29.SuspendLayout()
        Me.ConvertPdfPanel27.SuspendLayout()
        Me.ConvertPdfPanel14.SuspendLayout()
        Me.ConvertPdfPanel13.SuspendLayout()
        Me.ConvertPdfPanel15.SuspendLayout()
        Me.ConvertPdfPanel23.SuspendLayout()
        Me.ConvertPdfPanel3.SuspendLayout()
        Me.ConvertPdfPanel24.SuspendLayout()
        ' The whole form is suspended as well. This pairs with the final Me.ResumeLayout(False).
        Me.SuspendLayout()
        '
        'PanelConvertPdf
        '
        Me.PanelConvertPdf.Controls.Add(Me.TabConvertPdf)
        ' Docking is applied from the last added control back to the first. The title label, added
        ' last, takes the top edge. Panel15, Panel27 and the spacer Panel22 stack below it.
        ' TabConvertPdf, added first with Fill, gets what is left: 18 + 79 + 41 + 5 = 143, so the
        ' tabs start at y 143 with 443 - 143 = 300 pixels of height. Reordering these Add calls
        ' reorders the rows.
        Me.PanelConvertPdf.Controls.Add(Me.ConvertpdfPanel22)
        Me.PanelConvertPdf.Controls.Add(Me.ConvertPdfPanel27)
        Me.PanelConvertPdf.Controls.Add(Me.ConvertPdfPanel15)
        Me.PanelConvertPdf.Controls.Add(Me.lblConvertPdfTitle)
        ' PanelConvertPdf is not docked. Its fixed 587 x 443 size is what the docked rows divide
        ' up, so changing its height changes only the tab area.
        Me.PanelConvertPdf.Location = New System.Drawing.Point(12, 18)
        Me.PanelConvertPdf.Name = "PanelConvertPdf"
        Me.PanelConvertPdf.Size = New System.Drawing.Size(587, 443)
        Me.PanelConvertPdf.TabIndex = 32
        '
        'TabConvertPdf
        '
        Me.TabConvertPdf.Controls.Add(Me.TabConvertPdfFileName)
        ' Pages appear left to right in the order they are added, so the file-name page has index
        ' 0 and the options page index 1; SelectedIndex = 0 below relies on that order.
        Me.TabConvertPdf.Controls.Add(Me.TabConvertPdfOption)
        Me.TabConvertPdf.Dock = System.Windows.Forms.DockStyle.Fill
        ' Character set 128 is the GDI Shift-JIS set used for the Japanese captions. Controls on
        ' the tab pages that set no font of their own, such as the three anti-aliasing check
        ' boxes, take this 9.75-point font by inheritance.
        Me.TabConvertPdf.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' These written bounds equal what Fill docking computes, so the designer view and the
        ' running form agree; changing them alone has no lasting effect, since docking overwrites
        ' them on resume.
        Me.TabConvertPdf.Location = New System.Drawing.Point(0, 143)
        Me.TabConvertPdf.Name = "TabConvertPdf"
        ' The page opens on the file name tab.
        Me.TabConvertPdf.SelectedIndex = 0
        Me.TabConvertPdf.Size = New System.Drawing.Size(587, 300)
        Me.TabConvertPdf.TabIndex = 3
        '
        'TabConvertPdfFileName
        '
        Me.TabConvertPdfFileName.Controls.Add(Me.chkConvertPdfSetFileNameToUserData)
        ' Docked from last to first. GroupBox3 sits at y 3 (the page padding) and is 75 high.
        ' Panel12 follows at 78 and is 41 high, and the check box lands at 119.
        Me.TabConvertPdfFileName.Controls.Add(Me.ConvertPdfPanel12)
        Me.TabConvertPdfFileName.Controls.Add(Me.ConvertPdfGroupBox3)
        ' TabControl recomputes each page's bounds from its header height: 587 - 8 = 579 wide and
        ' 300 - 29 - 4 = 267 high. The values written here only hold until the first layout.
        Me.TabConvertPdfFileName.Location = New System.Drawing.Point(4, 29)
        Me.TabConvertPdfFileName.Name = "TabConvertPdfFileName"
        ' The page padding of 3 is why every docked row on both pages starts at x 3 and is 579 - 3
        ' - 3 = 573 pixels wide.
        Me.TabConvertPdfFileName.Padding = New System.Windows.Forms.Padding(3)
        Me.TabConvertPdfFileName.Size = New System.Drawing.Size(579, 267)
        Me.TabConvertPdfFileName.TabIndex = 0
        ' The header caption reads "file name".
        Me.TabConvertPdfFileName.Text = "ファイル名"
        ' With this set to True the page background is painted in the visual style's tab colour
        ' rather than in BackColor.
        Me.TabConvertPdfFileName.UseVisualStyleBackColor = True
        '
        'chkConvertPdfSetFileNameToUserData
        '
        Me.chkConvertPdfSetFileNameToUserData.AutoSize = True
        ' Dock Top overrides the AutoSize width, so the box spans the full 573 pixels; AutoSize
        ' still decides the height: 25, the 22 of a 9-point check box line (compare
        ' chkConvertPdfRename) plus the 3-pixel top padding.
        Me.chkConvertPdfSetFileNameToUserData.Dock = System.Windows.Forms.DockStyle.Top
        ' Both check boxes on this page use 9 points, a step below the 9.75-point font used by the
        ' rest of the page.
        Me.chkConvertPdfSetFileNameToUserData.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkConvertPdfSetFileNameToUserData.Location = New System.Drawing.Point(3, 119)
        Me.chkConvertPdfSetFileNameToUserData.Name = "chkConvertPdfSetFileNameToUserData"
        ' The 7-pixel left padding indents the box from the page edge, and the 3-pixel top padding
        ' leaves a small gap below the overlap row above it.
        Me.chkConvertPdfSetFileNameToUserData.Padding = New System.Windows.Forms.Padding(7, 3, 0, 0)
        Me.chkConvertPdfSetFileNameToUserData.Size = New System.Drawing.Size(573, 25)
        ' Tab order on this page runs GroupBox3 (5), Panel12 (6), then this box (7), which matches
        ' the top-to-bottom order of the docked rows.
        Me.chkConvertPdfSetFileNameToUserData.TabIndex = 7
        ' The caption reads "set the converted file name to user data".
        Me.chkConvertPdfSetFileNameToUserData.Text = "変換後のファイル名をユーザーデータにセットする"
        Me.chkConvertPdfSetFileNameToUserData.UseVisualStyleBackColor = True
        '
        'ConvertPdfPanel12
        '
        Me.ConvertPdfPanel12.Controls.Add(Me.cboConvertPdfOverlap)
        Me.ConvertPdfPanel12.Controls.Add(Me.ConvertPdfLabel5)
        ' The row is 41 high with padding (5, 6, 10, 5), leaving an inner area from x 5 to 563 and
        ' y 6 to 36 that the label and combo box share.
        Me.ConvertPdfPanel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConvertPdfPanel12.Location = New System.Drawing.Point(3, 78)
        Me.ConvertPdfPanel12.Name = "ConvertPdfPanel12"
        Me.ConvertPdfPanel12.Padding = New System.Windows.Forms.Padding(5, 6, 10, 5)
        Me.ConvertPdfPanel12.Size = New System.Drawing.Size(573, 41)
        Me.ConvertPdfPanel12.TabIndex = 6
        '
        'cboConvertPdfOverlap
        '
        Me.cboConvertPdfOverlap.Dock = System.Windows.Forms.DockStyle.Fill
        ' DropDownList lets the user pick only listed items. No items are added here, so the list
        ' is empty and SelectedIndex is -1 until it is filled. The same holds for every
        ' DropDownList combo on this page.
        Me.cboConvertPdfOverlap.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboConvertPdfOverlap.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboConvertPdfOverlap.FormattingEnabled = True
        ' The combo starts where the label ends: 5 + 229 = 234. Fill gives it the rest of the
        ' inner width, 573 - 10 - 234 = 329.
        Me.cboConvertPdfOverlap.Location = New System.Drawing.Point(234, 6)
        Me.cboConvertPdfOverlap.Name = "cboConvertPdfOverlap"
        ' The height stays 28 rather than the 30 that Fill offers, because a combo box's height
        ' follows its font and not its docked bounds.
        Me.cboConvertPdfOverlap.Size = New System.Drawing.Size(329, 28)
        Me.cboConvertPdfOverlap.TabIndex = 2
        '
        'ConvertPdfLabel5
        '
        Me.ConvertPdfLabel5.Dock = System.Windows.Forms.DockStyle.Left
        Me.ConvertPdfLabel5.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ConvertPdfLabel5.Location = New System.Drawing.Point(5, 6)
        Me.ConvertPdfLabel5.Margin = New System.Windows.Forms.Padding(0)
        Me.ConvertPdfLabel5.Name = "ConvertPdfLabel5"
        ' The 5-pixel top padding pushes the caption down toward the middle of the 28-high combo
        ' box beside it.
        Me.ConvertPdfLabel5.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        ' The label does not turn on AutoSize, so its fixed 229-pixel width is kept and sets the x
        ' at which the combo box begins.
        Me.ConvertPdfLabel5.Size = New System.Drawing.Size(229, 30)
        Me.ConvertPdfLabel5.TabIndex = 4
        ' The caption reads "when a file with the same name exists at the destination".
        Me.ConvertPdfLabel5.Text = "変換先に同名のファイルがある場合"
        '
        'ConvertPdfGroupBox3
        '
        Me.ConvertPdfGroupBox3.Controls.Add(Me.txtConvertPdfRename)
        Me.ConvertPdfGroupBox3.Controls.Add(Me.lblConvertPdfRename)
        ' The check box is added last, so it docks first and takes the top line at y 20; the label
        ' and text box then share the line below, starting at y 20 + 22 = 42.
        Me.ConvertPdfGroupBox3.Controls.Add(Me.chkConvertPdfRename)
        Me.ConvertPdfGroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConvertPdfGroupBox3.Location = New System.Drawing.Point(3, 3)
        Me.ConvertPdfGroupBox3.Name = "ConvertPdfGroupBox3"
        ' Top padding is 0, so the docked check box starts right at the top of the group's display
        ' area, y 20.
        Me.ConvertPdfGroupBox3.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.ConvertPdfGroupBox3.Size = New System.Drawing.Size(573, 75)
        Me.ConvertPdfGroupBox3.TabIndex = 5
        ' The frame itself takes no focus; Tab goes straight to the check box and then to the text
        ' box inside it.
        Me.ConvertPdfGroupBox3.TabStop = False
        '
        'txtConvertPdfRename
        '
        Me.txtConvertPdfRename.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtConvertPdfRename.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' Fill starts the text box where the label ends, x 3 + 79 = 82, and makes it 573 - 3 - 82
        ' = 488 wide.
        Me.txtConvertPdfRename.Location = New System.Drawing.Point(82, 42)
        Me.txtConvertPdfRename.Name = "txtConvertPdfRename"
        ' A single-line text box keeps the 27-pixel height set by its font, so Fill stretches only
        ' its width.
        Me.txtConvertPdfRename.Size = New System.Drawing.Size(488, 27)
        ' TabIndex 6 follows the check box's 5, so Tab moves from the rename check box to this
        ' text box; the label between them takes no focus.
        Me.txtConvertPdfRename.TabIndex = 6
        '
        'lblConvertPdfRename
        '
        Me.lblConvertPdfRename.AutoSize = True
        ' AutoSize sets the width from the caption, 79 including the 5-pixel right padding, and
        ' that width decides where the text box begins.
        Me.lblConvertPdfRename.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblConvertPdfRename.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblConvertPdfRename.Location = New System.Drawing.Point(3, 42)
        Me.lblConvertPdfRename.Name = "lblConvertPdfRename"
        Me.lblConvertPdfRename.Padding = New System.Windows.Forms.Padding(0, 4, 5, 0)
        Me.lblConvertPdfRename.Size = New System.Drawing.Size(79, 24)
        Me.lblConvertPdfRename.TabIndex = 4
        ' The caption reads "file name".
        Me.lblConvertPdfRename.Text = "ファイル名"
        '
        'chkConvertPdfRename
        '
        Me.chkConvertPdfRename.AutoSize = True
        ' A transparent background lets the group box show through behind the check box.
        Me.chkConvertPdfRename.BackColor = System.Drawing.Color.Transparent
        ' Dock Top stretches the box across the group, and AutoSize keeps its height at 22 for the
        ' 9-point font.
        Me.chkConvertPdfRename.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkConvertPdfRename.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkConvertPdfRename.Location = New System.Drawing.Point(3, 20)
        Me.chkConvertPdfRename.Name = "chkConvertPdfRename"
        Me.chkConvertPdfRename.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.chkConvertPdfRename.Size = New System.Drawing.Size(567, 22)
        Me.chkConvertPdfRename.TabIndex = 5
        Me.chkConvertPdfRename.Text = "ファイル名をリネームする"
        Me.chkConvertPdfRename.UseVisualStyleBackColor = False
        '
        'TabConvertPdfOption
        '
        Me.TabConvertPdfOption.Controls.Add(Me.ConvertPdfGroupBox12)
        ' Rows are added bottom to top. Docking puts Panel29 at y 3, PanelConvertPdf10 at 44,
        ' GroupBox6 at 78 and GroupBox12 at 212, ending at 262 of the 264 pixels inside the page
        ' padding. A taller row would push GroupBox12 past the bottom edge, where the page clips
        ' it, since AutoScroll is not turned on.
        Me.TabConvertPdfOption.Controls.Add(Me.ConvertPdfGroupBox6)
        Me.TabConvertPdfOption.Controls.Add(Me.PanelConvertPdf10)
        Me.TabConvertPdfOption.Controls.Add(Me.ConvertPdfPanel29)
        Me.TabConvertPdfOption.Location = New System.Drawing.Point(4, 29)
        Me.TabConvertPdfOption.Name = "TabConvertPdfOption"
        Me.TabConvertPdfOption.Padding = New System.Windows.Forms.Padding(3)
        Me.TabConvertPdfOption.Size = New System.Drawing.Size(579, 267)
        Me.TabConvertPdfOption.TabIndex = 1
        ' The header caption reads "options".
        Me.TabConvertPdfOption.Text = "オプション"
        Me.TabConvertPdfOption.UseVisualStyleBackColor = True
        '
        'ConvertPdfGroupBox12
        '
        Me.ConvertPdfGroupBox12.Controls.Add(Me.chkConvertPdfBeforePdfToImageAntiAliasingPath)
        Me.ConvertPdfGroupBox12.Controls.Add(Me.chkConvertPdfBeforePdfToImageAntiAliasingImage)
        Me.ConvertPdfGroupBox12.Controls.Add(Me.chkConvertPdfBeforePdfToImageAntiAliasingText)
        ' Only the frame is docked. Its three check boxes keep fixed coordinates, so the group's
        ' 8-pixel top padding does not move them and a wider page leaves them at the left.
        Me.ConvertPdfGroupBox12.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConvertPdfGroupBox12.Location = New System.Drawing.Point(3, 212)
        Me.ConvertPdfGroupBox12.Name = "ConvertPdfGroupBox12"
        Me.ConvertPdfGroupBox12.Padding = New System.Windows.Forms.Padding(3, 8, 3, 3)
        Me.ConvertPdfGroupBox12.Size = New System.Drawing.Size(573, 50)
        Me.ConvertPdfGroupBox12.TabIndex = 9
        Me.ConvertPdfGroupBox12.TabStop = False
        ' The caption reads "anti-aliasing of the source PDF file".
        Me.ConvertPdfGroupBox12.Text = "変換元PDFファイルのアンチエイリアス"
        '
        'chkConvertPdfBeforePdfToImageAntiAliasingPath
        '
        Me.chkConvertPdfBeforePdfToImageAntiAliasingPath.AutoSize = True
        Me.chkConvertPdfBeforePdfToImageAntiAliasingPath.Location = New System.Drawing.Point(224, 21)
        Me.chkConvertPdfBeforePdfToImageAntiAliasingPath.Name = "chkConvertPdfBeforePdfToImageAntiAliasingPath"
        Me.chkConvertPdfBeforePdfToImageAntiAliasingPath.Size = New System.Drawing.Size(54, 24)
        Me.chkConvertPdfBeforePdfToImageAntiAliasingPath.TabIndex = 2
        Me.chkConvertPdfBeforePdfToImageAntiAliasingPath.Text = "パス"
        Me.chkConvertPdfBeforePdfToImageAntiAliasingPath.UseVisualStyleBackColor = True
        '
        'chkConvertPdfBeforePdfToImageAntiAliasingImage
        '
        Me.chkConvertPdfBeforePdfToImageAntiAliasingImage.AutoSize = True
        Me.chkConvertPdfBeforePdfToImageAntiAliasingImage.Location = New System.Drawing.Point(120, 21)
        Me.chkConvertPdfBeforePdfToImageAntiAliasingImage.Name = "chkConvertPdfBeforePdfToImageAntiAliasingImage"
        Me.chkConvertPdfBeforePdfToImageAntiAliasingImage.Size = New System.Drawing.Size(80, 24)
        Me.chkConvertPdfBeforePdfToImageAntiAliasingImage.TabIndex = 1
        Me.chkConvertPdfBeforePdfToImageAntiAliasingImage.Text = "イメージ"
        Me.chkConvertPdfBeforePdfToImageAntiAliasingImage.UseVisualStyleBackColor = True
        '
        'chkConvertPdfBeforePdfToImageAntiAliasingText
        '
        Me.chkConvertPdfBeforePdfToImageAntiAliasingText.AutoSize = True
        ' The three boxes sit on one line at y 21: text from x 20 to 100, image from 120 to 200,
        ' path from 224 to 278. AutoSize sets each width from its caption, but the x values are
        ' fixed, so a longer caption can run into the next box.
        Me.chkConvertPdfBeforePdfToImageAntiAliasingText.Location = New System.Drawing.Point(20, 21)
        Me.chkConvertPdfBeforePdfToImageAntiAliasingText.Name = "chkConvertPdfBeforePdfToImageAntiAliasingText"
        Me.chkConvertPdfBeforePdfToImageAntiAliasingText.Size = New System.Drawing.Size(80, 24)
        ' TabIndex 0, 1 and 2 give left-to-right tab order even though the boxes are added in
        ' reverse; for undocked controls the add order only decides which one is drawn on top
        ' where they overlap.
        Me.chkConvertPdfBeforePdfToImageAntiAliasingText.TabIndex = 0
        Me.chkConvertPdfBeforePdfToImageAntiAliasingText.Text = "テキスト"
        Me.chkConvertPdfBeforePdfToImageAntiAliasingText.UseVisualStyleBackColor = True
        '
        'ConvertPdfGroupBox6
        '
        Me.ConvertPdfGroupBox6.Controls.Add(Me.ConvertPdfGroupBox9)
        ' GroupBox9 is added before Panel30, so Panel30 docks first at y 20 and GroupBox9 goes
        ' under it at 20 + 44 = 64, ending at 64 + 62 = 126 of the group's 134 pixels.
        Me.ConvertPdfGroupBox6.Controls.Add(Me.ConvertPdfPanel30)
        Me.ConvertPdfGroupBox6.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConvertPdfGroupBox6.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ConvertPdfGroupBox6.Location = New System.Drawing.Point(3, 78)
        Me.ConvertPdfGroupBox6.Name = "ConvertPdfGroupBox6"
        ' Left and right padding of 5 make both inner rows 573 - 5 - 5 = 563 wide.
        Me.ConvertPdfGroupBox6.Padding = New System.Windows.Forms.Padding(5, 0, 5, 3)
        Me.ConvertPdfGroupBox6.Size = New System.Drawing.Size(573, 134)
        Me.ConvertPdfGroupBox6.TabIndex = 7
        Me.ConvertPdfGroupBox6.TabStop = False
        ' The caption reads "paper size after conversion".
        Me.ConvertPdfGroupBox6.Text = "変換後の用紙サイズ"
        '
        'ConvertPdfGroupBox9
        '
        Me.ConvertPdfGroupBox9.Controls.Add(Me.txtConvertPdfSizeFile)
        ' The text box is added first, so its Fill is laid out last, after the label has taken x 3
        ' to 95; docking skips the check box, which is not docked.
        Me.ConvertPdfGroupBox9.Controls.Add(Me.lblConvertPdfSizeFile)
        Me.ConvertPdfGroupBox9.Controls.Add(Me.chkConvertPdfSizeFile)
        Me.ConvertPdfGroupBox9.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConvertPdfGroupBox9.Location = New System.Drawing.Point(5, 64)
        Me.ConvertPdfGroupBox9.Name = "ConvertPdfGroupBox9"
        ' The 8-pixel top padding lowers the docked label and text box to y 28, clear of the check
        ' box that spans y 2 to 24 in the caption gap; with 0 here they would lie under it.
        Me.ConvertPdfGroupBox9.Padding = New System.Windows.Forms.Padding(3, 8, 3, 3)
        Me.ConvertPdfGroupBox9.Size = New System.Drawing.Size(563, 62)
        Me.ConvertPdfGroupBox9.TabIndex = 15
        Me.ConvertPdfGroupBox9.TabStop = False
        ' The caption is only full-width spaces, so the frame leaves a gap at its top-left without
        ' drawing any text. The undocked check box at (6, 2) sits in that gap and serves as the
        ' group's heading. Changing the number of spaces changes the gap width.
        Me.ConvertPdfGroupBox9.Text = "　　　　　　　　　　　　　　　　　"
        '
        'txtConvertPdfSizeFile
        '
        Me.txtConvertPdfSizeFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtConvertPdfSizeFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' Fill starts the text box at the label's right edge, 95, and makes it 563 - 3 - 95 = 465
        ' wide.
        Me.txtConvertPdfSizeFile.Location = New System.Drawing.Point(95, 28)
        Me.txtConvertPdfSizeFile.Name = "txtConvertPdfSizeFile"
        Me.txtConvertPdfSizeFile.Size = New System.Drawing.Size(465, 27)
        ' TabIndex 6 follows the check box's 5, so Tab moves from the check box in the caption gap
        ' down to the path field.
        Me.txtConvertPdfSizeFile.TabIndex = 6
        '
        'lblConvertPdfSizeFile
        '
        Me.lblConvertPdfSizeFile.AutoSize = True
        ' AutoSize sets the width from the caption, 92 including the 5-pixel right padding, and
        ' that width is where the path field starts.
        Me.lblConvertPdfSizeFile.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblConvertPdfSizeFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblConvertPdfSizeFile.Location = New System.Drawing.Point(3, 28)
        Me.lblConvertPdfSizeFile.Name = "lblConvertPdfSizeFile"
        Me.lblConvertPdfSizeFile.Padding = New System.Windows.Forms.Padding(0, 4, 5, 0)
        Me.lblConvertPdfSizeFile.Size = New System.Drawing.Size(92, 24)
        Me.lblConvertPdfSizeFile.TabIndex = 4
        ' The caption reads "file path".
        Me.lblConvertPdfSizeFile.Text = "ファイルパス"
        '
        'chkConvertPdfSizeFile
        '
        Me.chkConvertPdfSizeFile.AutoSize = True
        Me.chkConvertPdfSizeFile.BackColor = System.Drawing.Color.Transparent
        Me.chkConvertPdfSizeFile.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' The position is fixed so the box stays over the caption gap. Docking it would move it
        ' into the client area and push the label and text box down.
        Me.chkConvertPdfSizeFile.Location = New System.Drawing.Point(6, 2)
        Me.chkConvertPdfSizeFile.Name = "chkConvertPdfSizeFile"
        Me.chkConvertPdfSizeFile.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        ' AutoSize sets the width from the caption plus the 5-pixel left padding. If the caption
        ' grows, the group's space caption must grow with it, or the box extends past the gap onto
        ' the frame line.
        Me.chkConvertPdfSizeFile.Size = New System.Drawing.Size(224, 22)
        Me.chkConvertPdfSizeFile.TabIndex = 5
        ' The caption reads "specify a paper size definition file".
        Me.chkConvertPdfSizeFile.Text = "用紙サイズ定義ファイルを指定する"
        Me.chkConvertPdfSizeFile.UseVisualStyleBackColor = False
        '
        'ConvertPdfPanel30
        '
        Me.ConvertPdfPanel30.Controls.Add(Me.cboConvertPdfSizeSelect)
        ' All three controls dock Left and are laid out last-added first: the pattern combo from x
        ' 10 to 315, the label from 315 to 368, and the size combo from 368 to 442, leaving the
        ' rest of the 553-pixel inner width empty.
        Me.ConvertPdfPanel30.Controls.Add(Me.lblConvertPdfSizeSelect)
        Me.ConvertPdfPanel30.Controls.Add(Me.cboConvertPdfSizePattern)
        Me.ConvertPdfPanel30.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConvertPdfPanel30.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ConvertPdfPanel30.Location = New System.Drawing.Point(5, 20)
        Me.ConvertPdfPanel30.Name = "ConvertPdfPanel30"
        ' Padding (10, 7, 10, 5) puts the combos at y 7 and leaves 44 - 7 - 5 = 32 pixels of
        ' height for the row.
        Me.ConvertPdfPanel30.Padding = New System.Windows.Forms.Padding(10, 7, 10, 5)
        Me.ConvertPdfPanel30.Size = New System.Drawing.Size(563, 44)
        Me.ConvertPdfPanel30.TabIndex = 14
        '
        'cboConvertPdfSizeSelect
        '
        Me.cboConvertPdfSizeSelect.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboConvertPdfSizeSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboConvertPdfSizeSelect.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboConvertPdfSizeSelect.FormattingEnabled = True
        Me.cboConvertPdfSizeSelect.Location = New System.Drawing.Point(368, 7)
        Me.cboConvertPdfSizeSelect.Name = "cboConvertPdfSizeSelect"
        ' Dock Left keeps the written 74-pixel width, so this short combo suits short entries
        ' only.
        Me.cboConvertPdfSizeSelect.Size = New System.Drawing.Size(74, 28)
        Me.cboConvertPdfSizeSelect.TabIndex = 9
        '
        'lblConvertPdfSizeSelect
        '
        Me.lblConvertPdfSizeSelect.AutoSize = True
        Me.lblConvertPdfSizeSelect.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblConvertPdfSizeSelect.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblConvertPdfSizeSelect.Location = New System.Drawing.Point(315, 7)
        Me.lblConvertPdfSizeSelect.Name = "lblConvertPdfSizeSelect"
        Me.lblConvertPdfSizeSelect.Padding = New System.Windows.Forms.Padding(5, 4, 0, 0)
        ' AutoSize sets the width to 53, which includes the 5-pixel left padding that separates
        ' the caption from the pattern combo.
        Me.lblConvertPdfSizeSelect.Size = New System.Drawing.Size(53, 24)
        Me.lblConvertPdfSizeSelect.TabIndex = 8
        ' The caption reads "size".
        Me.lblConvertPdfSizeSelect.Text = "サイズ"
        '
        'cboConvertPdfSizePattern
        '
        Me.cboConvertPdfSizePattern.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboConvertPdfSizePattern.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboConvertPdfSizePattern.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboConvertPdfSizePattern.FormattingEnabled = True
        Me.cboConvertPdfSizePattern.Location = New System.Drawing.Point(10, 7)
        Me.cboConvertPdfSizePattern.Name = "cboConvertPdfSizePattern"
        ' Dock Left keeps this fixed 305-pixel width, and the label and size combo are placed to
        ' its right.
        Me.cboConvertPdfSizePattern.Size = New System.Drawing.Size(305, 28)
        Me.cboConvertPdfSizePattern.TabIndex = 8
        '
        'PanelConvertPdf10
        '
        Me.PanelConvertPdf10.Controls.Add(Me.cboConvertPdfColorReduction)
        ' All five controls dock Left, so they line up from the last added: label 5 to 95,
        ' resolution combo 95 to 202, Panel20 202 to 306, colour label 306 to 348 and colour combo
        ' 348 to 548, leaving 25 pixels free at the right.
        Me.PanelConvertPdf10.Controls.Add(Me.ConvertPdfLabel52)
        Me.PanelConvertPdf10.Controls.Add(Me.PanelConvertPdf20)
        Me.PanelConvertPdf10.Controls.Add(Me.cboConvertPdfDpi)
        Me.PanelConvertPdf10.Controls.Add(Me.ConvertPdfLabel51)
        Me.PanelConvertPdf10.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelConvertPdf10.Location = New System.Drawing.Point(3, 44)
        Me.PanelConvertPdf10.Name = "PanelConvertPdf10"
        ' Only the left padding is set, so the combos sit at y 0; the labels use their own top
        ' padding of 5 to line up with the combo text.
        Me.PanelConvertPdf10.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.PanelConvertPdf10.Size = New System.Drawing.Size(573, 34)
        Me.PanelConvertPdf10.TabIndex = 6
        '
        'cboConvertPdfColorReduction
        '
        Me.cboConvertPdfColorReduction.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboConvertPdfColorReduction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboConvertPdfColorReduction.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboConvertPdfColorReduction.FormattingEnabled = True
        Me.cboConvertPdfColorReduction.Location = New System.Drawing.Point(348, 0)
        Me.cboConvertPdfColorReduction.Name = "cboConvertPdfColorReduction"
        ' The colour combo keeps its fixed 200-pixel width; widening the page adds space to the
        ' right of it rather than to the combo.
        Me.cboConvertPdfColorReduction.Size = New System.Drawing.Size(200, 28)
        Me.cboConvertPdfColorReduction.TabIndex = 3
        '
        'ConvertPdfLabel52
        '
        Me.ConvertPdfLabel52.Dock = System.Windows.Forms.DockStyle.Left
        Me.ConvertPdfLabel52.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ConvertPdfLabel52.Location = New System.Drawing.Point(306, 0)
        Me.ConvertPdfLabel52.Margin = New System.Windows.Forms.Padding(0)
        Me.ConvertPdfLabel52.Name = "ConvertPdfLabel52"
        Me.ConvertPdfLabel52.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        ' The label does not turn on AutoSize, so its fixed 42-pixel width sets where the colour
        ' combo starts.
        Me.ConvertPdfLabel52.Size = New System.Drawing.Size(42, 34)
        Me.ConvertPdfLabel52.TabIndex = 15
        ' The caption reads "colour reduction".
        Me.ConvertPdfLabel52.Text = "減色"
        '
        'PanelConvertPdf20
        '
        Me.PanelConvertPdf20.Controls.Add(Me.ConvertPdfLabel7)
        Me.PanelConvertPdf20.Controls.Add(Me.txtConvertPdfDpi)
        ' The panel docks Left at a fixed 104 pixels. Inside, the text box and unit label use
        ' fixed coordinates: text box from 10 to 58, unit label from 66 to 94.
        Me.PanelConvertPdf20.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelConvertPdf20.Location = New System.Drawing.Point(202, 0)
        Me.PanelConvertPdf20.Name = "PanelConvertPdf20"
        Me.PanelConvertPdf20.Size = New System.Drawing.Size(104, 34)
        Me.PanelConvertPdf20.TabIndex = 2
        '
        'ConvertPdfLabel7
        '
        Me.ConvertPdfLabel7.AutoSize = True
        Me.ConvertPdfLabel7.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' x 66 leaves an 8-pixel gap after the text box's right edge at 10 + 48 = 58; widening the
        ' text box means moving this label as well.
        Me.ConvertPdfLabel7.Location = New System.Drawing.Point(66, 4)
        Me.ConvertPdfLabel7.Name = "ConvertPdfLabel7"
        Me.ConvertPdfLabel7.Size = New System.Drawing.Size(28, 20)
        Me.ConvertPdfLabel7.TabIndex = 12
        ' The unit label reads "dpi".
        Me.ConvertPdfLabel7.Text = "dpi"
        '
        'txtConvertPdfDpi
        '
        Me.txtConvertPdfDpi.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtConvertPdfDpi.Location = New System.Drawing.Point(10, 0)
        Me.txtConvertPdfDpi.Name = "txtConvertPdfDpi"
        ' The 48-pixel width is sized for a short number, and the unit label's position depends on
        ' it.
        Me.txtConvertPdfDpi.Size = New System.Drawing.Size(48, 27)
        Me.txtConvertPdfDpi.TabIndex = 2
        ' Right alignment keeps the number next to the unit label.
        Me.txtConvertPdfDpi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cboConvertPdfDpi
        '
        Me.cboConvertPdfDpi.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboConvertPdfDpi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboConvertPdfDpi.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboConvertPdfDpi.FormattingEnabled = True
        Me.cboConvertPdfDpi.Location = New System.Drawing.Point(95, 0)
        Me.cboConvertPdfDpi.Name = "cboConvertPdfDpi"
        Me.cboConvertPdfDpi.Size = New System.Drawing.Size(107, 28)
        ' Tab order in this row runs resolution combo (1), Panel20 with its text box (2), then
        ' colour combo (3); the labels' indexes 12 and 15 do not count, since labels take no
        ' focus.
        Me.cboConvertPdfDpi.TabIndex = 1
        '
        'ConvertPdfLabel51
        '
        Me.ConvertPdfLabel51.Dock = System.Windows.Forms.DockStyle.Left
        Me.ConvertPdfLabel51.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ConvertPdfLabel51.Location = New System.Drawing.Point(5, 0)
        Me.ConvertPdfLabel51.Margin = New System.Windows.Forms.Padding(0)
        Me.ConvertPdfLabel51.Name = "ConvertPdfLabel51"
        Me.ConvertPdfLabel51.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.ConvertPdfLabel51.Size = New System.Drawing.Size(90, 34)
        Me.ConvertPdfLabel51.TabIndex = 12
        ' The caption reads "resolution after conversion".
        Me.ConvertPdfLabel51.Text = "変換後解像度"
        '
        'ConvertPdfPanel29
        '
        Me.ConvertPdfPanel29.Controls.Add(Me.cboConvertPdfCompress)
        ' The label docks Left from x 5 to 95, and the compression combo fills from 95 to 573 - 10
        ' = 563, a width of 468.
        Me.ConvertPdfPanel29.Controls.Add(Me.ConvertPdfLabel8)
        Me.ConvertPdfPanel29.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConvertPdfPanel29.Location = New System.Drawing.Point(3, 3)
        Me.ConvertPdfPanel29.Name = "ConvertPdfPanel29"
        Me.ConvertPdfPanel29.Padding = New System.Windows.Forms.Padding(5, 6, 10, 5)
        Me.ConvertPdfPanel29.Size = New System.Drawing.Size(573, 41)
        Me.ConvertPdfPanel29.TabIndex = 5
        '
        'cboConvertPdfCompress
        '
        Me.cboConvertPdfCompress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboConvertPdfCompress.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboConvertPdfCompress.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboConvertPdfCompress.FormattingEnabled = True
        Me.cboConvertPdfCompress.Location = New System.Drawing.Point(95, 6)
        Me.cboConvertPdfCompress.Name = "cboConvertPdfCompress"
        Me.cboConvertPdfCompress.Size = New System.Drawing.Size(468, 28)
        Me.cboConvertPdfCompress.TabIndex = 2
        '
        'ConvertPdfLabel8
        '
        Me.ConvertPdfLabel8.Dock = System.Windows.Forms.DockStyle.Left
        Me.ConvertPdfLabel8.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ConvertPdfLabel8.Location = New System.Drawing.Point(5, 6)
        Me.ConvertPdfLabel8.Margin = New System.Windows.Forms.Padding(0)
        Me.ConvertPdfLabel8.Name = "ConvertPdfLabel8"
        Me.ConvertPdfLabel8.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.ConvertPdfLabel8.Size = New System.Drawing.Size(90, 30)
        Me.ConvertPdfLabel8.TabIndex = 4
        ' The caption reads "compression method".
        Me.ConvertPdfLabel8.Text = "圧縮方式"
        '
        'ConvertpdfPanel22
        '
        Me.ConvertpdfPanel22.AutoSize = True
        ' The panel holds no controls. Docked Top, it is only the 5-pixel gap between the folder
        ' row and the tabs, a height equal to its 5-pixel bottom padding.
        Me.ConvertpdfPanel22.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConvertpdfPanel22.Location = New System.Drawing.Point(0, 138)
        Me.ConvertpdfPanel22.Name = "ConvertpdfPanel22"
        Me.ConvertpdfPanel22.Padding = New System.Windows.Forms.Padding(10, 0, 10, 5)
        Me.ConvertpdfPanel22.Size = New System.Drawing.Size(587, 5)
        Me.ConvertpdfPanel22.TabIndex = 3
        '
        'ConvertPdfPanel27
        '
        Me.ConvertPdfPanel27.Controls.Add(Me.ConvertPdfPanel14)
        ' Added Fill, Right, Left, so layout runs Left first: the label takes 0 to 117, Panel13
        ' docks Right at 508 to 587, and Panel14 fills the 391 pixels between.
        Me.ConvertPdfPanel27.Controls.Add(Me.ConvertPdfPanel13)
        Me.ConvertPdfPanel27.Controls.Add(Me.lblConvertPdfToFolder)
        Me.ConvertPdfPanel27.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConvertPdfPanel27.Location = New System.Drawing.Point(0, 97)
        Me.ConvertPdfPanel27.Name = "ConvertPdfPanel27"
        ' The row has a fixed height of 41 and does not turn on AutoSize, so its children's
        ' padding is tuned to fit inside it.
        Me.ConvertPdfPanel27.Size = New System.Drawing.Size(587, 41)
        Me.ConvertPdfPanel27.TabIndex = 2
        '
        'ConvertPdfPanel14
        '
        Me.ConvertPdfPanel14.Controls.Add(Me.txtConvertPdfToFolder)
        ' Padding (10, 10, 5, 5) places the text box at (10, 10) and makes it 391 - 15 = 376 wide.
        ' On screen it starts at 117 + 10 = 127, the same x as the target-file combo (10 + 117),
        ' so the two fields line up.
        Me.ConvertPdfPanel14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConvertPdfPanel14.Location = New System.Drawing.Point(117, 0)
        Me.ConvertPdfPanel14.Name = "ConvertPdfPanel14"
        Me.ConvertPdfPanel14.Padding = New System.Windows.Forms.Padding(10, 10, 5, 5)
        Me.ConvertPdfPanel14.Size = New System.Drawing.Size(391, 41)
        Me.ConvertPdfPanel14.TabIndex = 14
        '
        'txtConvertPdfToFolder
        '
        Me.txtConvertPdfToFolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtConvertPdfToFolder.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtConvertPdfToFolder.Location = New System.Drawing.Point(10, 10)
        Me.txtConvertPdfToFolder.Name = "txtConvertPdfToFolder"
        Me.txtConvertPdfToFolder.Size = New System.Drawing.Size(376, 27)
        Me.txtConvertPdfToFolder.TabIndex = 0
        '
        'ConvertPdfPanel13
        '
        Me.ConvertPdfPanel13.Controls.Add(Me.btnConvertPdfRefToFolder)
        ' The browse button sets no font, so it takes this 9.75-point font from its panel.
        Me.ConvertPdfPanel13.Dock = System.Windows.Forms.DockStyle.Right
        Me.ConvertPdfPanel13.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ConvertPdfPanel13.Location = New System.Drawing.Point(508, 0)
        Me.ConvertPdfPanel13.Name = "ConvertPdfPanel13"
        ' This padding sizes the browse button to 79 - 5 - 10 = 64 wide and 41 - 8 - 4 = 29 high.
        Me.ConvertPdfPanel13.Padding = New System.Windows.Forms.Padding(5, 8, 10, 4)
        Me.ConvertPdfPanel13.Size = New System.Drawing.Size(79, 41)
        Me.ConvertPdfPanel13.TabIndex = 16
        '
        'btnConvertPdfRefToFolder
        '
        Me.btnConvertPdfRefToFolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnConvertPdfRefToFolder.Location = New System.Drawing.Point(5, 8)
        Me.btnConvertPdfRefToFolder.Name = "btnConvertPdfRefToFolder"
        Me.btnConvertPdfRefToFolder.Size = New System.Drawing.Size(64, 29)
        Me.btnConvertPdfRefToFolder.TabIndex = 3
        ' The caption reads "browse...".
        Me.btnConvertPdfRefToFolder.Text = "参照..."
        Me.btnConvertPdfRefToFolder.UseVisualStyleBackColor = True
        '
        'lblConvertPdfToFolder
        '
        Me.lblConvertPdfToFolder.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblConvertPdfToFolder.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblConvertPdfToFolder.Location = New System.Drawing.Point(0, 0)
        Me.lblConvertPdfToFolder.Name = "lblConvertPdfToFolder"
        ' The 10-pixel left padding matches Panel15's padding, so this caption starts at x 10 like
        ' the target-file caption; the 13-pixel top padding lowers it to about the level of the
        ' text box at y 10.
        Me.lblConvertPdfToFolder.Padding = New System.Windows.Forms.Padding(10, 13, 5, 5)
        ' A fixed width of 117 equals Panel24's width, which keeps the two caption columns the
        ' same width.
        Me.lblConvertPdfToFolder.Size = New System.Drawing.Size(117, 41)
        Me.lblConvertPdfToFolder.TabIndex = 3
        ' The caption reads "destination folder".
        Me.lblConvertPdfToFolder.Text = "変換先フォルダ"
        '
        'ConvertPdfPanel15
        '
        Me.ConvertPdfPanel15.Controls.Add(Me.ConvertPdfPanel23)
        ' Added Top, Top, Left, so Panel24 docks first at x 10 to 127 and 79 - 20 = 59 high.
        ' Panel3 then docks Top at (127, 10), 587 - 20 - 117 = 450 wide and 33 high, and Panel23
        ' follows at y 10 + 33 = 43.
        Me.ConvertPdfPanel15.Controls.Add(Me.ConvertPdfPanel3)
        Me.ConvertPdfPanel15.Controls.Add(Me.ConvertPdfPanel24)
        Me.ConvertPdfPanel15.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConvertPdfPanel15.Location = New System.Drawing.Point(0, 18)
        Me.ConvertPdfPanel15.Name = "ConvertPdfPanel15"
        ' A uniform padding of 10 is what offsets every child of this row by 10 from its left and
        ' top edges.
        Me.ConvertPdfPanel15.Padding = New System.Windows.Forms.Padding(10)
        Me.ConvertPdfPanel15.Size = New System.Drawing.Size(587, 79)
        Me.ConvertPdfPanel15.TabIndex = 1
        '
        'ConvertPdfPanel23
        '
        Me.ConvertPdfPanel23.Controls.Add(Me.txtConvertPdfTargetFile)
        Me.ConvertPdfPanel23.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConvertPdfPanel23.Location = New System.Drawing.Point(127, 43)
        Me.ConvertPdfPanel23.Name = "ConvertPdfPanel23"
        ' Top and bottom padding of 5 put the text box at y 5 with the full 450-pixel width.
        Me.ConvertPdfPanel23.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.ConvertPdfPanel23.Size = New System.Drawing.Size(450, 38)
        Me.ConvertPdfPanel23.TabIndex = 2
        '
        'txtConvertPdfTargetFile
        '
        Me.txtConvertPdfTargetFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtConvertPdfTargetFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtConvertPdfTargetFile.Location = New System.Drawing.Point(0, 5)
        Me.txtConvertPdfTargetFile.Name = "txtConvertPdfTargetFile"
        Me.txtConvertPdfTargetFile.Size = New System.Drawing.Size(450, 27)
        Me.txtConvertPdfTargetFile.TabIndex = 0
        '
        'ConvertPdfPanel3
        '
        Me.ConvertPdfPanel3.Controls.Add(Me.cboConvertPdfTargetFile)
        Me.ConvertPdfPanel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConvertPdfPanel3.Location = New System.Drawing.Point(127, 10)
        Me.ConvertPdfPanel3.Name = "ConvertPdfPanel3"
        ' The 5-pixel right padding only matters to a control docked Right or Fill; the combo here
        ' docks Left at a fixed 163 pixels, and the rest of the row stays empty.
        Me.ConvertPdfPanel3.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.ConvertPdfPanel3.Size = New System.Drawing.Size(450, 33)
        Me.ConvertPdfPanel3.TabIndex = 1
        '
        'cboConvertPdfTargetFile
        '
        Me.cboConvertPdfTargetFile.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboConvertPdfTargetFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboConvertPdfTargetFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboConvertPdfTargetFile.FormattingEnabled = True
        Me.cboConvertPdfTargetFile.Location = New System.Drawing.Point(0, 0)
        Me.cboConvertPdfTargetFile.Name = "cboConvertPdfTargetFile"
        Me.cboConvertPdfTargetFile.Size = New System.Drawing.Size(163, 28)
        ' TabIndex 10 puts this combo at the end of the row's tab order within Panel3.
        Me.cboConvertPdfTargetFile.TabIndex = 10
        '
        'ConvertPdfPanel24
        '
        Me.ConvertPdfPanel24.Controls.Add(Me.ConvertPdfLabel2)
        Me.ConvertPdfPanel24.Dock = System.Windows.Forms.DockStyle.Left
        Me.ConvertPdfPanel24.Location = New System.Drawing.Point(10, 10)
        Me.ConvertPdfPanel24.Name = "ConvertPdfPanel24"
        ' The fixed 117-pixel width forms the caption column; changing it moves both target-file
        ' fields, since they start at its right edge.
        Me.ConvertPdfPanel24.Size = New System.Drawing.Size(117, 59)
        Me.ConvertPdfPanel24.TabIndex = 0
        '
        'ConvertPdfLabel2
        '
        Me.ConvertPdfLabel2.AutoSize = True
        ' Dock Top stretches the label to the panel's 117 pixels, while AutoSize keeps its height
        ' at 24, including the 4-pixel top padding.
        Me.ConvertPdfLabel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.ConvertPdfLabel2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ConvertPdfLabel2.Location = New System.Drawing.Point(0, 0)
        Me.ConvertPdfLabel2.Name = "ConvertPdfLabel2"
        Me.ConvertPdfLabel2.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.ConvertPdfLabel2.Size = New System.Drawing.Size(87, 24)
        Me.ConvertPdfLabel2.TabIndex = 9
        ' The caption reads "target file".
        Me.ConvertPdfLabel2.Text = "対象ファイル"
        '
        'lblConvertPdfTitle
        '
        Me.lblConvertPdfTitle.BackColor = System.Drawing.Color.Gray
        ' The gray, 18-pixel band stays on the top edge because the label is added to
        ' PanelConvertPdf last.
        Me.lblConvertPdfTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblConvertPdfTitle.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblConvertPdfTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblConvertPdfTitle.Name = "lblConvertPdfTitle"
        ' The 5-pixel left padding keeps the text off the band's left edge, and MiddleLeft centres
        ' it vertically within the 18 pixels.
        Me.lblConvertPdfTitle.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.lblConvertPdfTitle.Size = New System.Drawing.Size(587, 18)
        Me.lblConvertPdfTitle.TabIndex = 3
        ' The title reads "PDF conversion".
        Me.lblConvertPdfTitle.Text = "PDF変換"
        Me.lblConvertPdfTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormConfig
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelConvertPdf)
        ' ResumeLayout(False) re-enables layout without running it immediately. PerformLayout
        ' follows only on containers holding AutoSize children (check boxes, labels, text boxes,
        ' the spacer panel), so their sizes are settled before the form is shown.
        Me.PanelConvertPdf.ResumeLayout(False)
        Me.PanelConvertPdf.PerformLayout()
        Me.TabConvertPdf.ResumeLayout(False)
        Me.TabConvertPdfFileName.ResumeLayout(False)
        ' The file-name page's lowest row is the AutoSize check box, whose 25-pixel height decides
        ' where that page's rows end.
        Me.TabConvertPdfFileName.PerformLayout()
        Me.ConvertPdfPanel12.ResumeLayout(False)
        Me.ConvertPdfGroupBox3.ResumeLayout(False)
        Me.ConvertPdfGroupBox3.PerformLayout()
        Me.TabConvertPdfOption.ResumeLayout(False)
        Me.ConvertPdfGroupBox12.ResumeLayout(False)
        ' This group holds the three AutoSize anti-aliasing boxes, which keep their fixed
        ' positions while their widths come from their captions.
        Me.ConvertPdfGroupBox12.PerformLayout()
        Me.ConvertPdfGroupBox6.ResumeLayout(False)
        Me.ConvertPdfGroupBox9.ResumeLayout(False)
        ' This group holds the AutoSize path label and the undocked check box in the caption gap;
        ' only the label and text box are moved by docking.
        Me.ConvertPdfGroupBox9.PerformLayout()
        Me.ConvertPdfPanel30.ResumeLayout(False)
        Me.ConvertPdfPanel30.PerformLayout()
        Me.PanelConvertPdf10.ResumeLayout(False)
        Me.PanelConvertPdf20.ResumeLayout(False)
        ' PanelConvertPdf20's children are undocked, so its layout moves nothing; it only settles
        ' the AutoSize unit label at (66, 4).
        Me.PanelConvertPdf20.PerformLayout()
        Me.ConvertPdfPanel29.ResumeLayout(False)
        Me.ConvertPdfPanel27.ResumeLayout(False)
        Me.ConvertPdfPanel14.ResumeLayout(False)
        ' Panel14's only child is the folder text box, whose height is set by its font rather than
        ' by the Fill docking.
        Me.ConvertPdfPanel14.PerformLayout()
        Me.ConvertPdfPanel13.ResumeLayout(False)
        Me.ConvertPdfPanel15.ResumeLayout(False)
        Me.ConvertPdfPanel23.ResumeLayout(False)
        ' Panel23's only child is the target text box, placed at y 5 inside the panel's 5-pixel
        ' top padding.
        Me.ConvertPdfPanel23.PerformLayout()
        Me.ConvertPdfPanel3.ResumeLayout(False)
        Me.ConvertPdfPanel24.ResumeLayout(False)
        ' Panel24 is the last inner container resumed; its AutoSize label is the only control in
        ' the target-file caption column.
        Me.ConvertPdfPanel24.PerformLayout()
        ' The form's own layout resumes last, matching Me.SuspendLayout at the top. Because False
        ' is passed, the form lays out on its next layout request rather than here.
        Me.ResumeLayout(False)

    End Sub

End Class
