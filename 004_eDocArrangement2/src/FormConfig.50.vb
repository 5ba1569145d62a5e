' Fills the straight-line annotation settings panel of the configuration form with its default
' values and choice lists, and keeps the border-color swatch panel in step with the color combo
' box. The initializer takes its open-name choices and page default from tags found under the
' parent of the given tree node, then loads fixed lists for base point, line type and arrowheads.
' After the color list is loaded and bound, the initializer calls the SelectedIndexChanged handler
' itself so the swatch shows the default. Committing the "カスタム" entry, or clicking the swatch,
' goes through the shared ColorPanel_MouseClick with this panel and combo.
Option Explicit On

Imports eDocArrangement2Lib

Imports BelvoRo.QrUtility

Imports Microsoft.Office.Interop
Imports Microsoft.Win32

Imports System.Data.OleDb

Imports System.Security.Cryptography

Imports System.Drawing.Imaging

Imports BelvoRo.Icon16x16
Imports BelvoRo.DocuWorks

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

#Region "メンバー変数"

#End Region

#Region "設定値の初期化"

    ''' <summary>
    ''' vNode must have a parent, since both tag lookups start from vNode.Parent; vCurrnetPath is
    ''' only passed on to the custom-color setup.
    ''' </summary>
    Private Sub InitializeControlOnPanelPasteAnnoStraightLineType(ByVal vNode As TreeNode, ByVal vCurrnetPath As TreeDBClass)

        '開くキー一覧の初期化
        Dim vOpenNames As New ArrayList
        ' The DocuWorks open-name placeholder is added first, so it comes ahead of every open name
        ' found by the tag search.
        vOpenNames.Add("{%DW_GET(OpenName)}")
        Call mTreeCtrl.FindTagAllEnumerateNames("OpenXdwType", vNode.Parent, vOpenNames)
        Dim vOpenNamesComboCtrl As ComboBoxClass = New ComboBoxClass(Me.cboPasteAnnoStraightLineOpenReference)
        For Each vOpenName As String In vOpenNames
            Call vOpenNamesComboCtrl.AddItem(vOpenName)
        Next
        Call vOpenNamesComboCtrl.BindData(Nothing, ComboBoxClass.SelectType.selectedValue)
        vOpenNamesComboCtrl = Nothing

        '次ページコメントの表示
        Dim vPageText As ArrayList = New ArrayList
        ' If any LoopXdwPageType name is found from the parent, the page defaults to the
        ' loop-count placeholder so the line goes on each looped page; with none found it defaults
        ' to page 1.
        Call Me.mTreeCtrl.FindTagEnumerateNames("LoopXdwPageType", vNode.Parent, vPageText)
        If vPageText.Count > 0 Then
            Me.txtPasteAnnoStraightLinePage.Text = "{%DW_GET(PageLoopCount)}"
        Else
            Me.txtPasteAnnoStraightLinePage.Text = "1"
        End If

        Me.txtPasteAnnoStraightLineY.Text = "0"
        Me.txtPasteAnnoStraightLineX.Text = "0"

        Dim vBasePointCtrl As ComboBoxClass = New ComboBoxClass(Me.cboPasteAnnoStraightLineBasePoint)
        Call vBasePointCtrl.AddItem("左上")
        Call vBasePointCtrl.AddItem("右上")
        Call vBasePointCtrl.AddItem("左下")
        Call vBasePointCtrl.AddItem("右下")
        Call vBasePointCtrl.BindData("左上")

        Me.chkPasteAnnoStraightLineHold.Checked = False
        Me.chkPasteAnnoStraightLineInside.Checked = True

        Me.txtPasteAnnoStraightLineHorVec.Text = ""
        Me.txtPasteAnnoStraightLineVerVec.Text = ""

        Dim vBorderColorCtrl As ComboBoxClass = New ComboBoxClass(Me.cboPasteAnnoStraightLineBorderColor)
        Call vBorderColorCtrl.AddItem(CInt(0), "黒")
        Call vBorderColorCtrl.AddItem(CInt(8388608), "茶")
        Call vBorderColorCtrl.AddItem(CInt(32768), "緑")
        Call vBorderColorCtrl.AddItem(CInt(8421376), "オリーブ")
        Call vBorderColorCtrl.AddItem(CInt(128), "紺")
        Call vBorderColorCtrl.AddItem(CInt(8388736), "紫")
        Call vBorderColorCtrl.AddItem(CInt(32896), "青緑")
        Call vBorderColorCtrl.AddItem(CInt(8421504), "灰")
        Call vBorderColorCtrl.AddItem(CInt(12632256), "銀")
        Call vBorderColorCtrl.AddItem(CInt(16711680), "赤")
        Call vBorderColorCtrl.AddItem(CInt(65280), "黄緑")
        Call vBorderColorCtrl.AddItem(CInt(16776960), "黄")
        Call vBorderColorCtrl.AddItem(CInt(255), "青")
        Call vBorderColorCtrl.AddItem(CInt(16711935), "赤紫")
        Call vBorderColorCtrl.AddItem(CInt(65535), "水")
        Call vBorderColorCtrl.AddItem(CInt(16777215), "白")
        ' The custom-color setup runs after the fixed colors and before BindData, so its entry is
        ' already in the list when the default is chosen.
        Call Me.SetColorComboBoxCustom(vBorderColorCtrl, vCurrnetPath, "\PasteAnnoStraightLineType\cboPasteAnnoStraightLineBorderColor")
        Call vBorderColorCtrl.BindData(CInt(0))
        ' Called by hand so the swatch matches the bound default of 0 (black) even if binding
        ' raised no change event.
        Call Me.cboPasteAnnoStraightLineBorderColor_SelectedIndexChanged(Nothing, Nothing)

        Me.txtPasteAnnoStraightLineBorderWidth.Text = ""

        Me.chkPasteAnnoStraightLineBorderTransparent.Checked = False

        Dim vBorderLineTypeCtrl As ComboBoxClass = New ComboBoxClass(Me.cboPasteAnnoStraightLineBorderType)
        Call vBorderLineTypeCtrl.AddItem(CInt(0), "実線")
        Call vBorderLineTypeCtrl.AddItem(CInt(1), "点線")
        Call vBorderLineTypeCtrl.AddItem(CInt(2), "破線")
        Call vBorderLineTypeCtrl.AddItem(CInt(3), "一点鎖線")
        Call vBorderLineTypeCtrl.AddItem(CInt(4), "二重線")
        Call vBorderLineTypeCtrl.BindData(CInt(0))

        Dim vArrowHeadTypeCtrl As ComboBoxClass = New ComboBoxClass(Me.cboPasteAnnoStraightLineArrowheadType)
        Call vArrowHeadTypeCtrl.AddItem(CInt(0), "無し")
        Call vArrowHeadTypeCtrl.AddItem(CInt(1), "始点のみ")
        Call vArrowHeadTypeCtrl.AddItem(CInt(2), "終点のみ")
        Call vArrowHeadTypeCtrl.AddItem(CInt(3), "両方")
        Call vArrowHeadTypeCtrl.BindData(CInt(0))

        ' Keys are not in list order: "かさ" has key 1 and is the default, while "広いかさ" has key 0.
        Dim vArrowHeadStyleCtrl As ComboBoxClass = New ComboBoxClass(Me.cboPasteAnnoStraightLineArrowheadStyle)
        Call vArrowHeadStyleCtrl.AddItem(CInt(1), "かさ")
        Call vArrowHeadStyleCtrl.AddItem(CInt(0), "広いかさ")
        Call vArrowHeadStyleCtrl.AddItem(CInt(2), "塗りつぶし")
        Call vArrowHeadStyleCtrl.BindData(CInt(1))

    End Sub

    Private Sub cboPasteAnnoStraightLineBorderColor_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPasteAnnoStraightLineBorderColor.SelectionChangeCommitted
        Try
            Dim vCboCtrl As ComboBoxClass = New ComboBoxClass(Me.cboPasteAnnoStraightLineBorderColor)
            ' Only the entry whose text is "カスタム" opens the picker, reusing the swatch click
            ' handler; other entries just update the swatch through SelectedIndexChanged.
            If Me.cboPasteAnnoStraightLineBorderColor.Text = "カスタム" Then
                Call Me.panelPasteAnnoStraightLineBorderColor_MouseClick(Nothing, Nothing)
            End If
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    Private Sub cboPasteAnnoStraightLineBorderColor_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPasteAnnoStraightLineBorderColor.SelectedIndexChanged
        Try
            Dim vCboCtrl As ComboBoxClass = New ComboBoxClass(Me.cboPasteAnnoStraightLineBorderColor)
            ' The key is written as six hex digits after "#" and read as an HTML color, e.g. 255
            ' gives "#0000FF" and 16776960 gives "#FFFF00"; any failure in the conversion is
            ' reported by ErrorMessage rather than thrown.
            Me.panelPasteAnnoStraightLineBorderColor.BackColor = System.Drawing.ColorTranslator.FromHtml("#" & CInt(vCboCtrl.Key).ToString("X6"))
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    Private Sub panelPasteAnnoStraightLineBorderColor_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panelPasteAnnoStraightLineBorderColor.MouseClick
        Try

            ' Both the swatch and the combo are passed, so the shared handler can work with the
            ' chosen color and the list together.
            Call Me.ColorPanel_MouseClick(Me.panelPasteAnnoStraightLineBorderColor, Me.cboPasteAnnoStraightLineBorderColor)

        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

#End Region

End Class
