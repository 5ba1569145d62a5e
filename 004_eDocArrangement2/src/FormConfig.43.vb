' Sets up and handles the controls on the panel that pastes an image file as an annotation onto an
' XDW page. When the main tree's focused node changes, InitializeControlOnPanelPasteAnnoImageType
' fills the reference combo with names found under the node's parent, fills the DPI handling and
' base point combos, and resets the text boxes and check boxes to defaults. The browse button
' fills the file path with a BMP file the user picks. The DPI handling combo turns the DPI entry
' on only when an explicit value is chosen.
Imports System.IO
Imports BelvoRo.Control
Imports eDocArrangement2.ModuleMain
Imports BelvoRo.QrUtility
Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnPasteAnnoImageFileRef As System.Windows.Forms.Button
    Friend WithEvents Label30000 As System.Windows.Forms.Label
    Friend WithEvents Panel30001 As System.Windows.Forms.Panel
    Friend WithEvents txtPasteAnnoImagePage As System.Windows.Forms.TextBox
    Friend WithEvents Label30001 As System.Windows.Forms.Label
    Friend WithEvents Panel30002 As System.Windows.Forms.Panel
    Friend WithEvents Panel161 As System.Windows.Forms.Panel
    Friend WithEvents cboPasteAnnoImageOpenReference As System.Windows.Forms.ComboBox
    Friend WithEvents Label30002 As System.Windows.Forms.Label
    Friend WithEvents Label30003 As System.Windows.Forms.Label
    Friend WithEvents Panel164 As System.Windows.Forms.Panel
    Friend WithEvents chkPasteAnnoImageInside As System.Windows.Forms.CheckBox
    Friend WithEvents chkPasteAnnoImageHold As System.Windows.Forms.CheckBox
    Friend WithEvents Panel165 As System.Windows.Forms.Panel
    Friend WithEvents cboPasteAnnoImageBasePoint As System.Windows.Forms.ComboBox
    Friend WithEvents Label125 As System.Windows.Forms.Label
    Friend WithEvents PanelPasteAnnoImage21 As System.Windows.Forms.Panel
    Friend WithEvents PanelPasteAnnoImage22 As System.Windows.Forms.Panel
    Friend WithEvents LabelPasteAnnoImage104 As System.Windows.Forms.Label
    Friend WithEvents txtPasteAnnoImageDpi As System.Windows.Forms.TextBox
    Friend WithEvents cboPasteAnnoImageDpiHandling As System.Windows.Forms.ComboBox
    Friend WithEvents LabelPasteAnnoImage103 As System.Windows.Forms.Label
    Friend WithEvents PanelPasteAnnoImage11 As System.Windows.Forms.Panel
    Friend WithEvents PanelPasteAnnoImage13 As System.Windows.Forms.Panel
    Friend WithEvents txtPasteAnnoImageHeight As System.Windows.Forms.TextBox
    Friend WithEvents LabelPasteAnnoImage102 As System.Windows.Forms.Label
    Friend WithEvents PanelPasteAnnoImage12 As System.Windows.Forms.Panel
    Friend WithEvents txtPasteAnnoImageWidth As System.Windows.Forms.TextBox
    Friend WithEvents LabelPasteAnnoImage101 As System.Windows.Forms.Label


#Region "Panel PasteAnnoImage (XDWへのファイル広域貼付)"

    '''<summary>メインツリーのノードフォーカスが変わったとき（あるいは変更後に保持しておく）</summary>
    Private Sub InitializeControlOnPanelPasteAnnoImageType(ByVal vNode As TreeNode)

        '外部参照ブックとページ
        Dim vAnnoImageOpenNames As New ArrayList()
        ' The placeholder is added before the tree names, so it is always the first choice in the
        ' reference list.
        vAnnoImageOpenNames.Add("{%DW_GET(OpenName)}")
        Me.mTreeCtrl.FindTagAllEnumerateNames("OpenXdwType", vNode.Parent, vAnnoImageOpenNames)
        Dim vPageLoopList As ArrayList
        Dim vcbo As New ComboBoxClass(Me.cboPasteAnnoImageOpenReference)
        For Each vStr As String In vAnnoImageOpenNames
            vcbo.AddItem(vStr)
        Next
        ' Unlike the DPI handling and base point combos, this one gets Nothing instead of a
        ' default text.
        vcbo.BindData(Nothing, ComboBoxClass.SelectType.text)
        vcbo = Nothing

        vPageLoopList = New ArrayList()
        Me.mTreeCtrl.FindTagEnumerateNames("LoopXdwPageType", vNode.Parent, vPageLoopList)
        ' If the tree reports a page loop above the node, the page defaults to the loop counter
        ' placeholder; with no loop it falls back to page 1.
        If vPageLoopList.Count > 0 Then
            Me.txtPasteAnnoImagePage.Text = "{%DW_GET(PageLoopCount)}"
        Else
            Me.txtPasteAnnoImagePage.Text = "1"
        End If

        Me.txtPasteAnnoImageFile.Text = ""
        Me.txtPasteAnnoImageY.Text = "0"
        Me.txtPasteAnnoImageX.Text = "0"
        ' Width and height start blank, while X and Y start at 0.
        Me.txtPasteAnnoImageWidth.Text = ""
        Me.txtPasteAnnoImageHeight.Text = ""

        Dim vcbo2 As New ComboBoxClass(Me.cboPasteAnnoImageDpiHandling)
        vcbo2.AddItem("指定しない")
        vcbo2.AddItem("ページのdpiにあわせる")
        vcbo2.AddItem("指定する")
        vcbo2.BindData("指定しない", ComboBoxClass.SelectType.text)
        ' The 300 is filled in even though the default handling is 指定しない. It only takes effect in
        ' the editor once 指定する enables the box.
        Me.txtPasteAnnoImageDpi.Text = "300"

        Dim vcbo3 As New ComboBoxClass(Me.cboPasteAnnoImageBasePoint)
        vcbo3.AddItem("左上")
        vcbo3.AddItem("右上")
        vcbo3.AddItem("左下")
        vcbo3.AddItem("右下")
        vcbo3.BindData("左上", ComboBoxClass.SelectType.text)

        chkPasteAnnoImageHold.Checked = False
        chkPasteAnnoImageInside.Checked = True
    End Sub

    Private Sub btnPasteAnnoImageFileRef_Click(sender As System.Object, e As System.EventArgs) Handles btnPasteAnnoImageFileRef.Click
        Try
            Dim vofd As New OpenFileDialog()
            Dim vRet As String
            With vofd
                ' FileName is preset only when the path names an existing file, so a stale or
                ' partial path does not land in the dialog.
                If File.Exists(txtPasteAnnoImageFile.Text) Then
                    .FileName = Path.GetFileName(txtPasteAnnoImageFile.Text)
                End If
                ' The non-blank test stops GetDirectoryName from being called on an empty path.
                ' The directory must exist before it becomes the starting folder.
                If txtPasteAnnoImageFile.Text.Trim().Length > 0 AndAlso Directory.Exists(Path.GetDirectoryName(txtPasteAnnoImageFile.Text)) Then
                    .InitialDirectory = Path.GetDirectoryName(txtPasteAnnoImageFile.Text)
                End If
                .Filter = "BMPファイル(*.bmp)|*.bmp"
                .FilterIndex = 1
            End With

            vRet = OpenFile(vofd)
            ' A zero-length result from OpenFile keeps the path already in the box.
            If vRet.Length > 0 Then
                txtPasteAnnoImageFile.Text = vRet
            End If
        Catch ex As Exception
            ' Any exception, including one from path checks on text the user typed, is reported
            ' here instead of leaving the click handler.
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub cboPasteAnnoImageDpiHandling_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboPasteAnnoImageDpiHandling.SelectedIndexChanged
        ' Only the exact text 指定する enables the DPI entry. The other two choices grey out both the
        ' label and the box but keep whatever text is in the box.
        Dim vFlag As Boolean = (Me.cboPasteAnnoImageDpiHandling.SelectedValue = "指定する")
        LabelPasteAnnoImage104.Enabled = vFlag
        txtPasteAnnoImageDpi.Enabled = vFlag
    End Sub

#End Region


End Class
