' Fills the controls for a paste-annotation-rectangle node with starting values when that node's
' settings panel is being set up. The open-reference choices and the page default depend on what
' the tree holds above the node. The two colour combos get the same fixed colour list, plus
' whatever the custom-colour helper adds, and then a default selection. Each change handler is run
' once so that controls depending on them match the starting values.
Imports eDocArrangement2.StaticClass
Imports eDocArrangement2Lib

Partial Public Class FormConfig


    Private Sub InitializeControlOnPanelPasteAnnoRectType(vNode As TreeNode, vCurrnetPath As TreeDBClass)
        Dim mOpenXdwTypeList As New ArrayList
        Dim mPageList As ArrayList
        Dim mBorderColorCombo As ComboBoxClass
        Dim mFillColorCombo As ComboBoxClass

        ' The placeholder is added first, so it is always the first choice, ahead of the names
        ' found from the parent node.
        mOpenXdwTypeList.Add("{%DW_GET(OpenName)}")
        'すべてのOpenXdwTypeのmOpenNameのリストを作成
        mTreeCtrl.FindTagAllEnumerateNames("OpenXdwType", vNode.Parent, mOpenXdwTypeList)

        '開き方
        With New ComboBoxClass(cboPasteAnnoRectOpenReference)
            For Each mName As String In mOpenXdwTypeList
                .AddItem(mName)
            Next
            ' Passing Nothing binds the list with no chosen default.
            .BindData(Nothing, ComboBoxClass.SelectType.selectedValue)
        End With

        'ページ番号
        mPageList = New ArrayList
        mTreeCtrl.FindTagEnumerateNames("LoopXdwPageType", vNode.Parent, mPageList)
        ' If any LoopXdwPageType name is found from the parent node, the page defaults to the loop
        ' counter placeholder; otherwise it defaults to page 1.
        If mPageList.Count > 0 Then
            txtPasteAnnoRectPage.Text = "{%DW_GET(PageLoopCount)}"
        Else
            txtPasteAnnoRectPage.Text = "1"
        End If

        '追加箇所(Ｙ座標)
        txtPasteAnnoRectY.Text = "0"
        '追加箇所(Ｘ座標)
        txtPasteAnnoRectX.Text = "0"
        '基準点
        With New ComboBoxClass(cboPasteAnnoRectBasePoint)
            .AddItem("左上")
            .AddItem("右上")
            .AddItem("左下")
            .AddItem("右下")

            .BindData("左上", ComboBoxClass.SelectType.selectedValue)
        End With

        '左上指定なので初期値はチェックをはずしておく
        chkPasteAnnoRectHold.Checked = False

        'ページ内で調整する
        chkPasteAnnoRectInside.Checked = True

        '枠の幅
        txtPasteAnnoRectWidth.Text = ""
        '枠の高さ
        txtPasteAnnoRectHeight.Text = ""

        '枠線を表示
        chkPasteAnnoRectBorder.Checked = False
        ' Setting Checked to the value it already has raises no CheckedChanged, so the handler is
        ' called directly. It gets Nothing as sender and must not depend on it.
        chkPasteAnnoRectBorder_CheckedChanged(Nothing, Nothing)

        '枠線の色
        mBorderColorCombo = New ComboBoxClass(cboPasteAnnoRectBorderColor)
        With mBorderColorCombo
            ' Each item's value is the colour number turned into a string, shown under its
            ' Japanese colour name.
            .AddItem(CStr(0), "黒")
            .AddItem(CStr(8388608), "茶")
            .AddItem(CStr(32768), "緑")
            .AddItem(CStr(8421376), "オリーブ")
            .AddItem(CStr(128), "紺")
            .AddItem(CStr(8388736), "紫")
            .AddItem(CStr(32896), "青緑")
            .AddItem(CStr(8421504), "灰")
            .AddItem(CStr(12632256), "銀")
            .AddItem(CStr(16711680), "赤")
            .AddItem(CStr(65280), "黄緑")
            .AddItem(CStr(16776960), "黄")
            .AddItem(CStr(255), "青")
            .AddItem(CStr(16711935), "赤紫")
            .AddItem(CStr(65535), "水")
            .AddItem(CStr(16777215), "白")

            ' Runs before BindData, so any item it adds is in the list when the default is chosen.
            SetColorComboBoxCustom(mBorderColorCombo, vCurrnetPath, "\PasteAnnoRectType\cboPasteAnnoRectBorderColor")
            ' The border colour defaults to "0", which is black.
            .BindData(CStr(0), ComboBoxClass.SelectType.selectedValue)
        End With
        '枠線の色変更イベント発生
        cboPasteAnnoRectBorderColor_SelectedIndexChanged(cboPasteAnnoRectBorderColor, Nothing)

        '枠線の太さ
        txtPasteAnnoRectBorderWidth.Text = ""

        '塗りつぶし
        chkPasteAnnoRectFill.Checked = False
        chkPasteAnnoRectFill_CheckedChanged(Nothing, Nothing)

        '塗りつぶしの色
        mFillColorCombo = New ComboBoxClass(cboPasteAnnoRectFillColor)
        With mFillColorCombo
            .AddItem(CStr(0), "黒")
            .AddItem(CStr(8388608), "茶")
            .AddItem(CStr(32768), "緑")
            .AddItem(CStr(8421376), "オリーブ")
            .AddItem(CStr(128), "紺")
            .AddItem(CStr(8388736), "紫")
            .AddItem(CStr(32896), "青緑")
            .AddItem(CStr(8421504), "灰")
            .AddItem(CStr(12632256), "銀")
            .AddItem(CStr(16711680), "赤")
            .AddItem(CStr(65280), "黄緑")
            .AddItem(CStr(16776960), "黄")
            .AddItem(CStr(255), "青")
            .AddItem(CStr(16711935), "赤紫")
            .AddItem(CStr(65535), "水")
            .AddItem(CStr(16777215), "白")

            SetColorComboBoxCustom(mFillColorCombo, vCurrnetPath, "\PasteAnnoRectType\cboPasteAnnoRectFillColor")
            ' The fill colour defaults to "16777215", the white entry.
            .BindData(CStr(16777215), ComboBoxClass.SelectType.selectedValue)

        End With
        '塗りつぶしの色変更イベント発生
        Call cboPasteAnnoRectFillColor_SelectedIndexChanged(cboPasteAnnoRectFillColor, Nothing)
        '塗りつぶしの背景透過
        chkPasteAnnoRectFillTransparent.Checked = False


    End Sub

End Class
