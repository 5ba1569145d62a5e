' Reads the annotations on one page of a DocuWorks document and records each one whose type
' matches a handled case as a new node in a TreeDBClass settings tree, holding the annotation's
' attributes as control-style entries (a Type plus a Text, SelectedValue or Checked value). Import
' checks the page number, stores the base point, page and inside flag in fields, opens the
' document and passes each annotation to AddText, AddRect or AddStraightLine. Those three methods
' read the stored fields, so they only give meaningful output when called from Import. Each node
' gets a key unused among its siblings from CreateNodeThread. It also gets a display text unique
' across the whole batch tree from GetUniqueTextOfNoInAllNode, which searches recursively with
' ExistsUniqueTextInAllNode.
Option Strict On

Imports BelvoRo
Imports BelvoRo.DocuWorksAPI
Imports BelvoRo.DocuWorksAnnotation
Imports BelvoRo.DocuWorksAnnotation.PropertyOrigin

Public Class AppAnnotationImportClass
    ''' <summary>
    ''' Root settings tree. ThreadOfPath resolves both the batch thread and the target thread from
    ''' it on every annotation.
    ''' </summary>
    Private mSetting As TreeDBClass
    ''' <summary>
    ''' Path inside mSetting to the batch thread. The whole subtree under it is scanned so that
    ''' generated display texts do not repeat.
    ''' </summary>
    Private mBatchPath As String
    ''' <summary>
    ''' Base point string exactly as passed to Import. It is written unchanged into every node
    ''' created during that call.
    ''' </summary>
    Private mBasePoint As String
    ''' <summary>
    ''' Page is kept as the original string, not the parsed integer. For example "01" passes
    ''' validation as page 1, but "01" is what gets written to the Page entries.
    ''' </summary>
    Private mPage As String
    ''' <summary>
    ''' Written verbatim as the Checked value of each Inside entry. Nothing checks that it is "True"
    ''' or "False".
    ''' </summary>
    Private mInside As String

    ''' <summary>
    ''' Replacing the tree keeps the batch path given to the constructor. That path is resolved
    ''' against whichever tree is set when Import runs.
    ''' </summary>
    Public Property Setting() As TreeDBClass
        Get
            Return mSetting
        End Get
        Set(ByVal value As TreeDBClass)
            mSetting = value
        End Set
    End Property

    Public Sub New(ByVal aSetting As TreeDBClass, ByVal aBatchPath As String)
        Me.mSetting = aSetting
        Me.mBatchPath = aBatchPath
    End Sub

    ''' <summary>
    ''' aPage must parse as an integer of 1 or more; otherwise an exception is thrown before any
    ''' document is opened. New nodes go under the thread at aSettingPath. aOpenXdwName becomes the
    ''' document reference unless that thread is a page-loop node.
    ''' </summary>
    Public Sub Import(ByVal aFilePath As String, ByVal aSettingPath As String, ByVal aBasePoint As String, ByVal aPage As String, ByVal aInside As String, ByVal aOpenXdwName As String)
        Dim wPage As Integer = 1
        ' OrElse skips the range test when parsing fails. Together the two tests reject "abc", "0"
        ' and "-3" alike.
        If Not Integer.TryParse(aPage, wPage) OrElse wPage <= 0 Then
            Throw New Exception(String.Format("ページは1以上の整数を指定してください。指定された値 [{0}]", aPage))
        End If
        ' Stored before the document is opened so that the Add methods called in the loop below
        ' write this call's values.
        Me.mBasePoint = aBasePoint
        Me.mPage = aPage
        Me.mInside = aInside

        Dim dw As New BelvoRo.DocuWorks
        ' Using disposes the document even if an Add method throws. Nodes already added to the
        ' tree by then stay in place.
        Using xdw As BelvoRo.DocuWorksDocument = dw.OpenDocument(aFilePath)
            ' The parsed number is used directly as the index into Pages, so page 1 means
            ' Pages(1).
            Dim dwPage As DocuWorksPage = xdw.Pages(wPage)

            ' Annotations are handled in enumeration order, and that order fixes the numbering.
            ' For example, with no rectangles in the batch yet, the first rectangle becomes
            ' 矩形貼り付け1 and the next 矩形貼り付け2.
            For Each dwAnnotation As DocuWorksAnnotation In dwPage.Annotations
                ' 注釈のデフォルトの回転中心点である左上をベースポイントに設定
                dwAnnotation.ParentOrigin = New PropertyOrigin(aBasePoint).Value
                ' ParentOrigin is assigned above before dispatch, so the Add methods read position
                ' attributes after that change. A type value matching none of the cases is skipped
                ' and adds no node.
                Select Case dwAnnotation.Info.AnnotationType.Value
                    ' Each case resolves the batch and target threads again through ThreadOfPath,
                    ' once per annotation.
                    Case 32785
                        ' テキスト貼り付け
                        AddText(dwAnnotation, mSetting.ThreadOfPath(Me.mBatchPath), mSetting.ThreadOfPath(aSettingPath), aOpenXdwName)

                    Case 32829
                        ' 矩形貼り付け
                        AddRect(dwAnnotation, mSetting.ThreadOfPath(Me.mBatchPath), mSetting.ThreadOfPath(aSettingPath), aOpenXdwName)

                    Case 32828
                        ' 直線貼り付け
                        AddStraightLine(dwAnnotation, mSetting.ThreadOfPath(Me.mBatchPath), mSetting.ThreadOfPath(aSettingPath), aOpenXdwName)

                End Select
            Next

        End Using

    End Sub

    ''' <summary>
    ''' Adds a straight-line node under the target thread. Length values come from the attributes'
    ''' Ja strings, while enumerated values are cast to Integer and stored as decimal strings.
    ''' </summary>
    Private Sub AddStraightLine(ByVal aDwAnnotation As DocuWorksAnnotation, ByVal aBatchThread As TreeDBClass, ByVal aTargetThread As TreeDBClass, ByVal aOpenXdwName As String)
        ' CreateNodeThread returns a fresh child, so importing the same page twice adds a second
        ' node rather than overwriting the first.
        Dim parentThread As TreeDBClass = CreateNodeThread(aTargetThread, "PasteAnnoStraightLine")
        parentThread.AddData("Node", "ThreadType")
        ' The numbered text is unique over all Node threads in the batch tree, not only the
        ' target, e.g. 直線貼り付け3 if 1 and 2 already exist anywhere.
        parentThread.AddData(GetUniqueTextOfNoInAllNode(aBatchThread, "直線貼り付け"), "Text")
        parentThread.AddData("PasteAnnoLine16", "ImageKey")
        parentThread.AddData("PasteAnnoLine16", "SelectedImageKey")
        parentThread.AddData("", "StateImageKey")
        parentThread.AddData("False", "IsExpanded")
        ' The Tag value equals the key of the child thread created next, which holds the control
        ' entries. The page-loop check below reads another node's data by the same Tag-to-thread
        ' pattern.
        parentThread.AddData("PasteAnnoStraightLineType", "Tag")
        Dim basicThread As TreeDBClass = parentThread.CreateThread("PasteAnnoStraightLineType")
        ' 開く文書
        Dim childThread As TreeDBClass = basicThread.CreateThread("cboPasteAnnoStraightLineOpenReference")
        childThread.AddData("ComboBox", "Type")
        ' When the target is a page-loop node, its own open-reference selection is copied instead
        ' of aOpenXdwName, so both entries name the same document.
        If aTargetThread.DataValue("Tag") = "LoopXdwPageType" Then
            childThread.AddData(aTargetThread.Thread("LoopXdwPageType").Thread("cboLoopXdwPageOpenReference").DataValue("SelectedValue"), "SelectedValue")
        Else
            childThread.AddData(aOpenXdwName, "SelectedValue")
        End If
        childThread = Nothing
        ' 内外
        childThread = basicThread.CreateThread("chkPasteAnnoStraightLineInside")
        childThread.AddData("CheckBox", "Type")
        ' Inside takes the flag passed to Import, shared by every annotation on the page.
        childThread.AddData(mInside, "Checked")
        ' 保存
        childThread = basicThread.CreateThread("chkPasteAnnoStraightLineHold")
        childThread.AddData("CheckBox", "Type")
        ' Hold is always written as unchecked, whatever the source annotation holds.
        childThread.AddData("False", "Checked")
        ' ベースポイント
        childThread = basicThread.CreateThread("cboPasteAnnoStraightLineBasePoint")
        childThread.AddData("ComboBox", "Type")
        childThread.AddData(Me.mBasePoint, "SelectedValue")
        ' ページ
        childThread = basicThread.CreateThread("txtPasteAnnoStraightLinePage")
        childThread.AddData("TextBox", "Type")
        childThread.AddData(Me.mPage, "Text")
        ' X
        childThread = basicThread.CreateThread("txtPasteAnnoStraightLineX")
        childThread.AddData("TextBox", "Type")
        ' X and Y use the Ja string form of the origin-based positions, written to TextBox entries
        ' as they are.
        childThread.AddData(aDwAnnotation.Attributes.HorPosOrigin.Ja, "Text")
        ' Y
        childThread = basicThread.CreateThread("txtPasteAnnoStraightLineY")
        childThread.AddData("TextBox", "Type")
        childThread.AddData(aDwAnnotation.Attributes.VerPosOrigin.Ja, "Text")
        ' 水平長さ
        childThread = basicThread.CreateThread("txtPasteAnnoStraightLineHorVec")
        childThread.AddData("TextBox", "Type")
        ' The line's extent is stored as its horizontal and vertical vector components, not as a
        ' start and end point.
        childThread.AddData(aDwAnnotation.Attributes.HorVec.Ja, "Text")
        ' 垂直幅
        childThread = basicThread.CreateThread("txtPasteAnnoStraightLineVerVec")
        childThread.AddData("TextBox", "Type")
        childThread.AddData(aDwAnnotation.Attributes.VerVec.Ja, "Text")
        ' 色
        childThread = basicThread.CreateThread("cboPasteAnnoStraightLineBorderColor")
        childThread.AddData("ComboBox", "Type")
        ' Enumerated colour and border type are stored as integer strings so they can be compared
        ' with SelectedValue strings.
        childThread.AddData(CType(aDwAnnotation.Attributes.BorderColor.Value, Integer).ToString, "SelectedValue")
        ' 線種
        childThread = basicThread.CreateThread("cboPasteAnnoStraightLineBorderType")
        childThread.AddData("ComboBox", "Type")
        childThread.AddData(CType(aDwAnnotation.Attributes.BorderType.Value, Integer).ToString, "SelectedValue")
        ' 透過
        childThread = basicThread.CreateThread("chkPasteAnnoStraightLineBorderTransparent")
        childThread.AddData("CheckBox", "Type")
        ' Only XDW_TOGGLE.On yields "True"; any other value is recorded as "False".
        If aDwAnnotation.Attributes.BorderTransparent.Value = XDW_TOGGLE.On Then
            childThread.AddData("True", "Checked")
        Else
            childThread.AddData("False", "Checked")
        End If
        childThread = Nothing
        ' 幅
        childThread = basicThread.CreateThread("txtPasteAnnoStraightLineBorderWidth")
        childThread.AddData("TextBox", "Type")
        ' Border width is cast to Integer before conversion, unlike the Ja strings used for the
        ' geometry entries.
        childThread.AddData(CType(aDwAnnotation.Attributes.BorderWidth.Value, Integer).ToString, "Text")
        ' 矢印の種類
        childThread = basicThread.CreateThread("cboPasteAnnoStraightLineArrowheadStyle")
        childThread.AddData("ComboBox", "Type")
        ' Arrowhead style and shape are stored as integer strings in the same way as colour and
        ' border type.
        childThread.AddData(CType(aDwAnnotation.Attributes.ArrowheadStyle.Value, Integer).ToString, "SelectedValue")
        ' 矢印の形状
        childThread = basicThread.CreateThread("cboPasteAnnoStraightLineArrowheadType")
        childThread.AddData("ComboBox", "Type")
        childThread.AddData(CType(aDwAnnotation.Attributes.ArrowheadType.Value, Integer).ToString, "SelectedValue")


    End Sub

    ''' <summary>
    ''' Adds a rectangle node with the same layout as the straight-line node, but with width,
    ''' height, border and fill entries in place of vectors and arrowheads.
    ''' </summary>
    Private Sub AddRect(ByVal aDwAnnotation As DocuWorksAnnotation, ByVal aBatchThread As TreeDBClass, ByVal aTargetThread As TreeDBClass, ByVal aOpenXdwName As String)
        Dim parentThread As TreeDBClass = CreateNodeThread(aTargetThread, "PasteAnnoRect")
        ' Nodeの追加
        parentThread.AddData("Node", "ThreadType")
        ' Numbering is counted per base text, so rectangles and lines are numbered independently
        ' of each other.
        parentThread.AddData(GetUniqueTextOfNoInAllNode(aBatchThread, "矩形貼り付け"), "Text")
        parentThread.AddData("PasteAnnoRect16", "ImageKey")
        parentThread.AddData("PasteAnnoRect16", "SelectedImageKey")
        parentThread.AddData("", "StateImageKey")
        parentThread.AddData("False", "IsExpanded")
        parentThread.AddData("PasteAnnoRectType", "Tag")
        ' 基本データ作成
        Dim basicThread As TreeDBClass = parentThread.CreateThread("PasteAnnoRectType")
        ' 開く文書
        Dim childThread As TreeDBClass = basicThread.CreateThread("cboPasteAnnoRectOpenReference")
        childThread.AddData("ComboBox", "Type")
        ' Same page-loop rule as for lines: a page-loop target supplies its own document
        ' selection.
        If aTargetThread.DataValue("Tag") = "LoopXdwPageType" Then
            childThread.AddData(aTargetThread.Thread("LoopXdwPageType").Thread("cboLoopXdwPageOpenReference").DataValue("SelectedValue"), "SelectedValue")
        Else
            childThread.AddData(aOpenXdwName, "SelectedValue")
        End If
        childThread = Nothing
        ' 内外
        childThread = basicThread.CreateThread("chkPasteAnnoRectInside")
        childThread.AddData("CheckBox", "Type")
        childThread.AddData(mInside, "Checked")
        ' 保存
        childThread = basicThread.CreateThread("chkPasteAnnoRectHold")
        childThread.AddData("CheckBox", "Type")
        childThread.AddData("False", "Checked")
        ' ベースポイント
        childThread = basicThread.CreateThread("cboPasteAnnoRectBasePoint")
        childThread.AddData("ComboBox", "Type")
        childThread.AddData(Me.mBasePoint, "SelectedValue")
        ' ページ
        childThread = basicThread.CreateThread("txtPasteAnnoRectPage")
        childThread.AddData("TextBox", "Type")
        childThread.AddData(Me.mPage, "Text")
        ' X
        childThread = basicThread.CreateThread("txtPasteAnnoRectX")
        childThread.AddData("TextBox", "Type")
        childThread.AddData(aDwAnnotation.Attributes.HorPosOrigin.Ja, "Text")
        ' Y
        childThread = basicThread.CreateThread("txtPasteAnnoRectY")
        childThread.AddData("TextBox", "Type")
        childThread.AddData(aDwAnnotation.Attributes.VerPosOrigin.Ja, "Text")
        ' 幅
        childThread = basicThread.CreateThread("txtPasteAnnoRectWidth")
        childThread.AddData("TextBox", "Type")
        ' Width and Height here are the rectangle's size. The next width entry is the border
        ' width, which is read from a different attribute.
        childThread.AddData(aDwAnnotation.Attributes.Width.Ja, "Text")
        ' 高さ
        childThread = basicThread.CreateThread("txtPasteAnnoRectHeight")
        childThread.AddData("TextBox", "Type")
        childThread.AddData(aDwAnnotation.Attributes.Height.Ja, "Text")
        ' 幅
        childThread = basicThread.CreateThread("txtPasteAnnoRectBorderWidth")
        childThread.AddData("TextBox", "Type")
        childThread.AddData(CType(aDwAnnotation.Attributes.BorderWidth.Value, Integer).ToString, "Text")
        ' 色
        childThread = basicThread.CreateThread("cboPasteAnnoRectBorderColor")
        childThread.AddData("ComboBox", "Type")
        childThread.AddData(CType(aDwAnnotation.Attributes.BorderColor.Value, Integer).ToString, "SelectedValue")
        ' 枠あり
        childThread = basicThread.CreateThread("chkPasteAnnoRectBorder")
        childThread.AddData("CheckBox", "Type")
        ' BorderStyle On marks the frame as present. Any other value leaves the checkbox
        ' unchecked.
        If aDwAnnotation.Attributes.BorderStyle.Value = XDW_TOGGLE.On Then
            childThread.AddData("True", "Checked")
        Else
            childThread.AddData("False", "Checked")
        End If
        childThread = Nothing
        ' 塗つぶしあり
        childThread = basicThread.CreateThread("chkPasteAnnoRectFill")
        childThread.AddData("CheckBox", "Type")
        ' Fill presence, fill colour and fill transparency are recorded separately, so a fill
        ' colour is kept even when fill is off.
        If aDwAnnotation.Attributes.FillStyle.Value = XDW_TOGGLE.On Then
            childThread.AddData("True", "Checked")
        Else
            childThread.AddData("False", "Checked")
        End If
        childThread = Nothing
        ' 塗つぶし色
        childThread = basicThread.CreateThread("cboPasteAnnoRectFillColor")
        childThread.AddData("ComboBox", "Type")
        childThread.AddData(CType(aDwAnnotation.Attributes.FillColor.Value, Integer).ToString, "SelectedValue")
        ' 透過
        childThread = basicThread.CreateThread("chkPasteAnnoRectFillTransparent")
        childThread.AddData("CheckBox", "Type")
        If aDwAnnotation.Attributes.FillTransparent.Value = XDW_TOGGLE.On Then
            childThread.AddData("True", "Checked")
        Else
            childThread.AddData("False", "Checked")
        End If
        childThread = Nothing

    End Sub

    ''' <summary>
    ''' Adds a text node. Besides the plain entries it builds a list-view structure for the font
    ''' settings, and it changes the annotation's orientation to 0 after recording it.
    ''' </summary>
    Private Sub AddText(ByVal aDwAnnotation As DocuWorksAnnotation, ByVal aBatchThread As TreeDBClass, ByVal aTargetThread As TreeDBClass, ByVal aOpenXdwName As String)
        Dim parentThread As TreeDBClass = CreateNodeThread(aTargetThread, "PasteAnnoText")
        parentThread.AddData("Node", "ThreadType")
        parentThread.AddData(GetUniqueTextOfNoInAllNode(aBatchThread, "テキスト貼り付け"), "Text")
        parentThread.AddData("PasteAnnoText16", "ImageKey")
        parentThread.AddData("PasteAnnoText16", "SelectedImageKey")
        parentThread.AddData("", "StateImageKey")
        parentThread.AddData("False", "IsExpanded")
        parentThread.AddData("PasteAnnoTextType", "Tag")
        Dim basicThread As TreeDBClass = parentThread.CreateThread("PasteAnnoTextType")

        ' フォーマット
        Dim childThread As TreeDBClass = basicThread.CreateThread("txtPasteAnnoTextFormat")
        childThread.AddData("TextBox", "Type")
        ' The annotation's raw text is stored as the format entry without any conversion.
        childThread.AddData(aDwAnnotation.Attributes.Text.Value, "Text")
        ' ページ
        childThread = basicThread.CreateThread("txtPasteAnnoTextPage")
        childThread.AddData("TextBox", "Type")
        childThread.AddData(Me.mPage, "Text")
        ' 開く文書
        childThread = basicThread.CreateThread("cboPasteAnnoTextOpenReference")
        childThread.AddData("ComboBox", "Type")
        ' A page-loop target supplies its own document selection, as for the other kinds.
        If aTargetThread.DataValue("Tag") = "LoopXdwPageType" Then
            childThread.AddData(aTargetThread.Thread("LoopXdwPageType").Thread("cboLoopXdwPageOpenReference").DataValue("SelectedValue"), "SelectedValue")
        Else
            childThread.AddData(aOpenXdwName, "SelectedValue")
        End If
        childThread = Nothing
        ' 背景色
        childThread = basicThread.CreateThread("cboPasteAnnoTextBackColor")
        childThread.AddData("ComboBox", "Type")
        ' Background and foreground colours are stored as integer strings for combo matching.
        childThread.AddData(CType(aDwAnnotation.Attributes.BackColor.Value, Integer).ToString, "SelectedValue")
        ' 前景色
        childThread = basicThread.CreateThread("cboPasteAnnoTextForeColor")
        childThread.AddData("ComboBox", "Type")
        childThread.AddData(CType(aDwAnnotation.Attributes.ForeColor.Value, Integer).ToString, "SelectedValue")
        ' 内外
        childThread = basicThread.CreateThread("chkPasteAnnoTextInside")
        childThread.AddData("CheckBox", "Type")
        childThread.AddData(mInside, "Checked")
        ' 保存
        childThread = basicThread.CreateThread("chkPasteAnnoTextHold")
        childThread.AddData("CheckBox", "Type")
        childThread.AddData("False", "Checked")
        ' ベースポイント
        childThread = basicThread.CreateThread("cboPasteAnnoTextBasePoint")
        childThread.AddData("ComboBox", "Type")
        childThread.AddData(Me.mBasePoint, "SelectedValue")
        ' X
        childThread = basicThread.CreateThread("txtPasteAnnoTextX")
        childThread.AddData("TextBox", "Type")
        childThread.AddData(aDwAnnotation.Attributes.HorPosOrigin.Ja, "Text")
        ' Y
        childThread = basicThread.CreateThread("txtPasteAnnoTextY")
        childThread.AddData("TextBox", "Type")
        childThread.AddData(aDwAnnotation.Attributes.VerPosOrigin.Ja, "Text")
        ' フォント
        Dim livThread As TreeDBClass = basicThread.CreateThread("livPasteAnnoTextFont")
        livThread.AddData("ListView", "Type")
        Dim columnHeaderThread As TreeDBClass = livThread.CreateThread("ColumnHeader")
        ' 名前
        Dim columnThread As TreeDBClass = columnHeaderThread.CreateThread("0")
        columnThread.AddData("Name", "Name")
        columnThread.AddData("名前", "Text")
        columnThread.AddData("160", "Width")
        columnThread.AddData("0", "TextAlign")
        columnThread.AddData("-1", "ImageIndex")
        ' 値
        columnThread = columnHeaderThread.CreateThread("1")
        columnThread.AddData("Value", "Name")
        columnThread.AddData("値", "Text")
        columnThread.AddData("200", "Width")
        columnThread.AddData("0", "TextAlign")
        columnThread.AddData("-1", "ImageIndex")
        ' フォント名
        Dim listViewItemThread As TreeDBClass = livThread.CreateThread("ListViewItem")
        ' Each item uses its label as key and Text, is unchecked, and has a SubItem holding the
        ' label under its own key and the attribute under "Value".
        Dim subItemThread As TreeDBClass = listViewItemThread.CreateThread("フォント名")
        subItemThread.AddData("フォント名", "Text")
        subItemThread.AddData("False", "Checked")
        childThread = subItemThread.CreateThread("SubItem")
        childThread.AddData("フォント名", "フォント名")
        childThread.AddData(aDwAnnotation.Attributes.FontName.Value, "Value")

        ' フォントサイズ
        subItemThread = listViewItemThread.CreateThread("フォントサイズ")
        subItemThread.AddData("フォントサイズ", "Text")
        subItemThread.AddData("False", "Checked")
        childThread = subItemThread.CreateThread("SubItem")
        childThread.AddData("フォントサイズ", "フォントサイズ")
        ' Font size is stored in Ja string form, like the geometry entries.
        childThread.AddData(aDwAnnotation.Attributes.FontSize.Ja, "Value")
        ' 太字
        subItemThread = listViewItemThread.CreateThread("太字")
        subItemThread.AddData("太字", "Text")
        subItemThread.AddData("False", "Checked")
        childThread = subItemThread.CreateThread("SubItem")
        childThread.AddData("太字", "太字")
        ' Bold, italic, strike-out and underline each become "True" only for XDW_TOGGLE.On.
        If aDwAnnotation.Attributes.FontStyleBold.Value = XDW_TOGGLE.On Then
            childThread.AddData("True", "Value")
        Else
            childThread.AddData("False", "Value")
        End If
        childThread = Nothing
        ' 斜体
        subItemThread = listViewItemThread.CreateThread("斜体")
        subItemThread.AddData("斜体", "Text")
        subItemThread.AddData("False", "Checked")
        childThread = subItemThread.CreateThread("SubItem")
        childThread.AddData("斜体", "斜体")
        If aDwAnnotation.Attributes.FontStyleItalic.Value = XDW_TOGGLE.On Then
            childThread.AddData("True", "Value")
        Else
            childThread.AddData("False", "Value")
        End If
        childThread = Nothing
        ' 取り消し線
        subItemThread = listViewItemThread.CreateThread("取り消し線")
        subItemThread.AddData("取り消し線", "Text")
        subItemThread.AddData("False", "Checked")
        childThread = subItemThread.CreateThread("SubItem")
        childThread.AddData("取り消し線", "取り消し線")
        If aDwAnnotation.Attributes.FontStyleStrikeOut.Value = XDW_TOGGLE.On Then
            childThread.AddData("True", "Value")
        Else
            childThread.AddData("False", "Value")
        End If
        childThread = Nothing
        ' 下線
        subItemThread = listViewItemThread.CreateThread("下線")
        subItemThread.AddData("下線", "Text")
        subItemThread.AddData("False", "Checked")
        childThread = subItemThread.CreateThread("SubItem")
        childThread.AddData("下線", "下線")
        If aDwAnnotation.Attributes.FontStyleUnderline.Value = XDW_TOGGLE.On Then
            childThread.AddData("True", "Value")
        Else
            childThread.AddData("False", "Value")
        End If
        childThread = Nothing
        ' 文字セット
        subItemThread = listViewItemThread.CreateThread("文字セット")
        subItemThread.AddData("文字セット", "Text")
        subItemThread.AddData("False", "Checked")
        childThread = subItemThread.CreateThread("SubItem")
        childThread.AddData("文字セット", "文字セット")
        ' Character set is stored as its integer value in string form.
        childThread.AddData(CType(aDwAnnotation.Attributes.FontCharSet.Value, Integer).ToString, "Value")
        ' テキスト左マージン
        childThread = basicThread.CreateThread("txtPasteAnnoTextLeftMargin")
        childThread.AddData("TextBox", "Type")
        childThread.AddData(aDwAnnotation.Attributes.TextLeftMargin.Ja, "Text")
        ' テキスト下マージン
        childThread = basicThread.CreateThread("txtPasteAnnoTextBottomMargin")
        childThread.AddData("TextBox", "Type")
        childThread.AddData(aDwAnnotation.Attributes.TextBottomMargin.Ja, "Text")
        ' テキスト右マージン
        childThread = basicThread.CreateThread("txtPasteAnnoTextRightMargin")
        childThread.AddData("TextBox", "Type")
        childThread.AddData(aDwAnnotation.Attributes.TextRightMargin.Ja, "Text")
        ' テキスト上マージン
        childThread = basicThread.CreateThread("txtPasteAnnoTextTopMargin")
        childThread.AddData("TextBox", "Type")
        childThread.AddData(aDwAnnotation.Attributes.TextTopMargin.Ja, "Text")
        ' 文字間隔
        childThread = basicThread.CreateThread("txtPasteAnnoTextSpacing")
        childThread.AddData("TextBox", "Type")
        childThread.AddData(aDwAnnotation.Attributes.TextSpacing.Ja, "Text")
        ' 行送り
        childThread = basicThread.CreateThread("txtPasteAnnoTextLineSpace")
        childThread.AddData("TextBox", "Type")
        childThread.AddData(aDwAnnotation.Attributes.LineSpace.Ja, "Text")
        ' 傾斜角度
        childThread = basicThread.CreateThread("txtPasteAnnoTextOrientation")
        childThread.AddData("TextBox", "Type")
        ' The current angle is recorded here, before it is reset below. Moving the reset above
        ' this entry would make it always record 0.
        childThread.AddData(CType(aDwAnnotation.Attributes.TextOrientation.Value, Integer).ToString, "Text")
        ' 貼り付け時、回転角を0にする
        If aDwAnnotation.Attributes.TextOrientation.Value <> 0 Then
            aDwAnnotation.Attributes.TextOrientation.Value = 0
        End If
        ' 方向
        childThread = basicThread.CreateThread("cboPasteAnnoTextDirection")
        childThread.AddData("ComboBox", "Type")
        childThread.AddData(CType(aDwAnnotation.Attributes.TextDirection.Value, Integer).ToString, "SelectedValue")
        ' 自動改行幅を設定する
        childThread = basicThread.CreateThread("chkPasteAnnoTextWordWrapAutoHeight")
        childThread.AddData("CheckBox", "Type")
        If aDwAnnotation.Attributes.TextAutoResizeHeight.Value = XDW_TOGGLE.On Then
            childThread.AddData("True", "Checked")
        Else
            childThread.AddData("False", "Checked")
        End If
        childThread = Nothing
        ' 自動改行幅の高さ
        childThread = basicThread.CreateThread("txtPasteAnnoTextWordWrapHeight")
        childThread.AddData("TextBox", "Type")
        ' Height is filled only when wrapping is on and automatic height is off. For example, Wrap
        ' with TextAutoResizeHeight On gives an empty string, and no wrap gives an empty string
        ' too.
        If aDwAnnotation.Attributes.WordWrap.Value = XDW_WW.Wrap AndAlso aDwAnnotation.Attributes.TextAutoResizeHeight.Value = XDW_TOGGLE.Off Then
            childThread.AddData(aDwAnnotation.Attributes.Height.Ja, "Text")
        Else
            childThread.AddData("", "Text")
        End If
        childThread = Nothing
        ' 自動改行幅の幅
        childThread = basicThread.CreateThread("txtPasteAnnoTextWordWrapWidth")
        childThread.AddData("TextBox", "Type")
        ' Width is filled whenever wrapping is on, whatever the automatic height setting.
        If aDwAnnotation.Attributes.WordWrap.Value = XDW_WW.Wrap Then
            childThread.AddData(aDwAnnotation.Attributes.Width.Ja, "Text")
        Else
            childThread.AddData("", "Text")
        End If
        childThread = Nothing
        ' 自動改行
        childThread = basicThread.CreateThread("chkPasteAnnoTextWordWrap")
        childThread.AddData("CheckBox", "Type")
        If aDwAnnotation.Attributes.WordWrap.Value = XDW_WW.Wrap Then
            childThread.AddData("True", "Checked")
        Else
            childThread.AddData("False", "Checked")
        End If
        childThread = Nothing
        ' タブ
        childThread = basicThread.CreateThread("TabPasteAnnoText")
        childThread.AddData("Tab", "Type")
        ' The tab entry always starts on the first tab, index 0.
        childThread.AddData("0", "SelectedIndex")

    End Sub

    ''' <summary>
    ''' Returns a new child of aThread whose key is not yet used. A free base name is used as it is;
    ''' otherwise the smallest free suffix from 0 is appended. For example, if PasteAnnoRect and
    ''' PasteAnnoRect0 exist, the result is PasteAnnoRect1.
    ''' </summary>
    Private Function CreateNodeThread(ByVal aThread As TreeDBClass, ByVal aBaseName As String) As TreeDBClass
        Dim resultThread As TreeDBClass
        Dim wIndex As Integer = 0
        ' The suffix loop runs only when the plain name is taken. That is why the first duplicate
        ' gets suffix 0 rather than 1.
        If aThread.Exists(aBaseName) Then
            While aThread.Exists(aBaseName & wIndex)
                wIndex += 1
            End While
            Dim newName As String = aBaseName & wIndex
            resultThread = aThread.CreateThread(newName)
        Else
            resultThread = aThread.CreateThread(aBaseName)
        End If
        Return resultThread
    End Function

    ''' <summary>
    ''' Tries aName1, aName2 and so on until no Node in the tree has that text. Each try rescans the
    ''' whole tree, so the cost grows with tree size times the count already used.
    ''' </summary>
    Private Function GetUniqueTextOfNoInAllNode(ByVal aThread As TreeDBClass, ByVal aName As String) As String
        Dim no As Integer = 1
        Do While (ExistsUniqueTextInAllNode(aThread, aName & no))
            no += 1
        Loop
        Return aName & no
    End Function

    ''' <summary>
    ''' Walks aThread's keys. Child threads whose ThreadType is "Node" are searched recursively, and
    ''' other child threads, such as control-entry threads, are not entered. A plain data key "Text"
    ''' equal to aName means a match.
    ''' </summary>
    Private Function ExistsUniqueTextInAllNode(ByVal aThread As TreeDBClass, ByVal aName As String) As Boolean
        For Each key As String In aThread.Keys()
            ' Only an alias for aThread; it is the same object on every pass.
            Dim targetThread As TreeDBClass = aThread
            If targetThread.DataType(key) = TreeDBClass.eDataType.Thread Then
                If targetThread.Thread(key).DataValue("ThreadType") = "Node" Then
                    ' ノードの場合は再起呼び出し（名前が存在する場合は true を返す）
                    If ExistsUniqueTextInAllNode(targetThread.Thread(key), aName) = True Then
                        Return True
                    End If
                End If
            Else
                ' Only the exact data key "Text" is compared, so a matching value stored under
                ' another key does not count. The Text of the thread passed in at the top is
                ' checked as well.
                If key = "Text" AndAlso targetThread.DataValue("Text") = aName Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

End Class
