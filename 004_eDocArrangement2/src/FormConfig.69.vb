' Prepares the controls for one FormConfig step before it is edited. The step reads annotations
' from a document, chosen by tree node. It fills the open-reference combo from names found under
' the node's parent and sets a default page. It builds a four-column condition list and fills the
' annotation-type and AND/OR combos with fixed key/label pairs. It then resets the checkboxes.
' Dependent change handlers are called directly with Nothing, so they must not rely on sender or
' e.
Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads only vNode.Parent from the node, so the parent is what decides which names are
    ''' offered.
    ''' </summary>
    Private Sub InitializeControlOnXdwGetAnnotationType(ByVal vNode As TreeNode)

        Dim list As New ArrayList
        ' The placeholder is added before the search results, so the list is never empty and
        ' SelectedIndex = 0 below always lands on it.
        list.Add("{%DW_GET(OpenName)}")
        Me.mTreeCtrl.FindTagAllEnumerateNames("OpenXdwType", vNode.Parent, list)

        Dim datas1 As New ArrayList
        For Each item As String In list
            ' Key and value are the same string, so SelectedValue equals the text shown.
            datas1.Add(New KeyValuePair(Of String, String)(item, item))
        Next
        With cboXdwGetAnnotationOpenReference
            .DataSource = datas1
            .DisplayMember = "Value"
            .ValueMember = "Key"
            .SelectedIndex = 0
        End With

        list = New ArrayList
        Me.mTreeCtrl.FindTagEnumerateNames("LoopXdwPageType", vNode.Parent, list)
        ' Only whether a match exists matters: inside a page loop the page follows the loop
        ' counter, otherwise it defaults to page 1.
        If list.Count > 0 Then
            Me.txtXdwGetAnnotationPage.Text = "{%DW_GET(PageLoopCount)}"
        Else
            Me.txtXdwGetAnnotationPage.Text = "1"
        End If

        With livXdwGetAnnotationList
            ' Clear removes columns as well as items, so running this again does not duplicate the
            ' columns.
            .Clear()
            With .Columns.Add("属性")
                .Name = "Attribute"
                .Width = 120
                .TextAlign = HorizontalAlignment.Left
            End With
            With .Columns.Add("比較式")
                .Name = "Sign"
                .Width = 65
                .TextAlign = HorizontalAlignment.Left
            End With
            With .Columns.Add("値")
                .Name = "Value"
                .Width = 160
                .TextAlign = HorizontalAlignment.Left
            End With
            With .Columns.Add("条件")
                .Name = "Operation"
                .Width = 44
                .TextAlign = HorizontalAlignment.Left
            End With
        End With

        Dim datas2 As New ArrayList
        With datas2
            ' Each key is the internal type code used as SelectedValue; each value is the Japanese
            ' label shown to the user.
            .Add(New KeyValuePair(Of String, String)("TEXT", "テキスト"))
            .Add(New KeyValuePair(Of String, String)("STAMP", "日付印"))
            .Add(New KeyValuePair(Of String, String)("FUSEN", "付箋"))
            .Add(New KeyValuePair(Of String, String)("STRAIGHTLINE", "直線"))
            .Add(New KeyValuePair(Of String, String)("RECTANGLE", "矩形"))
            .Add(New KeyValuePair(Of String, String)("ARC", "楕円"))
            .Add(New KeyValuePair(Of String, String)("MARKER", "フリーハンド/マーカー"))
            .Add(New KeyValuePair(Of String, String)("LINK", "リンク"))
            .Add(New KeyValuePair(Of String, String)("OLE", "OLE"))
            .Add(New KeyValuePair(Of String, String)("BITMAP", "ビットマップ"))
            .Add(New KeyValuePair(Of String, String)("POLYGON", "多角形"))
            .Add(New KeyValuePair(Of String, String)("TITLE", "タイトル"))
            .Add(New KeyValuePair(Of String, String)("CUSTOM", "カスタム"))
            .Add(New KeyValuePair(Of String, String)("GROUP", "グループ"))
            .Add(New KeyValuePair(Of String, String)("ALL", "全て"))
        End With
        With cboXdwGetAnnotationType
            .DataSource = datas2
            .DisplayMember = "Value"
            .ValueMember = "Key"
            .SelectedValue = "TEXT"
        End With
        ' Brings the controls that depend on the type into line with the TEXT default, since the
        ' handler is called by hand here.
        Call cboXdwGetAnnotationType_SelectedIndexChanged(Nothing, Nothing)

        Me.chkXdwGetAnnotationSignEnabled.Checked = False
        ' Runs the handler so dependent controls take the unchecked state. The attribute handler
        ' then runs on that state.
        Call chkXdwGetAnnotationSignEnabled_CheckedChanged(Nothing, Nothing)
        Call cboXdwGetAnnotationAttribute_SelectedIndexChanged(Nothing, Nothing)
        Me.txtXdwGetAnnotationValue.Text = ""

        Dim datas3 As New ArrayList
        With datas3
            .Add(New KeyValuePair(Of String, String)("And", "AND"))
            .Add(New KeyValuePair(Of String, String)("Or", "OR"))
        End With
        With cboXdwGetAnnotationOperation
            .DataSource = datas3
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' A new condition joins with OR unless the user changes it.
            .SelectedValue = "Or"
        End With

        Me.chkXdwGetAnnotationPage.Checked = True
        Me.chkXdwGetAnnotationFusen.Checked = False
        Me.chkXdwGetAnnotationGroup.Checked = True
        Me.chkXdwGetAnnotationCustom.Checked = True

        Me.chkXdwGetAnnotationSplitMark.Checked = False
        ' Syncs the controls tied to the split-mark checkbox with its unchecked state before their
        ' text is cleared.
        Call chkXdwGetAnnotationSplitMark_CheckedChanged(Nothing, Nothing)
        Me.txtXdwGetAnnotationSplitData.Text = ""

    End Sub

End Class
