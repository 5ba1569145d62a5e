' Builds the mail-server list page of the configuration form and handles events for it and for the
' move/copy settings page. CreatePanelMailServerList creates the page's inner controls, stacks
' them with top docking inside PanelMailServerList, and adds that panel to SplitContainer1.Panel2.
' The page's button hands off to AddMailServer. The move/copy handlers keep dependent controls in
' step: the overlap combo box decides whether the merge-attribute check box is usable, and the
' rename and split check boxes enable or disable the panels that hold their options. Three of the
' four handlers wrap their work in Try and pass any exception to ErrorMessage.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to these controls, and
    ''' CreatePanelMailServerList assigns all of them except PanelMailServerList.
    ''' </summary>
    Friend WithEvents PanelMailServerList As System.Windows.Forms.Panel
    Friend WithEvents Panel90 As System.Windows.Forms.Panel
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents MailServerListPanel2 As System.Windows.Forms.Panel
    Friend WithEvents MailServerListLabel3 As System.Windows.Forms.Label
    Friend WithEvents MailServerListPanel1 As System.Windows.Forms.Panel
    Friend WithEvents btnMailServerListAddMailServer As System.Windows.Forms.Button

    ''' <summary>
    ''' Delegates to AddMailServer, and any exception is shown through ErrorMessage instead of
    ''' escaping the click event.
    ''' </summary>
    Private Sub btnMailServerListAddMailServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMailServerListAddMailServer.Click
        Try
            Me.AddMailServer()

        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Precondition: PanelMailServerList and SplitContainer1 must already exist, because this
    ''' method creates only the inner controls, then calls SuspendLayout on PanelMailServerList and
    ''' adds it to SplitContainer1.Panel2.
    ''' </summary>
    Private Sub CreatePanelMailServerList()
        Me.Panel90 = New System.Windows.Forms.Panel()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.MailServerListPanel2 = New System.Windows.Forms.Panel()
        Me.MailServerListLabel3 = New System.Windows.Forms.Label()
        Me.MailServerListPanel1 = New System.Windows.Forms.Panel()
        Me.btnMailServerListAddMailServer = New System.Windows.Forms.Button()
        ' Layout is suspended on each container being filled, so docking is worked out at the
        ' ResumeLayout calls at the end rather than after every property change.
        Me.PanelMailServerList.SuspendLayout()
        Me.MailServerListPanel2.SuspendLayout()
        Me.MailServerListPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelMailServerList
        '
        Me.PanelMailServerList.Controls.Add(Me.MailServerListPanel2)
        ' The order of these Add calls sets the stacking, because top-docked controls are laid out
        ' from the last added to the first. Label37, added last, sits at y 0 with height 18.
        ' Panel90 follows at 18 with height 0. MailServerListPanel1 spans 18 to 73, and
        ' MailServerListPanel2 spans 73 to 142. Reordering the calls reorders the page.
        Me.PanelMailServerList.Controls.Add(Me.MailServerListPanel1)
        Me.PanelMailServerList.Controls.Add(Me.Panel90)
        Me.PanelMailServerList.Controls.Add(Me.Label37)
        ' This position and size are fixed inside the split container's second panel, and the
        ' width of 423 matches the width given to each top-docked child.
        Me.PanelMailServerList.Location = New System.Drawing.Point(189, 91)
        Me.PanelMailServerList.Name = "PanelMailServerList"
        Me.PanelMailServerList.Size = New System.Drawing.Size(423, 269)
        Me.PanelMailServerList.TabIndex = 21
        '
        'Panel90
        '
        Me.Panel90.AutoSize = True
        ' With AutoSize on and no children added here, this panel stays at height 0, so it takes
        ' no space between the heading and the button row.
        Me.Panel90.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel90.Location = New System.Drawing.Point(0, 18)
        Me.Panel90.Name = "Panel90"
        Me.Panel90.Size = New System.Drawing.Size(423, 0)
        Me.Panel90.TabIndex = 12
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.Color.Gray
        Me.Label37.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label37.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label37.Location = New System.Drawing.Point(0, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label37.Size = New System.Drawing.Size(423, 18)
        Me.Label37.TabIndex = 11
        Me.Label37.Text = "メールサーバー設定"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MailServerListPanel2
        '
        Me.MailServerListPanel2.Controls.Add(Me.MailServerListLabel3)
        Me.MailServerListPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerListPanel2.Location = New System.Drawing.Point(0, 73)
        Me.MailServerListPanel2.Name = "MailServerListPanel2"
        ' Padding of 10 on every side shrinks the fill-docked hint label to 403 by 49, which is
        ' 423 minus 20 and 69 minus 20.
        Me.MailServerListPanel2.Padding = New System.Windows.Forms.Padding(10)
        Me.MailServerListPanel2.Size = New System.Drawing.Size(423, 69)
        Me.MailServerListPanel2.TabIndex = 22
        '
        'MailServerListLabel3
        '
        Me.MailServerListLabel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MailServerListLabel3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MailServerListLabel3.Location = New System.Drawing.Point(10, 10)
        Me.MailServerListLabel3.Name = "MailServerListLabel3"
        Me.MailServerListLabel3.Size = New System.Drawing.Size(403, 49)
        Me.MailServerListLabel3.TabIndex = 13
        Me.MailServerListLabel3.Text = "ツリーのノードの右クリックメニューからも追加できます。"
        '
        'MailServerListPanel1
        '
        Me.MailServerListPanel1.Controls.Add(Me.btnMailServerListAddMailServer)
        Me.MailServerListPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerListPanel1.Location = New System.Drawing.Point(0, 18)
        Me.MailServerListPanel1.Name = "MailServerListPanel1"
        Me.MailServerListPanel1.Size = New System.Drawing.Size(423, 55)
        Me.MailServerListPanel1.TabIndex = 21
        '
        'btnMailServerListAddMailServer
        '
        Me.btnMailServerListAddMailServer.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' The button is not docked, so it keeps an absolute position of 14, 15 inside the 55-high
        ' MailServerListPanel1, which leaves 12 pixels below its 28-pixel height.
        Me.btnMailServerListAddMailServer.Location = New System.Drawing.Point(14, 15)
        Me.btnMailServerListAddMailServer.Name = "btnMailServerListAddMailServer"
        Me.btnMailServerListAddMailServer.Size = New System.Drawing.Size(168, 28)
        Me.btnMailServerListAddMailServer.TabIndex = 12
        Me.btnMailServerListAddMailServer.Text = "メールサーバーの追加"
        Me.btnMailServerListAddMailServer.UseVisualStyleBackColor = True
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelMailServerList)
        ' Layout resumes without an immediate pass, and then PerformLayout on the outer panel
        ' applies the docking of its four children in one go.
        Me.PanelMailServerList.ResumeLayout(False)
        Me.PanelMailServerList.PerformLayout()
        Me.MailServerListPanel2.ResumeLayout(False)
        Me.MailServerListPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' WithEvents fields for the move/copy page. Of these, the handlers below use
    ''' cboMoveCopyOverlap, chkMoveCopyMargeDocAttribute, chkMoveCopyRename, MoveCopyPanel1,
    ''' chkMoveCopySplit and MoveCopyPanel21.
    ''' </summary>
    Friend WithEvents PanelMoveCopy As System.Windows.Forms.Panel
    Friend WithEvents Panel156 As System.Windows.Forms.Panel
    Friend WithEvents Panel157 As System.Windows.Forms.Panel
    Friend WithEvents Panel167 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents chkMoveCopyRename As System.Windows.Forms.CheckBox
    Friend WithEvents Panel168 As System.Windows.Forms.Panel
    Friend WithEvents Panel169 As System.Windows.Forms.Panel
    Friend WithEvents txtMoveCopyFolderTo As System.Windows.Forms.TextBox
    Friend WithEvents lblMoveCopyFolderTo As System.Windows.Forms.Label
    Friend WithEvents Panel158 As System.Windows.Forms.Panel
    Friend WithEvents Panel159 As System.Windows.Forms.Panel
    Friend WithEvents txtMoveCopyFolderFrom As System.Windows.Forms.TextBox
    Friend WithEvents lblMoveCopyFolderFrom As System.Windows.Forms.Label
    Friend WithEvents lblMoveCopyTitle As System.Windows.Forms.Label
    Friend WithEvents MoveCopyPanel1 As System.Windows.Forms.Panel
    Friend WithEvents txtMoveCopyRename As System.Windows.Forms.TextBox
    Friend WithEvents Label135 As System.Windows.Forms.Label
    Friend WithEvents MoveCopyPanel5 As System.Windows.Forms.Panel
    Friend WithEvents cboMoveCopyOverlap As System.Windows.Forms.ComboBox
    Friend WithEvents lblMoveCopyOverlap As System.Windows.Forms.Label
    Friend WithEvents MoveCopyPanel20 As System.Windows.Forms.Panel
    Friend WithEvents MoveCopyGroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents MoveCopyPanel21 As System.Windows.Forms.Panel
    Friend WithEvents MoveCopyPanel23 As System.Windows.Forms.Panel
    Friend WithEvents MoveCopyGroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents MoveCopyPanel25 As System.Windows.Forms.Panel
    Friend WithEvents txtMoveCopySplitCondition As System.Windows.Forms.TextBox
    Friend WithEvents MoveCopyLabel4 As System.Windows.Forms.Label
    Friend WithEvents chkMoveCopySplitCondition As System.Windows.Forms.CheckBox
    Friend WithEvents MoveCopyPanel22 As System.Windows.Forms.Panel
    Friend WithEvents MoveCopyGroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents MoveCopyPanel24 As System.Windows.Forms.Panel
    Friend WithEvents MoveCopyLabel2 As System.Windows.Forms.Label
    Friend WithEvents txtMoveCopySplitPageCheck As System.Windows.Forms.TextBox
    Friend WithEvents MoveCopyLabel1 As System.Windows.Forms.Label
    Friend WithEvents chkMoveCopySplitPageCheck As System.Windows.Forms.CheckBox
    Friend WithEvents chkMoveCopySplit As System.Windows.Forms.CheckBox
    Friend WithEvents MoveCopyPanel30 As System.Windows.Forms.Panel
    Friend WithEvents chkMoveCopyMargeDocAttribute As System.Windows.Forms.CheckBox
    Friend WithEvents chkMoveCopyCopyDelete As System.Windows.Forms.CheckBox
    Friend WithEvents MoveCopyPanel31 As System.Windows.Forms.Panel
    Friend WithEvents chkMoveCopySetFileNameToUserData As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' The merge check box is enabled only for two exact strings, insert at the start or at the end
    ''' of an XDW document. The test is on the displayed text, so any other item, an empty selection
    ''' or a reworded item disables it. Because this runs only when the selection changes, the check
    ''' box keeps whatever state was set before the first change.
    ''' </summary>
    Private Sub cboMoveCopyOverlap_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMoveCopyOverlap.SelectedIndexChanged
        If cboMoveCopyOverlap.Text = "XDW文書の先頭に挿入" OrElse cboMoveCopyOverlap.Text = "XDW文書の末尾に挿入" Then
            chkMoveCopyMargeDocAttribute.Enabled = True
        Else
            chkMoveCopyMargeDocAttribute.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the check box onto MoveCopyPanel1. Disabling a panel also disables every control
    ''' inside it, so its contents cannot be used while the box is unchecked.
    ''' </summary>
    Private Sub chkMoveCopyRename_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMoveCopyRename.CheckedChanged
        Try
            If Me.chkMoveCopyRename.Checked Then
                Me.MoveCopyPanel1.Enabled = True
            Else
                Me.MoveCopyPanel1.Enabled = False
            End If
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same pattern for splitting: MoveCopyPanel21 and all of its children track
    ''' chkMoveCopySplit.Checked, and ErrorMessage reports any exception.
    ''' </summary>
    Private Sub chkMoveCopySplit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMoveCopySplit.CheckedChanged
        Try
            If Me.chkMoveCopySplit.Checked Then
                Me.MoveCopyPanel21.Enabled = True
            Else
                Me.MoveCopyPanel21.Enabled = False
            End If
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub
End Class
