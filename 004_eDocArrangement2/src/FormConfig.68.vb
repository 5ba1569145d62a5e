' Drives the editor for annotation retrieval conditions. Choosing an annotation type fills the
' attribute combo with that type's own attributes plus shared position and size attributes, and
' choosing an attribute then fills the sign combo with either text operators or numeric
' comparisons. The add button writes the current attribute, sign, value and operation as a row of
' livXdwGetAnnotationList through a MessageControlClass registration. Selecting a row copies its
' fields back into the editors, and the delete, up and down buttons remove or reorder rows. Two
' check boxes enable or disable the controls that depend on them.
Imports BelvoRo.Control
Imports BelvoRo.DocuWorks

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label116 As System.Windows.Forms.Label
    Friend WithEvents btnXdwGetAnnotationDown As System.Windows.Forms.Button
    Friend WithEvents btnXdwGetAnnotationUp As System.Windows.Forms.Button
    Friend WithEvents PanelGetXdwAnnotation1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Its checked state decides whether GroupBox9 is enabled; the type handler unchecks and
    ''' disables it for type values it does not recognise.
    ''' </summary>
    Friend WithEvents chkXdwGetAnnotationSignEnabled As CheckBox
    Friend WithEvents XdwAnnoGroupBox1 As GroupBox
    Friend WithEvents chkXdwGetAnnotationCustom As CheckBox
    Friend WithEvents chkXdwGetAnnotationGroup As CheckBox
    Friend WithEvents chkXdwGetAnnotationFusen As CheckBox
    Friend WithEvents chkXdwGetAnnotationPage As CheckBox
    ''' <summary>
    ''' Branching uses its SelectedValue rather than its display text, so values such as "TEXT" or
    ''' "ALL" must match the Case labels exactly.
    ''' </summary>
    Friend WithEvents cboXdwGetAnnotationType As ComboBox
    Friend WithEvents Label118 As Label

    ''' <summary>
    ''' Keeps GroupBox9 enabled only while the box is checked, so unchecking it from code also
    ''' disables the group.
    ''' </summary>
    Private Sub chkXdwGetAnnotationSignEnabled_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkXdwGetAnnotationSignEnabled.CheckedChanged
        If chkXdwGetAnnotationSignEnabled.Checked Then
            Me.GroupBox9.Enabled = True
        Else
            Me.GroupBox9.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Mirrors the split-mark check box onto XdwGetAnnotationPanel21 in the same way.
    ''' </summary>
    Private Sub chkXdwGetAnnotationSplitMark_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkXdwGetAnnotationSplitMark.CheckedChanged
        Try
            If Me.chkXdwGetAnnotationSplitMark.Checked Then
                Me.XdwGetAnnotationPanel21.Enabled = True
            Else
                Me.XdwGetAnnotationPanel21.Enabled = False
            End If
        Catch ex As Exception
            ModuleMain.ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the attribute list for the chosen annotation type and sets a default attribute;
    ''' that change in turn refreshes the sign list.
    ''' </summary>
    Private Sub cboXdwGetAnnotationType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboXdwGetAnnotationType.SelectedIndexChanged
        Try

            Dim mArrayList As New ArrayList
            Dim aCombo As New eDocArrangement2Lib.ComboBoxClass(Me.cboXdwGetAnnotationAttribute)

            ' The strings compared here are the combo's value keys, not what the user sees.
            Select Case Me.cboXdwGetAnnotationType.SelectedValue.ToString
                Case "TEXT" 'テキストアノテーション
                    Me.chkXdwGetAnnotationSignEnabled.Enabled = True

                    With aCombo
                        .AddItem("Text", "テキスト")
                        .AddItem("ForeColor", "文字色")
                        .AddItem("BackClolr", "背景色")
                        AddBaseAttribute(aCombo)
                        ' Passing the key "Text" selects that item by value, so the first
                        ' attribute shown after a type change is the type's main text property.
                        .BindData("Text", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)
                    End With

                Case "LINK"
                    Me.chkXdwGetAnnotationSignEnabled.Enabled = True

                    With aCombo
                        .AddItem("Caption", "リンクボタンのタイトル")
                        .AddItem("ForeColor", "文字色")
                        AddBaseAttribute(aCombo)
                        .BindData("Caption", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)
                    End With

                Case "STAMP"
                    Me.chkXdwGetAnnotationSignEnabled.Enabled = True

                    With aCombo
                        .AddItem("TopField", "上欄のテキスト")
                        .AddItem("BottomField", "下欄のテキスト")
                        .AddItem("BorderColor", "線の色")
                        AddBaseAttribute(aCombo)
                        .BindData("TopField", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)
                    End With

                Case "FUSEN" '付箋アノテーション
                    Me.chkXdwGetAnnotationSignEnabled.Enabled = True

                    With aCombo
                        .AddItem("FillColorFusen", "付箋の色")
                        AddBaseAttribute(aCombo)
                        ' TextOnFusen is added after the shared attributes, so it comes last in
                        ' the list for this type.
                        .AddItem("TextOnFusen", "付箋上のテキスト")
                        .BindData("FillColorFusen", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)
                    End With


                Case "STRAIGHTLINE" '直線アノテーション
                    Me.chkXdwGetAnnotationSignEnabled.Enabled = True

                    With aCombo
                        .AddItem("BorderColor", "線の色")
                        AddBaseAttribute(aCombo)
                        .BindData("BorderColor", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)
                    End With


                Case "RECTANGLE" '長方形アノテーション
                    Me.chkXdwGetAnnotationSignEnabled.Enabled = True

                    With aCombo
                        .AddItem("BorderColor", "線の色")
                        .AddItem("FillColor", "塗りつぶしの色")
                        AddBaseAttribute(aCombo)
                        .BindData("BorderColor", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)
                    End With

                Case "ARC"   '楕円アノテーション
                    Me.chkXdwGetAnnotationSignEnabled.Enabled = True

                    With aCombo
                        .AddItem("BorderColor", "線の色")
                        .AddItem("FillColor", "塗りつぶしの色")
                        AddBaseAttribute(aCombo)
                        .BindData("BorderColor", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)
                    End With

                Case "MARKER" 'マーカーアノテーション
                    Me.chkXdwGetAnnotationSignEnabled.Enabled = True

                    With aCombo
                        .AddItem("BorderColor", "線の色")
                        AddBaseAttribute(aCombo)
                        .BindData("BorderColor", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)
                    End With
                ' These types add no attributes of their own and default to HorPos. HorPos comes
                ' from AddBaseAttribute, so it exists in every one of these lists.
                Case "OLE", "BITMAP", "POLYGON", "TITLE", "CUSTOM", "GROUP", "ALL" 'OLE、ビットマップ、ポリゴン、タイトルアノテーション,カスタムアノテーション、グループ、すべて
                    Me.chkXdwGetAnnotationSignEnabled.Enabled = True

                    With aCombo
                        AddBaseAttribute(aCombo)
                        ' "Key" is offered only for ALL, after the shared attributes.
                        If (Me.cboXdwGetAnnotationType.SelectedValue.ToString = "ALL") Then
                            .AddItem("Key", "キー")
                        End If
                        .BindData("HorPos", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)
                    End With
                ' Unknown type values leave the attribute combo unfilled. Unchecking the sign box
                ' here also disables GroupBox9 through its CheckedChanged handler.
                Case Else
                    Me.chkXdwGetAnnotationSignEnabled.Checked = False
                    Me.chkXdwGetAnnotationSignEnabled.Enabled = False
            End Select
        Catch ex As Exception
            ModuleMain.ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds the six position and size attributes that every recognised type shares. Each is a key
    ''' paired with a Japanese label, and the key is what later handlers match on.
    ''' </summary>
    Private Sub AddBaseAttribute(aComboBox As eDocArrangement2Lib.ComboBoxClass)
        With aComboBox
            .AddItem("HorPosPageBased", "X座標ページ基準")
            .AddItem("VerPosPageBased", "Y座標ページ基準")
            .AddItem("HorPos", "X座標")
            .AddItem("VerPos", "Y座標")
            .AddItem("Width", "幅")
            .AddItem("Height", "高さ")
        End With
    End Sub

    ''' <summary>
    ''' Chooses the operator set from the attribute key. Text-like attributes get equality and
    ''' regular-expression tests, and numeric ones get equality and ordering. Attributes in neither
    ''' list, such as "Key" or "TextOnFusen", leave the sign combo as it was.
    ''' </summary>
    Private Sub cboXdwGetAnnotationAttribute_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboXdwGetAnnotationAttribute.SelectedIndexChanged
        Try

            Dim mArrayList As New ArrayList

            ' Returns when nothing is selected, as happens while the attribute list is being
            ' rebound.
            If Me.cboXdwGetAnnotationAttribute.SelectedIndex = -1 Then
                Return
            End If

            Select Case Me.cboXdwGetAnnotationAttribute.SelectedValue.ToString
                Case "Text", "FontName", "FontStyle", "ForeColor", "BackClolr", _
                    "WordWrap", "TextDirection", "Caption", "TopField", "BottomField", _
                    "BorderColor", "FillColorFusen", "FillColor"


                    ' Each operator is a pair whose Key is stored as the value and whose Value is
                    ' the text shown, so "Regexp" is displayed as 正規表現.
                    mArrayList.Add(New System.Collections.Generic.KeyValuePair(Of String, String)("=", "="))  'KeyValuePairオブジェクトの追加
                    mArrayList.Add(New System.Collections.Generic.KeyValuePair(Of String, String)("!=", "!="))  'KeyValuePairオブジェクトの追加
                    mArrayList.Add(New System.Collections.Generic.KeyValuePair(Of String, String)("Regexp", "正規表現"))  'KeyValuePairオブジェクトの追加
                    mArrayList.Add(New System.Collections.Generic.KeyValuePair(Of String, String)("RegexpGM", "正規表現(GM)"))  'KeyValuePairオブジェクトの追加
                    With Me.cboXdwGetAnnotationSign
                        .DataSource = mArrayList
                        .DisplayMember = "Value"              'プロパティ「DisplayMember」に表示するメンバ名を指定する
                        .ValueMember = "Key"
                        ' SelectedValue is set after ValueMember so that "=" is found by key. This
                        ' resets the sign to equality on every attribute change.
                        .SelectedValue = "="
                    End With
                Case "FontSize", "TextOrientation", "LineSpace", "TextSpacing", "TextTopMargin", _
                    "TextLeftMargin", "TextBottomMargin", "TextRightMargin", "TextAutoResizeHeight", _
                    "HorPosPageBased", "VerPosPageBased", "HorPos", "VerPos", "Width", "Height"

                    mArrayList.Add(New System.Collections.Generic.KeyValuePair(Of String, String)("=", "="))  'KeyValuePairオブジェクトの追加
                    mArrayList.Add(New System.Collections.Generic.KeyValuePair(Of String, String)("!=", "!="))  'KeyValuePairオブジェクトの追加
                    mArrayList.Add(New System.Collections.Generic.KeyValuePair(Of String, String)("<=", "<="))  'KeyValuePairオブジェクトの追加
                    mArrayList.Add(New System.Collections.Generic.KeyValuePair(Of String, String)(">=", ">="))  'KeyValuePairオブジェクトの追加
                    mArrayList.Add(New System.Collections.Generic.KeyValuePair(Of String, String)("<", "<"))  'KeyValuePairオブジェクトの追加
                    mArrayList.Add(New System.Collections.Generic.KeyValuePair(Of String, String)(">", ">"))  'KeyValuePairオブジェクトの追加
                    With Me.cboXdwGetAnnotationSign
                        .DataSource = mArrayList
                        .DisplayMember = "Value"              'プロパティ「DisplayMember」に表示するメンバ名を指定する
                        .ValueMember = "Key"
                        .SelectedValue = "="
                    End With
            End Select
        Catch ex As Exception
            ModuleMain.ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the current editor contents as a new condition row at the tail of
    ''' livXdwGetAnnotationList.
    ''' </summary>
    Private Sub btnXdwGetAnnotationAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnXdwGetAnnotationAdd.Click
        Try
            Dim mMessageControl As New eDocArrangement2Lib.MessageControlClass
            Dim mv As String = ""

            mMessageControl.Form = Me


            Dim mListViewMessage As New eDocArrangement2Lib.ListViewMessage(Me.livXdwGetAnnotationList, "", eDocArrangement2Lib.ListViewMessage.eListSequence.Tail, -1)
            mListViewMessage.NameOfMessage = "Name"
            ' The ListViewMessage is registered under the condition name and the list view's name,
            ' then fetched back under the same pair, so both keys must match.
            mMessageControl.RegisterObject("アノテーション取得条件", Me.livXdwGetAnnotationList.Name, mListViewMessage)

            Dim mLVMessage As eDocArrangement2Lib.ListViewMessage = CType(mMessageControl.GetObject("アノテーション取得条件", Me.livXdwGetAnnotationList.Name), eDocArrangement2Lib.ListViewMessage)

            ' mv is the whole condition as one string made from the display texts. For example,
            ' X座標, >= and 100 give "X座標>=100".
            mv = mv & Me.cboXdwGetAnnotationAttribute.Text
            mv = mv & Me.cboXdwGetAnnotationSign.Text
            mv = mv & Me.txtXdwGetAnnotationValue.Text

            ' Sub items take the combo display texts, not the value keys, so a row stores 正規表現
            ' rather than "Regexp".
            mLVMessage.SetSubItemMessage("Attribute", Me.cboXdwGetAnnotationAttribute.Text)
            mLVMessage.SetSubItemMessage("Sign", Me.cboXdwGetAnnotationSign.Text)
            mLVMessage.SetSubItemMessage("Value", Me.txtXdwGetAnnotationValue.Text)
            mLVMessage.SetSubItemMessage("Operation", Me.cboXdwGetAnnotationOperation.Text)

            ' The attribute's display text names the message and mv is its value.
            mMessageControl.MessageOut(Me.cboXdwGetAnnotationAttribute.Text, "アノテーション取得条件", mv)
        Catch ex As Exception
            ModuleMain.ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes every selected row; with no selection nothing changes.
    ''' </summary>
    Private Sub btnXdwGetAnnotationDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnXdwGetAnnotationDelete.Click
        Try
            Dim aListView As System.Windows.Forms.ListView
            aListView = Me.livXdwGetAnnotationList

            For Each aListViewItem As System.Windows.Forms.ListViewItem In aListView.SelectedItems
                aListView.Items.Remove(aListViewItem)
            Next

            aListView = Nothing
        Catch ex As Exception
            ModuleMain.ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected row back into the editors. If several rows are selected, the last one
    ''' enumerated wins.
    ''' </summary>
    Private Sub livXdwGetAnnotationList_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles livXdwGetAnnotationList.SelectedIndexChanged
        Try
            Dim aListView As System.Windows.Forms.ListView
            aListView = Me.livXdwGetAnnotationList

            For Each aListViewItem As System.Windows.Forms.ListViewItem In aListView.SelectedItems
                ' The attribute is set before the sign because changing the attribute can rebuild
                ' the sign list and reset it to "=", which would overwrite a sign set earlier.
                Me.cboXdwGetAnnotationAttribute.Text = aListViewItem.Text
                ' Sub items are looked up by name, so each row must have sub items named Sign,
                ' Value and Operation.
                Me.cboXdwGetAnnotationSign.Text = aListViewItem.SubItems("Sign").Text
                Me.txtXdwGetAnnotationValue.Text = aListViewItem.SubItems("Value").Text
                Me.cboXdwGetAnnotationOperation.Text = aListViewItem.SubItems("Operation").Text
            Next

            aListView = Nothing
        Catch ex As Exception
            ModuleMain.ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the selected condition row up one place; row order is the order of the conditions in
    ''' the list.
    ''' </summary>
    Private Sub btnXdwGetAnnotationUp_Click(sender As System.Object, e As System.EventArgs) Handles btnXdwGetAnnotationUp.Click
        Try
            Me.mTreeCtrl.ListViewItemUp(Me.livXdwGetAnnotationList)
        Catch ex As Exception
            ModuleMain.ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the selected condition row down one place through the same mTreeCtrl helper.
    ''' </summary>
    Private Sub btnXdwGetAnnotationDown_Click(sender As System.Object, e As System.EventArgs) Handles btnXdwGetAnnotationDown.Click
        Try
            Me.mTreeCtrl.ListViewItemDown(Me.livXdwGetAnnotationList)
        Catch ex As Exception
            ModuleMain.ErrorMessage(ex)
        End Try

    End Sub
End Class
