' A context menu that adds a "MacroSelector" item and pastes the text the user picks into the
' focused text box. It also builds fixed blocks of macro template text. When the item is clicked,
' the handler opens a FormMacroSelector dialog and hands it the settings tree, the form, the tree
' control and the node given to the constructor. It pastes the dialog's Result only if the dialog
' returns 0, the result is non-empty and the active control is a TextBox. The builder functions
' return one macro per line, either `{%GET_U(Group,Key)}` reads or `{%SET_U(Group,Key,Value)}`
' writes with a default value or a `|`-separated option list.
Imports BelvoRo.PdfControl
Imports System.Windows.Forms
Imports BelvoRo.ExceLib
Imports BelvoRo.Drawing
Imports System.Text
Imports BelvoRo.Text
Imports BelvoRo.WebControl
Imports BelvoRo.ZipLib
Imports eDocQRUty2
Public Class AppMacroMenuClass : Inherits BaseContextMenuClass
    ''' <summary>
    ''' The three fields are set once in the constructor and passed to the dialog on every click
    ''' without being changed, so every dialog opened from this menu sees the same settings, tree
    ''' control and node.
    ''' </summary>
    Private mSettingData As TreeDBClass
    Private mTreeCtrl As TreeAndPanelContorlForTreeDBClass
    Private mNode As TreeNode = Nothing
    ''' <summary>
    ''' aForm goes to the base class, which exposes it as mForm; the click handler uses mForm as the
    ''' dialog owner and as the source of the active control.
    ''' </summary>
    Public Sub New(aForm As Form, aSettingData As TreeDBClass, aTreeCtrl As TreeAndPanelContorlForTreeDBClass, aNode As TreeNode)
        MyBase.New(aForm)
        mSettingData = aSettingData
        mTreeCtrl = aTreeCtrl
        mNode = aNode
    End Sub
    ''' <summary>
    ''' Adds one item to mContextMenuStrip with the shortcut Ctrl+M. The item name "MacroSelector"
    ''' must match the string Custom01_Click tests, or clicks on the item do nothing.
    ''' </summary>
    Public Sub AddCustomMenuOfTextBox(vNode As TreeNode)
        AddMenu(AddressOf Custom01_Click, mContextMenuStrip.Items, "MacroSelector", "マクロセレクター(&M)", "", "", Keys.Control Or Keys.M, True)
    End Sub
    Private Sub Custom01_Click(sender As Object, e As EventArgs)
        Try
            ' Items that share this handler but have another Name are ignored. If sender is not a
            ' ToolStripItem, CType throws and the Catch below reports the error.
            If CType(sender, ToolStripItem).Name = "MacroSelector" Then
                Dim vFrmMacroSelector As New FormMacroSelector
                vFrmMacroSelector.SettingData = Me.mSettingData
                vFrmMacroSelector.Form = mForm
                vFrmMacroSelector.TreeCtrl = Me.mTreeCtrl
                vFrmMacroSelector.Node = Me.mNode
                ' Runs modally with mForm as owner, so the code after it runs only once the dialog
                ' is closed and its MyDialogResult and Result are set.
                vFrmMacroSelector.ShowDialog(mForm)
                ' AndAlso short-circuits, so nothing is pasted unless the dialog reports 0 and
                ' Result is non-empty; cancelling or picking nothing leaves the text box
                ' unchanged.
                If vFrmMacroSelector.MyDialogResult = 0 AndAlso vFrmMacroSelector.Result <> "" Then
                    ' The check compares the runtime type's simple name exactly, so a control
                    ' whose class derives from TextBox but has another name does not receive the
                    ' paste. GetActiveControl is called again below rather than reusing this
                    ' result.
                    If GetActiveControl(mForm.ActiveControl).GetType.Name = "TextBox" Then
                        PasteText(GetActiveControl(mForm.ActiveControl), vFrmMacroSelector.Result)
                    End If
                End If
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' here after its Result has been read.
                vFrmMacroSelector.Dispose()
                vFrmMacroSelector = Nothing
            End If
        Catch ex As Exception
            ' Any exception from building, showing or pasting is shown as a message box and not
            ' rethrown, so the menu stays usable after an error.
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds nine DocInfo read macros. Each line, including the last, ends with vbCrLf, so the
    ''' block can be placed before other text without joining onto it.
    ''' </summary>
    Private Function GetMacroStringOfGetDocumentInfo() As String
        Dim vTemp As String = ""
        vTemp &= "{%GET_U(DocInfo,Pages)}" & vbCrLf
        vTemp &= "{%GET_U(DocInfo,Version)}" & vbCrLf
        vTemp &= "{%GET_U(DocInfo,OriginalData)}" & vbCrLf
        vTemp &= "{%GET_U(DocInfo,DocType)}" & vbCrLf
        vTemp &= "{%GET_U(DocInfo,Permission)}" & vbCrLf
        vTemp &= "{%GET_U(DocInfo,ShowAnnotations)}" & vbCrLf
        vTemp &= "{%GET_U(DocInfo,Documents)}" & vbCrLf
        vTemp &= "{%GET_U(DocInfo,BinderColor)}" & vbCrLf
        vTemp &= "{%GET_U(DocInfo,BinderSize)}" & vbCrLf
        Return vTemp
    End Function
    ''' <summary>
    ''' Builds fourteen PageInfo read macros in the same one-per-line CRLF form as the DocInfo
    ''' block.
    ''' </summary>
    Private Function GetMacroStringOfGetPageInfo() As String
        Dim vTemp As String = ""
        vTemp &= "{%GET_U(PageInfo,Width)}" & vbCrLf
        vTemp &= "{%GET_U(PageInfo,Height)}" & vbCrLf
        vTemp &= "{%GET_U(PageInfo,PageType)}" & vbCrLf
        vTemp &= "{%GET_U(PageInfo,HorRes)}" & vbCrLf
        vTemp &= "{%GET_U(PageInfo,VerRes)}" & vbCrLf
        vTemp &= "{%GET_U(PageInfo,CompressType)}" & vbCrLf
        vTemp &= "{%GET_U(PageInfo,Annotations)}" & vbCrLf
        vTemp &= "{%GET_U(PageInfo,Degree)}" & vbCrLf
        vTemp &= "{%GET_U(PageInfo,OrgWidth)}" & vbCrLf
        vTemp &= "{%GET_U(PageInfo,OrgHeight)}" & vbCrLf
        vTemp &= "{%GET_U(PageInfo,OrgHorRes)}" & vbCrLf
        vTemp &= "{%GET_U(PageInfo,OrgVerRes)}" & vbCrLf
        vTemp &= "{%GET_U(PageInfo,ImageWidth)}" & vbCrLf
        vTemp &= "{%GET_U(PageInfo,ImageHeight)}" & vbCrLf
        Return vTemp
    End Function
    ''' <summary>
    ''' Builds two PageColorInfo read macros, Color and ImageDepth.
    ''' </summary>
    Private Function GetMacroStringOfGetPageColorInfo() As String
        Dim vTemp As String = ""
        vTemp &= "{%GET_U(PageColorInfo,Color)}" & vbCrLf
        vTemp &= "{%GET_U(PageColorInfo,ImageDepth)}" & vbCrLf
        Return vTemp
    End Function
    ''' <summary>
    ''' From here on, blocks are built with StringBuilder.AppendLine, which ends each line with
    ''' Environment.NewLine (CRLF on Windows). The lines therefore match the vbCrLf blocks above.
    ''' Each SET_U value is either a default, such as FontSize 120, or every allowed choice joined
    ''' by `|` for the user to trim to one.
    ''' </summary>
    Private Function GetMacroStringOfSetTextAnnotationAttribute() As String
        Dim vStrBuilder As New StringBuilder
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,Text,テキスト)}")
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,HorPos,0)}")
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,VerPos,0)}")
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,FontName,ＭＳ 明朝)}")
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,FontStyle,無し|イタリック|ボールド|下線|打ち消し線)}")
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,FontSize,120)}")
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,ForeColor,黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,BackColor,無し|黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,WordWrap,折り返さない|折り返す)}")
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,TextDirection,横書き|縦書き)}")
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,TextOrientation,0)}")
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,LineSpace,10)}")
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,TextSpacing,0)}")
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,TextTopMargin,17)}")
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,TextLeftMargin,17)}")
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,TextBottomMargin,17)}")
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,TextRightMargin,17)}")
        vStrBuilder.AppendLine("{%SET_U(TextAnnoSet,TextAutoResizeHeight,する|しない)}")
        Return vStrBuilder.ToString
    End Function
    ''' <summary>
    ''' Builds sixteen DateStampAnnoSet write macros. Several keys, such as TopField and StampDate,
    ''' end with a comma and no value, so the user must type that value in.
    ''' </summary>
    Private Function GetMacroStringOfSetDateStampAnnotationAttribute() As String
        Dim vStrBuilder As New StringBuilder
        vStrBuilder.AppendLine("{%SET_U(DateStampAnnoSet,HorPos,0)}")
        vStrBuilder.AppendLine("{%SET_U(DateStampAnnoSet,VerPos,0)}")
        vStrBuilder.AppendLine("{%SET_U(DateStampAnnoSet,Width,50)}")
        vStrBuilder.AppendLine("{%SET_U(DateStampAnnoSet,BorderColor,黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")
        vStrBuilder.AppendLine("{%SET_U(DateStampAnnoSet,TopField,)}")
        vStrBuilder.AppendLine("{%SET_U(DateStampAnnoSet,BottomField,)}")
        vStrBuilder.AppendLine("{%SET_U(DateStampAnnoSet,DateStyle,自動|手動)}")
        vStrBuilder.AppendLine("{%SET_U(DateStampAnnoSet,BasisYearStyle,する|しない)}")
        vStrBuilder.AppendLine("{%SET_U(DateStampAnnoSet,BasisYear,)}")
        vStrBuilder.AppendLine("{%SET_U(DateStampAnnoSet,DateField_FirstChar,)}")
        vStrBuilder.AppendLine("{%SET_U(DateStampAnnoSet,YearField,)}")
        vStrBuilder.AppendLine("{%SET_U(DateStampAnnoSet,MonthField,)}")
        vStrBuilder.AppendLine("{%SET_U(DateStampAnnoSet,DayField,)}")
        vStrBuilder.AppendLine("{%SET_U(DateStampAnnoSet,DateFormat,yy.mm.dd|yy.m.d|dd.mmm.yy|dd.mmm.yyyy)}")
        vStrBuilder.AppendLine("{%SET_U(DateStampAnnoSet,DateOrder,年月日|日月年)}")
        vStrBuilder.AppendLine("{%SET_U(DateStampAnnoSet,StampDate,)}")
        Return vStrBuilder.ToString
    End Function
    ''' <summary>
    ''' Builds six FusenAnnoSet write macros. Position and size all default to 0, and the fill color
    ''' is offered as a list of choices.
    ''' </summary>
    Private Function GetMacroStringOfSetFusenAnnotationAttribute() As String
        Dim vStrBuilder As New StringBuilder
        vStrBuilder.AppendLine("{%SET_U(FusenAnnoSet,HorPos,0)}")
        vStrBuilder.AppendLine("{%SET_U(FusenAnnoSet,VerPos,0)}")
        vStrBuilder.AppendLine("{%SET_U(FusenAnnoSet,Width,0)}")
        vStrBuilder.AppendLine("{%SET_U(FusenAnnoSet,Height,0)}")
        vStrBuilder.AppendLine("{%SET_U(FusenAnnoSet,FillColorFusen,赤|青|黄|緑|淡赤|淡青|淡黄|淡緑|白)}")
        vStrBuilder.AppendLine("{%SET_U(FusenAnnoSet,AutoResize,する|しない)}")
        Return vStrBuilder.ToString
    End Function
    ''' <summary>
    ''' Builds ten RectAnnoSet write macros with a 10 by 10 default size and a border width of 1.
    ''' </summary>
    Private Function GetMacroStringOfSetRectAnnotationAttribute() As String
        Dim vStrBuilder As New StringBuilder
        vStrBuilder.AppendLine("{%SET_U(RectAnnoSet,HorPos,0)}")
        vStrBuilder.AppendLine("{%SET_U(RectAnnoSet,VerPos,0)}")
        vStrBuilder.AppendLine("{%SET_U(RectAnnoSet,Width,10)}")
        vStrBuilder.AppendLine("{%SET_U(RectAnnoSet,Height,10)}")
        vStrBuilder.AppendLine("{%SET_U(RectAnnoSet,BorderStyle,する|しない)}")
        vStrBuilder.AppendLine("{%SET_U(RectAnnoSet,BorderWidth,1)}")
        vStrBuilder.AppendLine("{%SET_U(RectAnnoSet,BorderColor,黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")
        vStrBuilder.AppendLine("{%SET_U(RectAnnoSet,FillStyle,する|しない)}")
        vStrBuilder.AppendLine("{%SET_U(RectAnnoSet,FillColor,無し|黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")
        vStrBuilder.AppendLine("{%SET_U(RectAnnoSet,FillTransparent,する|しない)}")

        Return vStrBuilder.ToString
    End Function
    ''' <summary>
    ''' Uses the same ten keys and defaults as the RectAnnoSet block, under the ArcAnnoSet group
    ''' name.
    ''' </summary>
    Private Function GetMacroStringOfSetArcAnnotationAttribute() As String
        Dim vStrBuilder As New StringBuilder
        vStrBuilder.AppendLine("{%SET_U(ArcAnnoSet,HorPos,0)}")
        vStrBuilder.AppendLine("{%SET_U(ArcAnnoSet,VerPos,0)}")
        vStrBuilder.AppendLine("{%SET_U(ArcAnnoSet,Width,10)}")
        vStrBuilder.AppendLine("{%SET_U(ArcAnnoSet,Height,10)}")
        vStrBuilder.AppendLine("{%SET_U(ArcAnnoSet,BorderStyle,する|しない)}")
        vStrBuilder.AppendLine("{%SET_U(ArcAnnoSet,BorderWidth,1)}")
        vStrBuilder.AppendLine("{%SET_U(ArcAnnoSet,BorderColor,黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")
        vStrBuilder.AppendLine("{%SET_U(ArcAnnoSet,FillStyle,する|しない)}")
        vStrBuilder.AppendLine("{%SET_U(ArcAnnoSet,FillColor,無し|黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")
        vStrBuilder.AppendLine("{%SET_U(ArcAnnoSet,FillTransparent,する|しない)}")

        Return vStrBuilder.ToString
    End Function
    ''' <summary>
    ''' Builds ten LineAnnoSet write macros. HorVec and VerVec default to 10 instead of a width and
    ''' height, along with arrowhead and line-type option lists.
    ''' </summary>
    Private Function GetMacroStringOfSetLineAnnotationAttribute() As String
        Dim vStrBuilder As New StringBuilder
        vStrBuilder.AppendLine("{%SET_U(LineAnnoSet,HorPos,0)}")
        vStrBuilder.AppendLine("{%SET_U(LineAnnoSet,VerPos,0)}")
        vStrBuilder.AppendLine("{%SET_U(LineAnnoSet,HorVec,10)}")
        vStrBuilder.AppendLine("{%SET_U(LineAnnoSet,VerVec,10)}")
        vStrBuilder.AppendLine("{%SET_U(LineAnnoSet,BorderWidth,1)}")
        vStrBuilder.AppendLine("{%SET_U(LineAnnoSet,BorderColor,黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")
        vStrBuilder.AppendLine("{%SET_U(LineAnnoSet,BorderTransparent,する|しない)}")
        vStrBuilder.AppendLine("{%SET_U(LineAnnoSet,ArrowheadType,なし|始点のみ|終点のみ|両方)}")
        vStrBuilder.AppendLine("{%SET_U(LineAnnoSet,ArrowheadStyle,広いかさ|かさ|塗りつぶし)}")
        vStrBuilder.AppendLine("{%SET_U(LineAnnoSet,BorderType,実線|点線|破線|一点鎖線|二重線)}")

        Return vStrBuilder.ToString
    End Function
    ''' <summary>
    ''' Builds twenty-four LinkAnnoSet write macros. Only the keys that match the LinkType chosen by
    ''' the user are likely to matter, but every key is emitted so the user can delete the rest. Url
    ''' defaults to the scheme prefix alone.
    ''' </summary>
    Private Function GetMacroStringOfSetLinkAnnotationAttribute() As String
        Dim vStrBuilder As New StringBuilder
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,Caption,タイトル)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,HorPos,0)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,VerPos,0)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,ShowIcon,する|しない)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,Invisible,する|しない)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,AutoResize,する|しない)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,Tooltip,する|しない)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,Tooltip_String,ツールチップ)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,LinkType,このファイル|他のDocuWorksファイル|URL|他のファイル|メールアドレス)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,Url,https://)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,XdwPath,)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,XdwPath_Relative,絶対|相対)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,XdwLink,ページ|リンクアノテーション)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,PageFrom,DocuWorks文書|バインダー通し|内部DocuWorks文書)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,XdwNameInXbd,)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,XdwPage,1)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,LinkAtn_Title,)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,OtherFilePath,)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,OtherFilePath_Relative,絶対|相対)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,MailAddress,)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,FontName,ＭＳ 明朝)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,FontStyle,無し|イタリック|ボールド|下線|打ち消し線)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,FontSize,120)}")
        vStrBuilder.AppendLine("{%SET_U(LinkAnnoSet,ForeColor,黒|茶|緑|オリーブ|紺|紫|青緑|灰|銀|赤|黄緑|黄|青|赤紫|水|白)}")

        Return vStrBuilder.ToString
    End Function
    ''' <summary>
    ''' Unlike GetMacroStringOfSetBitmapAnnotationAttribute below, this block adds an ImagePath line
    ''' after the two position lines, with a sample path that must be replaced.
    ''' </summary>
    Private Function GetMacroStringOfSetBitmapAnnotationAttributeInitialData() As String
        Dim vStrBuilder As New StringBuilder
        vStrBuilder.AppendLine("{%SET_U(BitmapAnnoSet,HorPos,0)}")
        vStrBuilder.AppendLine("{%SET_U(BitmapAnnoSet,VerPos,0)}")
        vStrBuilder.AppendLine("{%SET_U(BitmapAnnoSet,ImagePath,C:\image.bmp)}")
        Return vStrBuilder.ToString
    End Function
    ''' <summary>
    ''' Emits only the two position lines, leaving out ImagePath.
    ''' </summary>
    Private Function GetMacroStringOfSetBitmapAnnotationAttribute() As String
        Dim vStrBuilder As New StringBuilder
        vStrBuilder.AppendLine("{%SET_U(BitmapAnnoSet,HorPos,0)}")
        vStrBuilder.AppendLine("{%SET_U(BitmapAnnoSet,VerPos,0)}")
        Return vStrBuilder.ToString
    End Function

    ''' <summary>
    ''' Builds seventeen read macros for QR results. String.Format turns the doubled braces into
    ''' literal braces. For example, with the key "Data" the format produces
    ''' `{%GET_U(QRコード読み取り1,1,Data)}`.
    ''' </summary>
    Private Function GetMacroStringOfGetQrResult() As String
        Dim vStrBuilder As New StringBuilder
        ' This group name fills `{0}` on every line and `1` is fixed as the second argument, so
        ' every line reads from the same named group at the same index.
        Const REPLACE_STRING As String = "QRコード読み取り1"
        Const MACRO_FROMAT As String = "{{%GET_U({0},1,{1})}}"
        vStrBuilder.AppendLine(String.Format(MACRO_FROMAT, REPLACE_STRING, "Data"))
        vStrBuilder.AppendLine(String.Format(MACRO_FROMAT, REPLACE_STRING, "DegreeForRotatePage"))
        ' The key strings are emitted exactly as written, so a key's spelling here is what the
        ' macro text will contain.
        vStrBuilder.AppendLine(String.Format(MACRO_FROMAT, REPLACE_STRING, "Dgree"))
        vStrBuilder.AppendLine(String.Format(MACRO_FROMAT, REPLACE_STRING, "Level"))
        vStrBuilder.AppendLine(String.Format(MACRO_FROMAT, REPLACE_STRING, "Version"))
        vStrBuilder.AppendLine(String.Format(MACRO_FROMAT, REPLACE_STRING, "LeftTopX"))
        vStrBuilder.AppendLine(String.Format(MACRO_FROMAT, REPLACE_STRING, "LeftTopY"))
        vStrBuilder.AppendLine(String.Format(MACRO_FROMAT, REPLACE_STRING, "LeftBottomX"))
        vStrBuilder.AppendLine(String.Format(MACRO_FROMAT, REPLACE_STRING, "LeftBottomY"))
        vStrBuilder.AppendLine(String.Format(MACRO_FROMAT, REPLACE_STRING, "RightTopX"))
        vStrBuilder.AppendLine(String.Format(MACRO_FROMAT, REPLACE_STRING, "RightTopY"))
        vStrBuilder.AppendLine(String.Format(MACRO_FROMAT, REPLACE_STRING, "RightBottomX"))
        vStrBuilder.AppendLine(String.Format(MACRO_FROMAT, REPLACE_STRING, "RightBottomY"))
        vStrBuilder.AppendLine(String.Format(MACRO_FROMAT, REPLACE_STRING, "SequenceNumber"))
        vStrBuilder.AppendLine(String.Format(MACRO_FROMAT, REPLACE_STRING, "TotalNumber"))
        vStrBuilder.AppendLine(String.Format(MACRO_FROMAT, REPLACE_STRING, "CheckDigit"))
        vStrBuilder.AppendLine(String.Format(MACRO_FROMAT, REPLACE_STRING, "Dpi"))

        Return vStrBuilder.ToString
    End Function

End Class
