' Sets up and drives the paste-annotation-text part of the configuration form. It declares that
' panel's controls and resets them to default values when a tag node is shown. The colour combo
' boxes are filled through the ComboBoxClass wrapper: items are added first,
' SetColorComboBoxCustom runs against the node's path, and BindData then selects the default key.
' Afterwards, SelectedIndexChanged repaints a preview panel from the selected key.
' SelectionChangeCommitted sends a "カスタム" choice through the same panel-click path that a direct
' click on the preview panel uses.
Imports System.Data.OleDb
Imports eDocArrangement2.ModuleMain
Imports eDocArrangement2.ModuleMain.Uty
Imports eDocArrangement2.ModuleMainLabelCheck
Imports eDocArrangement2Lib
Imports BelvoRo

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls for spacing, line space, orientation, writing direction, word wrap and font
    ''' display, declared WithEvents so Handles clauses can bind to them.
    ''' </summary>
    Friend WithEvents Panel10025 As System.Windows.Forms.Panel
    Friend WithEvents Panel10026 As System.Windows.Forms.Panel
    Friend WithEvents txtPasteAnnoTextSpacing As System.Windows.Forms.TextBox
    Friend WithEvents Label10012 As System.Windows.Forms.Label
    Friend WithEvents Panel10027 As System.Windows.Forms.Panel
    Friend WithEvents txtPasteAnnoTextLineSpace As System.Windows.Forms.TextBox
    Friend WithEvents Label10013 As System.Windows.Forms.Label
    Friend WithEvents Panel10028 As System.Windows.Forms.Panel
    Friend WithEvents Panel10029 As System.Windows.Forms.Panel
    Friend WithEvents txtPasteAnnoTextOrientation As System.Windows.Forms.TextBox
    Friend WithEvents Label10014 As System.Windows.Forms.Label
    Friend WithEvents Panel10030 As System.Windows.Forms.Panel
    Friend WithEvents cboPasteAnnoTextDirection As System.Windows.Forms.ComboBox
    Friend WithEvents Label10015 As System.Windows.Forms.Label
    Friend WithEvents GroupBox10000 As System.Windows.Forms.GroupBox
    Friend WithEvents chkPasteAnnoTextWordWrapAutoHeight As System.Windows.Forms.CheckBox
    Friend WithEvents Panel10031 As System.Windows.Forms.Panel
    Friend WithEvents Panel10032 As System.Windows.Forms.Panel
    Friend WithEvents txtPasteAnnoTextWordWrapHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label10016 As System.Windows.Forms.Label
    Friend WithEvents Panel10033 As System.Windows.Forms.Panel
    Friend WithEvents txtPasteAnnoTextWordWrapWidth As System.Windows.Forms.TextBox
    Friend WithEvents Label10017 As System.Windows.Forms.Label
    Friend WithEvents chkPasteAnnoTextWordWrap As System.Windows.Forms.CheckBox
    Friend WithEvents Label10018 As System.Windows.Forms.Label
    Friend WithEvents chkPasteAnnoTextFontDisp As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' タグブロックノードを編集画面へ表示する（ＤＢアクセス）
    ''' </summary>
    Private Sub InitializeControlOnPanelPasteAnnoTextType(ByVal vNode As TreeNode, ByVal vCurrnetPath As TreeDBClass)
        ' The OpenName placeholder goes in first, so it heads the list ahead of the OpenXdwType
        ' names that FindTagAllEnumerateNames appends from the parent node.
        Dim vList As ArrayList
        vList = New ArrayList()
        vList.Add("{%DW_GET(OpenName)}")
        mTreeCtrl.FindTagAllEnumerateNames("OpenXdwType", vNode.Parent, vList)

        Dim combo00 As eDocArrangement2Lib.ComboBoxClass
        combo00 = New eDocArrangement2Lib.ComboBoxClass(cboPasteAnnoTextOpenReference)
        For Each vItem As String In vList
            combo00.AddItem(vItem)
        Next
        ' BindData runs only after every name is added, so the combo box shows the complete list.
        combo00.BindData()
        combo00 = Nothing

        'Loopタグに囲まれているか？
        vList = New ArrayList()
        ' vList was replaced with a fresh list, so names collected for the open-reference combo do
        ' not count toward this LoopXdwPageType check.
        mTreeCtrl.FindTagEnumerateNames("LoopXdwPageType", vNode.Parent, vList)
        If vList.Count > 0 Then
            '適用ページはループカウント（ページ）数を{%DW_GET(PageLoopCount)}で適用
            Me.txtPasteAnnoTextPage.Text = "{%DW_GET(PageLoopCount)}"
        Else 'If vList.Count > 0 Then
            Me.txtPasteAnnoTextPage.Text = "1" '初期値
        End If 'If vList.Count > 0 Then

        Me.txtPasteAnnoTextFormat.Text = ""

        'カラー
        Dim combo03 As eDocArrangement2Lib.ComboBoxClass
        ' Keys are integer colours that the handlers render as "#" plus six hex digits; for
        ' example 255 becomes "#0000FF" and 16711680 becomes "#FF0000".
        combo03 = New eDocArrangement2Lib.ComboBoxClass(cboPasteAnnoTextBackColor)
        ' The 無し key 65793 exists only in the background list; its own hex would be "#010101", but
        ' the SelectedIndexChanged handler paints white for it instead.
        combo03.AddItem(65793, "無し")
        combo03.AddItem(0, "黒")
        combo03.AddItem(8388608, "茶")
        combo03.AddItem(32768, "緑")
        combo03.AddItem(8421376, "オリーブ")
        combo03.AddItem(128, "紺")
        combo03.AddItem(8388736, "紫")
        combo03.AddItem(32896, "青緑")
        combo03.AddItem(8421504, "灰")
        combo03.AddItem(12632256, "銀")
        combo03.AddItem(16711680, "赤")
        combo03.AddItem(65280, "黄緑")
        combo03.AddItem(16776960, "黄")
        combo03.AddItem(255, "青")
        combo03.AddItem(16711935, "赤紫")
        combo03.AddItem(65535, "水")
        combo03.AddItem(16777215, "白")
        ' Custom colours are applied against the stored path under vCurrnetPath before BindData,
        ' and BindData(65793) then makes 無し the initial selection.
        SetColorComboBoxCustom(combo03, vCurrnetPath, "\PasteAnnoTextType\cboPasteAnnoTextBackColor")
        combo03.BindData(65793)

        Dim combo04 As eDocArrangement2Lib.ComboBoxClass
        combo04 = New eDocArrangement2Lib.ComboBoxClass(cboPasteAnnoTextForeColor)
        combo04.AddItem(0, "黒")
        combo04.AddItem(8388608, "茶")
        combo04.AddItem(32768, "緑")
        combo04.AddItem(8421376, "オリーブ")
        combo04.AddItem(128, "紺")
        combo04.AddItem(8388736, "紫")
        combo04.AddItem(32896, "青緑")
        combo04.AddItem(8421504, "灰")
        combo04.AddItem(12632256, "銀")
        combo04.AddItem(16711680, "赤")
        combo04.AddItem(65280, "黄緑")
        combo04.AddItem(16776960, "黄")
        combo04.AddItem(255, "青")
        combo04.AddItem(16711935, "赤紫")
        combo04.AddItem(65535, "水")
        combo04.AddItem(16777215, "白")
        SetColorComboBoxCustom(combo04, vCurrnetPath, "\PasteAnnoTextType\cboPasteAnnoTextForeColor")
        ' The foreground list has no 無し entry and defaults to key 0 (黒).
        combo04.BindData(0)

        Me.txtPasteAnnoTextY.Text = "0"      '通常は0
        Me.txtPasteAnnoTextX.Text = "0"     '通常は0

        Dim combo05 As eDocArrangement2Lib.ComboBoxClass
        combo05 = New eDocArrangement2Lib.ComboBoxClass(Me.cboPasteAnnoTextBasePoint)
        combo05.AddItem("左上")
        combo05.AddItem("右上")
        combo05.AddItem("左下")
        combo05.AddItem("右下")
        ' The base point is keyed by its label text, with 左上 as the default.
        combo05.BindData("左上")

        Me.chkPasteAnnoTextHold.Checked = False
        Me.chkPasteAnnoTextInside.Checked = True

        '列挙フォントの初期化
        With Me.livPasteAnnoTextFont
            ' ListView.Clear removes both items and columns, so running this again does not stack
            ' duplicate 名前/値 columns.
            .Clear()
            With .Columns.Add("名前")
                ' The Name property lets the column be looked up by key rather than by position.
                .Name = "Name"
                .Width = 160
                .TextAlign = HorizontalAlignment.Left
            End With
            With .Columns.Add("値")
                .Name = "Value"
                .Width = 200
                .TextAlign = HorizontalAlignment.Left
            End With
        End With

        ' An empty string means no margin, spacing, line space or orientation has been entered
        ' yet.
        Me.txtPasteAnnoTextLeftMargin.Text = ""
        Me.txtPasteAnnoTextBottomMargin.Text = ""
        Me.txtPasteAnnoTextRightMargin.Text = ""
        Me.txtPasteAnnoTextTopMargin.Text = ""
        Me.txtPasteAnnoTextSpacing.Text = ""
        Me.txtPasteAnnoTextLineSpace.Text = ""
        Me.txtPasteAnnoTextOrientation.Text = ""

        Dim combo01 As eDocArrangement2Lib.ComboBoxClass
        combo01 = New eDocArrangement2Lib.ComboBoxClass(Me.cboPasteAnnoTextDirection)
        ' The direction keys are 0 for 横書き and 1 for 縦書き, with horizontal as the default.
        combo01.AddItem(0, "横書き")
        combo01.AddItem(1, "縦書き")
        combo01.BindData(0)

        Me.chkPasteAnnoTextWordWrapAutoHeight.Checked = False
        Me.txtPasteAnnoTextWordWrapHeight.Text = ""
        Me.txtPasteAnnoTextWordWrapWidth.Text = ""
        Me.chkPasteAnnoTextWordWrap.Checked = False
        ' Setting Checked to a value it already holds raises no CheckedChanged event, so the
        ' handler is called directly to keep its dependent controls in step even when the box was
        ' already unchecked.
        chkPasteAnnoTextWordWrap_CheckedChanged(Nothing, Nothing)

        Me.chkPasteAnnoTextFontDisp.Checked = False
    End Sub
    ''' <summary>
    ''' SelectionChangeCommitted is raised only by a user's choice, not by BindData, so
    ''' initialisation never opens the colour dialog.
    ''' </summary>
    Private Sub cboPasteAnnoTextForeColor_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboPasteAnnoTextForeColor.SelectionChangeCommitted
        Try
            Dim combo As eDocArrangement2Lib.ComboBoxClass
            combo = New eDocArrangement2Lib.ComboBoxClass(cboPasteAnnoTextForeColor)
            If cboPasteAnnoTextForeColor.Text = "カスタム" Then
                ' The panel's click path is reused with Nothing arguments; that handler passes
                ' neither argument on.
                panelPasteAnnoTextForeColor_MouseClick(Nothing, Nothing)
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub cboPasteAnnoTextForeColor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPasteAnnoTextForeColor.SelectedIndexChanged
        Try
            Dim combo As eDocArrangement2Lib.ComboBoxClass
            combo = New eDocArrangement2Lib.ComboBoxClass(cboPasteAnnoTextForeColor)
            ' The key is converted to six hex digits for the preview, so 8421504 becomes
            ' "#808080". A key that CInt cannot convert ends up in ErrorMessage rather than
            ' escaping the handler.
            panelPasteAnnoTextForeColor.BackColor = ColorTranslator.FromHtml("#" & CInt(combo.Key).ToString("X6"))
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub panelPasteAnnoTextForeColor_MouseClick(sender As Object, e As MouseEventArgs) Handles panelPasteAnnoTextForeColor.MouseClick
        Try
            ' The shared routine receives the preview panel together with its combo box, so one
            ' routine serves both the foreground and background pairs.
            ColorPanel_MouseClick(panelPasteAnnoTextForeColor, cboPasteAnnoTextForeColor)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' This is the background counterpart of the foreground commit handler and opens the colour
    ''' dialog the same way when カスタム is chosen.
    ''' </summary>
    Private Sub cboPasteAnnoTextBackColor_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboPasteAnnoTextBackColor.SelectionChangeCommitted
        Try
            Dim combo As eDocArrangement2Lib.ComboBoxClass
            combo = New eDocArrangement2Lib.ComboBoxClass(cboPasteAnnoTextBackColor)
            If cboPasteAnnoTextBackColor.Text = "カスタム" Then
                panelPasteAnnoTextBackColor_MouseClick(Nothing, Nothing)
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub cboPasteAnnoTextBackColor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPasteAnnoTextBackColor.SelectedIndexChanged
        Try
            Dim combo02 As eDocArrangement2Lib.ComboBoxClass
            combo02 = New eDocArrangement2Lib.ComboBoxClass(cboPasteAnnoTextBackColor)
            ' The key is compared as the string "65793", and for 無し the preview falls back to
            ' 16777215, which is "#FFFFFF".
            If combo02.Key = "65793" Then '無し
                PanelPasteAnnoTextBackColor.BackColor = ColorTranslator.FromHtml("#" & CInt(16777215).ToString("X6"))
            Else '無し
                PanelPasteAnnoTextBackColor.BackColor = ColorTranslator.FromHtml("#" & CInt(combo02.Key).ToString("X6"))
            End If '無し
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub

    Private Sub panelPasteAnnoTextBackColor_MouseClick(sender As Object, e As MouseEventArgs) Handles PanelPasteAnnoTextBackColor.MouseClick
        Try
            ' The background panel and combo box go through the same ColorPanel_MouseClick routine
            ' as the foreground pair.
            ColorPanel_MouseClick(PanelPasteAnnoTextBackColor, cboPasteAnnoTextBackColor)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub


End Class
