' Builds two settings panels in code and handles export and import of the sequential-number
' settings. Export takes the subtree at mSequentialNumberListFullPathKey from mSetting, wraps it
' in a DataClass and serializes it with DataSaveLoadClass under mSequentialNumberImportExportName.
' Import, triggered by dropping a file on SeqNumListImportLabel, first serializes the current
' subtree the same way as a fallback. It then deletes the existing data, tree node and panel,
' inserts the imported text under "Home" at number 2, and rebuilds that part of the tree. The
' Create methods build only the child controls, so PanelSequentialNumberList, PanelToolHome and
' SplitContainer1 must already exist before they are called.
Option Strict On

Imports BelvoRo.Control
Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every control below except PanelSequentialNumberList itself is instantiated in
    ''' CreatePanelSequentialNumberList, so nothing may touch them before that method runs.
    ''' </summary>
    Friend WithEvents PanelSequentialNumberList As System.Windows.Forms.Panel
    Friend WithEvents SeqNumListLabel3 As System.Windows.Forms.Label
    Friend WithEvents btnSequentialNumberListAddSequentialNumber As System.Windows.Forms.Button
    Friend WithEvents SeqNumListLabel24 As System.Windows.Forms.Label
    Friend WithEvents SequentialNumberListPanel2 As System.Windows.Forms.Panel
    Friend WithEvents SequentialNumberListPanel1 As System.Windows.Forms.Panel
    Friend WithEvents SequentialNumberListPanel4 As System.Windows.Forms.Panel
    Friend WithEvents SeqNumListImportLabel As System.Windows.Forms.Label
    Friend WithEvents SequentialNumberListPanel3 As Panel
    Friend WithEvents btnSequentialNumberListExportSequentialNumber As Button

    ''' <summary>
    ''' Any exception from AddSequentialNumber is shown through ErrorMessage instead of escaping the
    ''' click event.
    ''' </summary>
    Private Sub btnSequentialNumberListAddSequentialNumber_Click(sender As Object, e As EventArgs) Handles btnSequentialNumberListAddSequentialNumber.Click
        Try
            '連番追加
            AddSequentialNumber()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the current sequential-number settings to a text file in the same format that the
    ''' drop-import handler below reads back.
    ''' </summary>
    Private Sub btnSequentialNumberListExportSequentialNumber_Click(sender As Object, e As EventArgs) Handles btnSequentialNumberListExportSequentialNumber.Click
        Try
            '連番設定のエクスポート
            '保存先ファイル選択
            Dim sfile As New SaveFileDialog()
            sfile.Filter = "テキストファイル(*.txt)|*.txt|すべてのファイル(*.*)|*.*"
            sfile.FilterIndex = 1
            ' The suggested name is mSequentialNumberImportExportName, an underscore, an
            ' eight-digit date, an underscore and a six-digit 24-hour time, so repeated exports do
            ' not collide by default.
            sfile.FileName = String.Format("{0}_{1}.txt", mSequentialNumberImportExportName, Date.Now.ToString("yyyyMMdd_HHmmss"))
            Dim saveToPath As String = SaveFile(sfile)
            ' A zero-length path from SaveFile ends the export before any settings are read or any
            ' file is written.
            If saveToPath.Length = 0 Then
                Exit Sub
            End If

            'データの取り出し
            Dim targetSetting As TreeDBClass = mSetting.ThreadOfPath(mSequentialNumberListFullPathKey)
            Dim d As New DataClass
            targetSetting.ThreadOfDataClass(d.CreateThread(targetSetting.Name))
            d.ReStructure(InstanceCode.InstMaster)

            Dim dsl As New DataSaveLoadClass
            ' The second argument is the name the import passes to InsertLoadString, so an export
            ' only round-trips while both sides use mSequentialNumberImportExportName.
            Dim s As String = dsl.GetSaveString(d, mSequentialNumberImportExportName)

            'テキスト出力
            Using sw As New IO.StreamWriter(saveToPath, False, New System.Text.UTF8Encoding(False))
                sw.Write(s)
            End Using
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only file-drop data gets the Copy effect; for anything else the effect is None, so the
    ''' DragDrop handler is not raised for it.
    ''' </summary>
    Private Sub SeqNumListImportLabel_DragEnter(sender As Object, e As DragEventArgs) Handles SeqNumListImportLabel.DragEnter
        e.Effect = If(e.Data.GetDataPresent(DataFormats.FileDrop), DragDropEffects.Copy, DragDropEffects.None)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Replaces all sequential-number settings with the contents of a dropped export file after the
    ''' user confirms.
    ''' </summary>
    Private Sub SeqNumListImportLabel_DragDrop(sender As Object, e As DragEventArgs) Handles SeqNumListImportLabel.DragDrop
        Try
            'ドロップしたファイルの取得
            Dim importPaths() As String = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
            If importPaths.Length = 0 Then
                Exit Sub
            End If

            'インポートファイル読み込み
            Dim importFullString As String = String.Empty
            ' The whole file is read before anything is changed, so an unreadable file reaches
            ' ErrorMessage with the existing settings still intact.
            Using sr As New IO.StreamReader(importPaths(0), New System.Text.UTF8Encoding(False))
                importFullString = sr.ReadToEnd()
            End Using

            'メッセージ
            Dim showMessage As String = String.Join(vbCrLf & vbCrLf, New String() {
                                                    String.Format("連番設定ファイル {0} から連番設定をインポートします。", importPaths(0)),
                                                    "既存の連番設定は全て削除されます。",
                                                    "よろしいですか？"})
            ' Button2 (No) is the default, so pressing Enter cancels; any answer other than Yes
            ' leaves the settings untouched.
            If MessageBoxEx.Show(Me, showMessage, "連番設定インポート", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) _
                <> DialogResult.Yes Then
                Exit Sub
            End If

            '既存設定クリア用のデータ作成
            Dim sequentialNumberSetting As TreeDBClass = mSetting.ThreadOfPath(mSequentialNumberListFullPathKey)
            Dim d As New DataClass
            sequentialNumberSetting.ThreadOfDataClass(d.CreateThread(sequentialNumberSetting.Name))
            d.ReStructure(InstanceCode.InstMaster)
            Dim dsl1 As New DataSaveLoadClass
            Dim createString As String = dsl1.GetSaveString(d, mSequentialNumberImportExportName)

            '既存の設定破棄
            Dim home As TreeDBClass = mSetting.Thread("Home")
            home.RemoveData(mSequentialNumberListKey)

            ' The node is looked up by path before its panel is removed, and is then detached from
            ' TreeView1 so the reload below does not leave a duplicate.
            Dim node As TreeNode = mTreeCtrl.GetNodeFromPath(mSequentialNumberListFullPathKey)
            mTreeCtrl.RemovePanel(mSetting, mSequentialNumberListFullPathKey)
            node.Remove()

            '既存設定の初期化
            Dim dsl As New DataSaveLoadForTreeDBClass
            ' The position 2 passed here is the same number read back with ThreadOfNumber(2) when
            ' the tree is rebuilt.
            dsl.InsertLoadString(home, importFullString, mSequentialNumberImportExportName, 2)
            ' This flag decides whether the pre-import settings are restored and whether the
            ' import is reported as a success or a failure.
            Dim hasSequentialNumber As Boolean = home.Exists(mSequentialNumberListKey)
            '連番設定がインポート対象に存在しないときの処理
            If hasSequentialNumber = False Then
                'データの初期化
                dsl.InsertLoadString(home, createString, mSequentialNumberImportExportName, 2)
            End If

            'ツリー再読込
            Dim s As TreeDBClass = home.ThreadOfNumber(2)

            Dim tvsave As New TreeViewSaveLoadForTreeDBClass(TreeView1)
            tvsave.TreeData = s
            Dim n As TreeNode = mTreeCtrl.GetNodeFromPath(mDatabaseListFullPathKey)
            ' The rebuilt subtree is loaded in Insert mode relative to the node at
            ' mDatabaseListFullPathKey, which was not removed, so it serves as the anchor for
            ' placing the new node.
            tvsave.Load(n, TreeViewSaveLoadForTreeDBClass.eCreateMode.Insert, True)

            '連番設定を選択
            TreeView1.SelectedNode = mTreeCtrl.GetNodeFromPath(mSequentialNumberListFullPathKey)

            'メッセージ
            Dim resultMessage As String = String.Empty
            Dim resultMessageBoxIcon As MessageBoxIcon = MessageBoxIcon.Information
            ' Both outcomes use one message box call; only the text and the icon differ.
            If hasSequentialNumber = True Then
                'インポート対象に連番設定あり
                resultMessage = String.Join(vbCrLf & vbCrLf, New String() {
                                        String.Format("連番設定ファイル {0} から連番設定をインポートしました。", importPaths(0))
                                                     })
                resultMessageBoxIcon = MessageBoxIcon.Information
            Else
                'インポート対象に連番設定なし
                resultMessage = String.Join(vbCrLf & vbCrLf, New String() {
                                        String.Format("連番設定ファイル {0} からの連番設定インポートに失敗しました。", importPaths(0))
                                                     })
                ' The failure message with the Error icon appears only when the key was missing
                ' from the imported text and the fallback was used.
                resultMessageBoxIcon = MessageBoxIcon.Error
            End If
            MessageBoxEx.Show(Me, resultMessage, "連番設定インポート", MessageBoxButtons.OK, resultMessageBoxIcon, MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            ' This catches failures from file reading, loading and tree rebuilding alike; no
            ' rollback happens here beyond what was already done.
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 連番パネル 作成
    ''' </summary>
    Private Sub CreatePanelSequentialNumberList()

        ' Only the children are created here; PanelSequentialNumberList is reused, so calling this
        ' before that panel exists fails at its SuspendLayout below.
        Me.SequentialNumberListPanel4 = New System.Windows.Forms.Panel()
        Me.SeqNumListImportLabel = New System.Windows.Forms.Label()
        Me.SequentialNumberListPanel3 = New System.Windows.Forms.Panel()
        Me.btnSequentialNumberListExportSequentialNumber = New System.Windows.Forms.Button()
        Me.SequentialNumberListPanel2 = New System.Windows.Forms.Panel()
        Me.SeqNumListLabel3 = New System.Windows.Forms.Label()
        Me.SequentialNumberListPanel1 = New System.Windows.Forms.Panel()
        Me.btnSequentialNumberListAddSequentialNumber = New System.Windows.Forms.Button()
        Me.SeqNumListLabel24 = New System.Windows.Forms.Label()
        ' Layout is suspended on every container being filled and resumed at the end with False,
        ' so the docked children are arranged once instead of after each property change.
        Me.PanelSequentialNumberList.SuspendLayout()
        Me.SequentialNumberListPanel4.SuspendLayout()
        Me.SequentialNumberListPanel3.SuspendLayout()
        Me.SequentialNumberListPanel2.SuspendLayout()
        Me.SequentialNumberListPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelSequentialNumberList
        '
        Me.PanelSequentialNumberList.Controls.Add(Me.SequentialNumberListPanel4)
        Me.PanelSequentialNumberList.Controls.Add(Me.SequentialNumberListPanel3)
        Me.PanelSequentialNumberList.Controls.Add(Me.SequentialNumberListPanel2)
        Me.PanelSequentialNumberList.Controls.Add(Me.SequentialNumberListPanel1)
        Me.PanelSequentialNumberList.Controls.Add(Me.SeqNumListLabel24)
        ' The outer panel is not docked, so this fixed location and size apply until other code
        ' changes them.
        Me.PanelSequentialNumberList.Location = New System.Drawing.Point(34, 45)
        Me.PanelSequentialNumberList.Name = "PanelSequentialNumberList"
        Me.PanelSequentialNumberList.Size = New System.Drawing.Size(463, 308)
        Me.PanelSequentialNumberList.TabIndex = 44
        '
        'SequentialNumberListPanel4
        '
        Me.SequentialNumberListPanel4.Controls.Add(Me.SeqNumListImportLabel)
        Me.SequentialNumberListPanel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.SequentialNumberListPanel4.Location = New System.Drawing.Point(0, 164)
        Me.SequentialNumberListPanel4.Name = "SequentialNumberListPanel4"
        ' The padding of 10 on each side leaves the filled import label at (10, 10) with a size of
        ' 463-20=443 by 60-20=40.
        Me.SequentialNumberListPanel4.Padding = New System.Windows.Forms.Padding(10)
        Me.SequentialNumberListPanel4.Size = New System.Drawing.Size(463, 60)
        Me.SequentialNumberListPanel4.TabIndex = 22
        '
        'SeqNumListImportLabel
        '
        Me.SeqNumListImportLabel.AllowDrop = True
        Me.SeqNumListImportLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SeqNumListImportLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SeqNumListImportLabel.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SeqNumListImportLabel.Location = New System.Drawing.Point(10, 10)
        Me.SeqNumListImportLabel.Name = "SeqNumListImportLabel"
        Me.SeqNumListImportLabel.Padding = New System.Windows.Forms.Padding(10, 10, 0, 10)
        Me.SeqNumListImportLabel.Size = New System.Drawing.Size(443, 40)
        Me.SeqNumListImportLabel.TabIndex = 13
        Me.SeqNumListImportLabel.Text = "連番設定のインポート(ここにエクスポートファイルをドロップ)"
        '
        'SequentialNumberListPanel3
        '
        Me.SequentialNumberListPanel3.Controls.Add(Me.btnSequentialNumberListExportSequentialNumber)
        Me.SequentialNumberListPanel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.SequentialNumberListPanel3.Location = New System.Drawing.Point(0, 109)
        Me.SequentialNumberListPanel3.Name = "SequentialNumberListPanel3"
        Me.SequentialNumberListPanel3.Size = New System.Drawing.Size(463, 55)
        Me.SequentialNumberListPanel3.TabIndex = 21
        '
        'btnSequentialNumberListExportSequentialNumber
        '
        Me.btnSequentialNumberListExportSequentialNumber.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSequentialNumberListExportSequentialNumber.Location = New System.Drawing.Point(14, 15)
        Me.btnSequentialNumberListExportSequentialNumber.Name = "btnSequentialNumberListExportSequentialNumber"
        Me.btnSequentialNumberListExportSequentialNumber.Size = New System.Drawing.Size(192, 28)
        Me.btnSequentialNumberListExportSequentialNumber.TabIndex = 12
        Me.btnSequentialNumberListExportSequentialNumber.Text = "連番設定のエクスポート"
        Me.btnSequentialNumberListExportSequentialNumber.UseVisualStyleBackColor = True
        '
        'SequentialNumberListPanel2
        '
        Me.SequentialNumberListPanel2.Controls.Add(Me.SeqNumListLabel3)
        Me.SequentialNumberListPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.SequentialNumberListPanel2.Location = New System.Drawing.Point(0, 73)
        Me.SequentialNumberListPanel2.Name = "SequentialNumberListPanel2"
        Me.SequentialNumberListPanel2.Padding = New System.Windows.Forms.Padding(10)
        Me.SequentialNumberListPanel2.Size = New System.Drawing.Size(463, 36)
        Me.SequentialNumberListPanel2.TabIndex = 20
        '
        'SeqNumListLabel3
        '
        Me.SeqNumListLabel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SeqNumListLabel3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SeqNumListLabel3.Location = New System.Drawing.Point(10, 10)
        Me.SeqNumListLabel3.Name = "SeqNumListLabel3"
        Me.SeqNumListLabel3.Size = New System.Drawing.Size(443, 16)
        Me.SeqNumListLabel3.TabIndex = 13
        Me.SeqNumListLabel3.Text = "ツリーのノードの右クリックメニューからも連番を追加できます。"
        '
        'SequentialNumberListPanel1
        '
        Me.SequentialNumberListPanel1.Controls.Add(Me.btnSequentialNumberListAddSequentialNumber)
        Me.SequentialNumberListPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.SequentialNumberListPanel1.Location = New System.Drawing.Point(0, 18)
        Me.SequentialNumberListPanel1.Name = "SequentialNumberListPanel1"
        Me.SequentialNumberListPanel1.Size = New System.Drawing.Size(463, 55)
        Me.SequentialNumberListPanel1.TabIndex = 19
        '
        'btnSequentialNumberListAddSequentialNumber
        '
        Me.btnSequentialNumberListAddSequentialNumber.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSequentialNumberListAddSequentialNumber.Location = New System.Drawing.Point(14, 15)
        Me.btnSequentialNumberListAddSequentialNumber.Name = "btnSequentialNumberListAddSequentialNumber"
        Me.btnSequentialNumberListAddSequentialNumber.Size = New System.Drawing.Size(150, 28)
        Me.btnSequentialNumberListAddSequentialNumber.TabIndex = 12
        Me.btnSequentialNumberListAddSequentialNumber.Text = "連番の追加"
        Me.btnSequentialNumberListAddSequentialNumber.UseVisualStyleBackColor = True
        '
        'SeqNumListLabel24
        '
        Me.SeqNumListLabel24.BackColor = System.Drawing.Color.Gray
        Me.SeqNumListLabel24.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeqNumListLabel24.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SeqNumListLabel24.Location = New System.Drawing.Point(0, 0)
        Me.SeqNumListLabel24.Name = "SeqNumListLabel24"
        Me.SeqNumListLabel24.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.SeqNumListLabel24.Size = New System.Drawing.Size(463, 18)
        Me.SeqNumListLabel24.TabIndex = 11
        Me.SeqNumListLabel24.Text = "連番設定"
        Me.SeqNumListLabel24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelSequentialNumberList)
        Me.PanelSequentialNumberList.ResumeLayout(False)
        Me.SequentialNumberListPanel4.ResumeLayout(False)
        Me.SequentialNumberListPanel3.ResumeLayout(False)
        Me.SequentialNumberListPanel2.ResumeLayout(False)
        Me.SequentialNumberListPanel1.ResumeLayout(False)
        ' ResumeLayout(False) re-enables layout without forcing an immediate pass; the pending
        ' layout runs on the next layout event.
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' These controls are instantiated in CreatePanelToolHome, except PanelToolHome itself, which
    ''' must exist before that method is called.
    ''' </summary>
    Friend WithEvents PanelToolHome As Panel
    Friend WithEvents ToolsHomeLabel1 As Label
    Friend WithEvents ToolsHomePanel2 As Panel
    Friend WithEvents ToolsHomeLabel2 As Label

    ''' <summary>
    ''' Builds the developer-tools home panel with the same pattern as the sequential-number panel:
    ''' a gray header label above a padded text panel, added to SplitContainer1.Panel2.
    ''' </summary>
    Private Sub CreatePanelToolHome()
        Me.ToolsHomePanel2 = New System.Windows.Forms.Panel()
        Me.ToolsHomeLabel2 = New System.Windows.Forms.Label()
        Me.ToolsHomeLabel1 = New System.Windows.Forms.Label()
        Me.PanelToolHome.SuspendLayout()
        Me.ToolsHomePanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelToolHome
        '
        Me.PanelToolHome.Controls.Add(Me.ToolsHomePanel2)
        Me.PanelToolHome.Controls.Add(Me.ToolsHomeLabel1)
        Me.PanelToolHome.Location = New System.Drawing.Point(171, 80)
        Me.PanelToolHome.Name = "PanelToolHome"
        Me.PanelToolHome.Size = New System.Drawing.Size(458, 290)
        Me.PanelToolHome.TabIndex = 16
        '
        'ToolsHomePanel2
        '
        Me.ToolsHomePanel2.Controls.Add(Me.ToolsHomeLabel2)
        Me.ToolsHomePanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolsHomePanel2.Location = New System.Drawing.Point(0, 18)
        Me.ToolsHomePanel2.Name = "ToolsHomePanel2"
        Me.ToolsHomePanel2.Padding = New System.Windows.Forms.Padding(10)
        Me.ToolsHomePanel2.Size = New System.Drawing.Size(458, 69)
        Me.ToolsHomePanel2.TabIndex = 24
        '
        'ToolsHomeLabel2
        '
        Me.ToolsHomeLabel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolsHomeLabel2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolsHomeLabel2.Location = New System.Drawing.Point(10, 10)
        Me.ToolsHomeLabel2.Name = "ToolsHomeLabel2"
        Me.ToolsHomeLabel2.Size = New System.Drawing.Size(438, 49)
        Me.ToolsHomeLabel2.TabIndex = 13
        Me.ToolsHomeLabel2.Text = "ツールの内容はeDocArrangement2Tool.dbに保存されます。"
        '
        'ToolsHomeLabel1
        '
        Me.ToolsHomeLabel1.BackColor = System.Drawing.Color.Gray
        Me.ToolsHomeLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolsHomeLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolsHomeLabel1.Location = New System.Drawing.Point(0, 0)
        Me.ToolsHomeLabel1.Name = "ToolsHomeLabel1"
        Me.ToolsHomeLabel1.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.ToolsHomeLabel1.Size = New System.Drawing.Size(458, 18)
        Me.ToolsHomeLabel1.TabIndex = 11
        Me.ToolsHomeLabel1.Text = "開発者ツール"
        Me.ToolsHomeLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelToolHome)
        Me.PanelToolHome.ResumeLayout(False)
        Me.ToolsHomePanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' These declarations are only fields; none of these controls is instantiated or laid out here.
    ''' </summary>
    Friend WithEvents PanelToolReplaceList As Panel
    Friend WithEvents ToolReplaceListPanel2 As Panel
    Friend WithEvents ToolReplaceListLabel2 As Label
    Friend WithEvents ToolReplaceListPanel1 As Panel
    Friend WithEvents btnToolReplaceListAddReplace As Button
    Friend WithEvents ToolReplaceListLabel1 As Label
    Friend WithEvents ToolReplaceListPanel3 As Panel
    Friend WithEvents ToolReplaceListLabel3 As Label

End Class
