' Declares the controls of the settings panel for pasting a QR annotation, and fills them with
' starting values when that panel is set up for a tree node. Two defaults depend on the node's
' surroundings. Names found by mTreeCtrl under vNode.Parent become the choices for the open
' reference. Whether a page-loop entry is found decides the default page. All other fields get
' fixed values.
Option Strict Off
Option Explicit On

Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents Panel11001 As System.Windows.Forms.Panel
    Friend WithEvents Panel160 As System.Windows.Forms.Panel
    Friend WithEvents txtPasteAnnoQrDpi As System.Windows.Forms.TextBox
    Friend WithEvents Label11000 As System.Windows.Forms.Label
    Friend WithEvents Panel11002 As System.Windows.Forms.Panel
    Friend WithEvents txtPasteAnnoQrMargin As System.Windows.Forms.TextBox
    Friend WithEvents Label11001 As System.Windows.Forms.Label
    Friend WithEvents Panel163 As System.Windows.Forms.Panel
    Friend WithEvents Panel11003 As System.Windows.Forms.Panel
    Friend WithEvents cboPasteAnnoQrLevel As System.Windows.Forms.ComboBox
    Friend WithEvents Label11002 As System.Windows.Forms.Label
    Friend WithEvents Panel11004 As System.Windows.Forms.Panel
    Friend WithEvents txtPasteAnnoQrCellSize As System.Windows.Forms.TextBox
    Friend WithEvents Label11003 As System.Windows.Forms.Label
    Friend WithEvents Panel11005 As System.Windows.Forms.Panel
    Friend WithEvents chkPasteAnnoQrInside As System.Windows.Forms.CheckBox
    Friend WithEvents chkPasteAnnoQrHold As System.Windows.Forms.CheckBox
    Friend WithEvents Panel11006 As System.Windows.Forms.Panel
    Friend WithEvents cboPasteAnnoQrBasePoint As System.Windows.Forms.ComboBox
    Friend WithEvents Label11004 As System.Windows.Forms.Label
    Friend WithEvents Panel11007 As System.Windows.Forms.Panel
    Friend WithEvents Panel11008 As System.Windows.Forms.Panel
    Friend WithEvents txtPasteAnnoQrY As System.Windows.Forms.TextBox
    Friend WithEvents Label11005 As System.Windows.Forms.Label
    Friend WithEvents Panel11009 As System.Windows.Forms.Panel
    Friend WithEvents txtPasteAnnoQrX As System.Windows.Forms.TextBox
    Friend WithEvents Label11006 As System.Windows.Forms.Label
    Friend WithEvents Panel11010 As System.Windows.Forms.Panel
    Friend WithEvents txtPasteAnnoQrText As System.Windows.Forms.TextBox
    Friend WithEvents Label11007 As System.Windows.Forms.Label
    Friend WithEvents Panel11011 As System.Windows.Forms.Panel
    Friend WithEvents txtPasteAnnoQrPage As System.Windows.Forms.TextBox
    Friend WithEvents Label11008 As System.Windows.Forms.Label
    Friend WithEvents Panel11012 As System.Windows.Forms.Panel
    Friend WithEvents Panel11013 As System.Windows.Forms.Panel
    Friend WithEvents cboPasteAnnoQrOpenReference As System.Windows.Forms.ComboBox
    Friend WithEvents Label11009 As System.Windows.Forms.Label
    Friend WithEvents Label11010 As System.Windows.Forms.Label
    Friend WithEvents Panel170 As System.Windows.Forms.Panel

    ''' <summary>
    ''' vNode.Parent is read directly, so vNode must sit under a parent node in the tree that
    ''' mTreeCtrl searches.
    ''' </summary>
    Private Sub InitializeControlOnPanelPasteAnnoQrType(ByVal vNode As TreeNode)

        Dim vOpenNames As New ArrayList()
        ' The placeholder is added before the search, so it is always the first item in the
        ' open-reference combo, ahead of any names gathered from the tree.
        vOpenNames.Add("{%DW_GET(OpenName)}")
        ' vOpenNames is passed in and then enumerated below, so whatever this call leaves in the
        ' list becomes the combo items in that order; duplicates are not filtered here.
        Call mTreeCtrl.FindTagAllEnumerateNames("OpenXdwType", vNode.Parent, vOpenNames)
        Dim ColPageLoop As ArrayList
        With New ComboBoxClass(cboPasteAnnoQrOpenReference)
            For Each vOpenName As String In vOpenNames
                .AddItem(vOpenName)
            Next
            ' Nothing is passed as the value to bind, unlike the other combos in this method,
            ' which each name a default item.
            .BindData(Nothing, ComboBoxClass.SelectType.selectedValue)
        End With

        '現在のページを表現している文字列取得して、txtPasteAnnoQrPageのデフォルト値設定
        ColPageLoop = New ArrayList()
        ' Only the count of ColPageLoop is used afterwards; its contents are never read.
        Call mTreeCtrl.FindTagEnumerateNames("LoopXdwPageType", vNode.Parent, ColPageLoop)
        ' For example, one loop entry found gives Count 1, so the page field gets the placeholder
        ' text instead of "1".
        If ColPageLoop.Count > 0 Then
            'ループ範囲を含む場合
            txtPasteAnnoQrPage.Text = "{%DW_GET(PageLoopCount)}"
        Else
            txtPasteAnnoQrPage.Text = "1"
        End If

        txtPasteAnnoQrText.Text = ""
        txtPasteAnnoQrY.Text = "0"
        txtPasteAnnoQrX.Text = "0"
        ' The four base-point choices are top-left, top-right, bottom-left and bottom-right, with
        ' top-left bound as the default.
        With New ComboBoxClass(cboPasteAnnoQrBasePoint)
            .AddItem("左上")
            .AddItem("右上")
            .AddItem("左下")
            .AddItem("右下")
            .BindData("左上", ComboBoxClass.SelectType.selectedValue)
        End With
        chkPasteAnnoQrHold.Checked = False
        chkPasteAnnoQrInside.Checked = True
        txtPasteAnnoQrCellSize.Text = CStr(3)
        ' Each item pairs the stored value L, M, Q or H with a label showing the QR
        ' error-correction share of that level; M is bound by its value, not its label.
        With New ComboBoxClass(cboPasteAnnoQrLevel)
            .AddItem("L", "L(7%)")
            .AddItem("M", "M(15%)")
            .AddItem("Q", "Q(25%)")
            .AddItem("H", "H(30%)")
            .BindData("M", ComboBoxClass.SelectType.selectedValue)
        End With
        ' Margin, cell size and DPI are set as plain text in their boxes; nothing here checks that
        ' they hold numbers.
        txtPasteAnnoQrMargin.Text = "3"
        txtPasteAnnoQrDpi.Text = "96"
    End Sub

End Class
