' Sets up and drives the configuration panel for looping over files.
' InitializeControlOnLoopFileType fills the target, grouping, sort-target and sort-order combo
' boxes with value/label pairs, then puts the check boxes and text boxes back to their defaults.
' The check-box and combo handlers switch dependent controls on or off, so only the options that
' fit the current choice can be edited. The two regex test buttons open FormRegExpTest1 seeded
' with the current pattern and copy the result back unless it was cancelled. Every handler passes
' exceptions to ErrorMessage.
Imports System.Text.RegularExpressions
Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents cboLoopFileSortTarget As ComboBox
    Friend WithEvents Label9 As Label
    Private WithEvents chkLoopFileSort As CheckBox
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents Panel155 As Panel
    Friend WithEvents txtLoopFileUntil As TextBox
    Friend WithEvents Label123 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Panel38 As Panel
    Friend WithEvents txtLoopFileGroupRegEx As TextBox
    Friend WithEvents Panel39 As Panel
    Friend WithEvents btnLoopFileGroupRegExpTest As Button
    Friend WithEvents lblLoopFileGroupRegEx As Label
    Friend WithEvents Panel37 As Panel
    Friend WithEvents cboLoopFileGroupSortOrder As ComboBox
    Friend WithEvents Label28 As Label
    Friend WithEvents cboLoopFileGroup As ComboBox
    Friend WithEvents Label3 As Label

    ''' <summary>
    ''' Turns the sort order, sort target, sort regex controls and their labels on or off together
    ''' with the check box. Enabled and Visible are separate here: the regex controls stay hidden
    ''' unless cboLoopFileSortTarget selects "RegExp", even when they are enabled.
    ''' </summary>
    Private Sub chkLoopFileSort_CheckedChanged(sender As Object, e As EventArgs) Handles chkLoopFileSort.CheckedChanged
        Try
            If chkLoopFileSort.Checked = True Then
                cboLoopFileSortOrder.Enabled = True
                cboLoopFileSortTarget.Enabled = True
                txtLoopFileSortRegEx.Enabled = True
                lblLoopFileSortRegEx.Enabled = True
                btnLoopFileSortRegExTest.Enabled = True
                Label9.Enabled = True
                Label10.Enabled = True
            Else
                cboLoopFileSortOrder.Enabled = False
                cboLoopFileSortTarget.Enabled = False
                txtLoopFileSortRegEx.Enabled = False
                lblLoopFileSortRegEx.Enabled = False
                btnLoopFileSortRegExTest.Enabled = False
                Label9.Enabled = False
                Label10.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The list of user data that is not cleared, and its label, can be edited only while clearing
    ''' user data is checked.
    ''' </summary>
    Private Sub chkLoopFileClearUserData_CheckedChanged(sender As Object, e As EventArgs) Handles chkLoopFileClearUserData.CheckedChanged
        Try
            If chkLoopFileClearUserData.Checked = True Then
                txtLoopFileUserDataNotCleared.Enabled = True
                labelPanelLoop1.Enabled = True
            Else
                txtLoopFileUserDataNotCleared.Enabled = False
                labelPanelLoop1.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hides and disables everything first, then turns options back on for the selected value. This
    ''' way switching away from "RegExp" also hides its controls again. "File" leaves the group sort
    ''' order disabled. "Folder" enables it. "RegExp" enables it and also shows the pattern box,
    ''' label and test button. If nothing is selected, for example while the combo is still being
    ''' bound, every option stays off.
    ''' </summary>
    Private Sub cboLoopFileGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboLoopFileGroup.SelectedIndexChanged
        Try
            '正規表現を空
            txtLoopFileGroupRegEx.Visible = False
            lblLoopFileGroupRegEx.Visible = False
            btnLoopFileGroupRegExpTest.Visible = False

            cboLoopFileGroupSortOrder.Enabled = False

            With cboLoopFileGroup
                If .SelectedValue Is Nothing = False Then
                    Select Case .SelectedValue.ToString
                        Case "Folder"
                            cboLoopFileGroupSortOrder.Enabled = True
                        Case "RegExp"
                            '正規表現オプションを有効
                            txtLoopFileGroupRegEx.Visible = True
                            lblLoopFileGroupRegEx.Visible = True
                            btnLoopFileGroupRegExpTest.Visible = True
                            cboLoopFileGroupSortOrder.Enabled = True
                    End Select
                End If
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Works like the group handler. Only the sort target "RegExp" shows the pattern controls.
    ''' "File", "FullPath", "UpdateDate" and "CreateDate" hide them but keep the text already typed.
    ''' </summary>
    Private Sub cboLoopFileSortTarget_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboLoopFileSortTarget.SelectedIndexChanged
        Try
            '正規表現を空
            txtLoopFileSortRegEx.Visible = False
            lblLoopFileSortRegEx.Visible = False
            btnLoopFileSortRegExTest.Visible = False

            With cboLoopFileSortTarget
                If .SelectedValue Is Nothing = False Then
                    Select Case .SelectedValue.ToString
                        Case "RegExp"
                            '正規表現オプションを有効
                            txtLoopFileSortRegEx.Visible = True
                            lblLoopFileSortRegEx.Visible = True
                            btnLoopFileSortRegExTest.Visible = True
                    End Select
                End If
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the current group pattern to the test dialog and waits for it modally. The text box
    ''' is overwritten only when the dialog's Cancel is False, so cancelling keeps the old pattern.
    ''' </summary>
    Private Sub btnLoopFileGroupRegExpTest_Click(sender As Object, e As EventArgs) Handles btnLoopFileGroupRegExpTest.Click
        Try
            Dim regfrm As New FormRegExpTest1
            regfrm.SetRegExp(txtLoopFileGroupRegEx.Text)
            regfrm.ShowDialog(Me)
            If regfrm.Cancel = False Then
                txtLoopFileGroupRegEx.Text = regfrm.GetRegExp
            End If
            regfrm.Close()
            regfrm = Nothing

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same round trip as the group test button, but for the sort pattern.
    ''' </summary>
    Private Sub btnLoopFileSortRegExTest_Click(sender As Object, e As EventArgs) Handles btnLoopFileSortRegExTest.Click
        Try
            Dim regfrm As New FormRegExpTest1
            regfrm.SetRegExp(txtLoopFileSortRegEx.Text)
            regfrm.ShowDialog(Me)
            If regfrm.Cancel = False Then
                txtLoopFileSortRegEx.Text = regfrm.GetRegExp
            End If
            regfrm.Close()
            regfrm = Nothing

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

#Region "ファイル検索"
    ''' <summary>
    ''' Resets every loop-over-files control for the tree node being edited. Extra target names come
    ''' from the "SearchFileType" entries that mTreeCtrl finds from the node's parent, so vNode must
    ''' have a parent.
    ''' </summary>
    Private Sub InitializeControlOnLoopFileType(ByVal vNode As TreeNode)

        Dim enumAry As New ArrayList
        mTreeCtrl.FindTagEnumerateNames("SearchFileType", vNode.Parent, enumAry)

        '対象を設定（デフォルトはメイン画面のファイルリスト）
        Dim comboTarget As New eDocArrangement2Lib.ComboBoxClass(Me.cboLoopTarget)
        ' The fixed first target is the main screen's file list. The names found are added after
        ' it with a single argument each.
        comboTarget.AddItem("MainFileList", "メイン画面のファイルリスト")

        '前行で定義した任意の文字をtargetのコンボに追加
        For Each stEnum As String In enumAry
            comboTarget.AddItem(stEnum)
        Next

        ' With no reference name, the main file list is selected by value. Otherwise the pattern
        ' \((.+)\) picks out the text between the first "(" and the last ")", and that text is
        ' selected by its displayed label. For example, "Loop(ListA)" yields "ListA", which must
        ' match one of the names added above.
        If Me.mAddProcRefName = "" Then
            comboTarget.BindData("MainFileList", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)
        Else
            comboTarget.BindData(eDocArrangement2Lib.CommonLibClass.GetStringWithRegEx(Me.mAddProcRefName, "\((.+)\)", RegexOptions.None), eDocArrangement2Lib.ComboBoxClass.SelectType.text)
        End If

        comboTarget = Nothing

        'デフォルト(Listondir)の選択
        Dim comboGroup As New eDocArrangement2Lib.ComboBoxClass(Me.cboLoopFileGroup)
        comboGroup.AddItem("File", "なし(ファイル)")
        comboGroup.AddItem("Folder", "フォルダ")
        comboGroup.AddItem("RegExp", "フルパスの一部(正規表現)")
        ' Grouping defaults to "File", meaning no grouping. The SelectedIndexChanged handler then
        ' leaves the group regex hidden and the group sort order disabled.
        comboGroup.BindData("File", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)

        Me.txtLoopFileGroupRegEx.Text = ""

        '並び順のコンボ
        Dim comboGroupOrder As New eDocArrangement2Lib.ComboBoxClass(Me.cboLoopFileGroupSortOrder)
        comboGroupOrder.AddItem("Ascending", "昇順")
        comboGroupOrder.AddItem("NaturalAscending", "昇順 (自然順)")
        comboGroupOrder.AddItem("Descending", "降順")
        comboGroupOrder.AddItem("NaturalDescending", "降順 (自然順)")
        comboGroupOrder.BindData("Ascending", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)

        ' These keys are the values the sort-target handler tests. Only "RegExp" needs a pattern.
        Dim comboSortTarget As New eDocArrangement2Lib.ComboBoxClass(Me.cboLoopFileSortTarget)
        comboSortTarget.AddItem("File", "ファイル")
        comboSortTarget.AddItem("FullPath", "フルパス")
        comboSortTarget.AddItem("RegExp", "フルパスの一部(正規表現)")
        comboSortTarget.AddItem("UpdateDate", "更新日")
        comboSortTarget.AddItem("CreateDate", "作成日")
        comboSortTarget.BindData("File", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)

        Dim comboSortOrder As New eDocArrangement2Lib.ComboBoxClass(Me.cboLoopFileSortOrder)
        comboSortOrder.AddItem("Ascending", "昇順")
        comboSortOrder.AddItem("NaturalAscending", "昇順 (自然順)")
        comboSortOrder.AddItem("Descending", "降順")
        comboSortOrder.AddItem("NaturalDescending", "降順 (自然順)")
        comboSortOrder.BindData("Ascending", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)

        '各Controlを初期化
        Me.chkLoopFileSort.Checked = False
        chkLoopFileSort_CheckedChanged(Nothing, Nothing)

        ' Clearing user data is on by default. The direct handler call enables the field for
        ' exceptions, which then starts out empty.
        Me.chkLoopFileClearUserData.Checked = True
        chkLoopFileClearUserData_CheckedChanged(Nothing, Nothing)
        Me.txtLoopFileUserDataNotCleared.Text = ""
        Me.txtLoopFileUntil.Text = ""

        ' Error catching is off and no error procedure is named by default.
        Me.chkLoopFileErrCatch.Checked = False
        Me.txtLoopFileErrorProc.Text = ""

    End Sub


#End Region

End Class
