' Backs the settings tree editor of the configuration form. It handles the tree control's per-node
' events: it fills a panel when a node's type is selected, and it adjusts a panel after its data
' loads. The OK button writes the tree views and the open panel back into the two settings stores
' (`mSetting` for "Home" and `mSettingTool` for "ToolHome"), then commits both and closes the
' form. Each handler catches its own exceptions and reports them through `ErrorMessage`, so a
' failure never escapes the event.
Option Strict On

Imports System.IO
Imports System.Text.RegularExpressions
Imports eDocArrangement2Lib
Imports eDocArrangement2Lib.AppCommonClass
Imports eDocArrangement2Lib.CommonConstClass
Imports eDocArrangement2Lib.CommonLibClass
Imports eDocArrangement2Lib.CommonWinApiClass
Imports eDocArrangement2Lib.TreeDBClass
Imports BelvoRo.Control
Imports BelvoRo.QrUtility


Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispatches on the node's type name to the matching panel initializer. Only the three text,
    ''' rectangle and straight-line annotation types also receive `vCurrnetPath`. A name with no
    ''' `Case` here does nothing and leaves the panel as it was.
    ''' </summary>
    Private Sub mTreeCtrl_eInitializePanel(ByVal vName As String,
                                ByVal vNode As TreeNode,
                                ByVal vCurrnetPath As TreeDBClass) Handles mTreeCtrl.eInitializePanel
        Try
            Select Case vName
                Case "HomeType"
                    InitializeControlOnHomeType(vNode)

                Case "SequentialNumberType"
                    InitializeControlOnSequentialNumberType(vNode)
                Case "DatabaseType"
                    InitializeControlOnDatabaseType(vNode)
                Case "MailServerType"
                    InitializeControlOnMailServerType(vNode)

                Case "FolderType"
                    InitializeControlOnFolderType(vNode)
                Case "CommentType"
                    InitializeControlOnCommentType(vNode)
                Case "BatchType"
                    InitializeControlOnBatchType(vNode)
                Case "LoopType"
                    InitializeControlOnLoopType(vNode)
                Case "IfType"
                    InitializeControlOnIfType(vNode)
                Case "LoopFileType"
                    InitializeControlOnLoopFileType(vNode)
                Case "LoopTextType"
                    InitializeControlOnLoopTextType(vNode)
                Case "LoopRecordType"
                    InitializeControlOnLoopRecordType(vNode)
                Case "FileMoveType"
                    InitializeControlOnFileMoveType(vNode)
                Case "FileCopyType"
                    InitializeControlOnFileCopyType(vNode)
                Case "DeleteFileType"
                    InitializeControlOnDeleteFileType(vNode)
                Case "CommandType"
                    InitializeControlOnCommandType(vNode)
                Case "CreateFolderType"
                    InitializeControlOnCreateFolderType(vNode)
                Case "ConvertPdfType"
                    InitializeControlOnConvertPdfType(vNode)
                Case "MacroType"
                    InitializeControlOnMacroType(vNode)
                Case "ReadTextType"
                    InitializeControlOnReadTextType(vNode)
                Case "WriteTextOpenType"
                    InitializeControlOnWriteTextOpenType(vNode)
                Case "WriteTextType"
                    InitializeControlOnWriteTextType(vNode)
                Case "WriteTextCloseType"
                    InitializeControlOnWriteTextCloseType(vNode)
                Case "ExecuteSqlType"
                    InitializeControlOnExecuteSqlType(vNode)
                Case "DbConnectType"
                    InitializeControlOnDbConnectType(vNode)
                Case "SearchFileType"
                    InitializeControlOnSearchFileType(vNode)
                Case "SearchProcessType"
                    InitializeControlOnSearchProcessType(vNode)
                Case "LoopProcessType"
                    InitializeControlOnLoopProcessType(vNode)

                Case "ArchiveType"
                    InitializeControlOnArchiveType(vNode)

                Case "OpenXdwType"
                    InitializeControlOnOpenXdwType(vNode)
                Case "CloseXdwType"
                    InitializeControlOnCloseXdwType(vNode)
                Case "LoopXdwPageType"
                    InitializeControlOnLoopXdwPageType(vNode)
                Case "XdwGetAnnotationType"
                    InitializeControlOnXdwGetAnnotationType(vNode)
                Case "LoopXdwAnnotationType"
                    InitializeControlOnLoopXdwAnnotationType(vNode)
                Case "PasteAnnoTextType"
                    InitializeControlOnPanelPasteAnnoTextType(vNode, vCurrnetPath)
                Case "PasteAnnoQrType"
                    InitializeControlOnPanelPasteAnnoQrType(vNode)
                Case "PasteAnnoImageType"
                    InitializeControlOnPanelPasteAnnoImageType(vNode)
                Case "PasteAnnoRectType"
                    InitializeControlOnPanelPasteAnnoRectType(vNode, vCurrnetPath)
                Case "PasteAnnoStraightLineType"
                    InitializeControlOnPanelPasteAnnoStraightLineType(vNode, vCurrnetPath)
                Case "PrintXdwType"
                    InitializeControlOnPrintXdwType(vNode)
                Case "ImagingXdwType"
                    InitializeControlOnImagingXdwType(vNode)
                Case "DecodeQrType"
                    InitializeControlOnDecodeQrType(vNode)
                Case "DecodeQr2Type"
                    InitializeControlOnDecodeQr2Type(vNode)
                Case "OcrType"
                    InitializeControlOnOcrType(vNode)
                Case "ConvertXdwType"
                    InitializeControlOnConvertXdwType(vNode)

            End Select

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after a node's saved values are loaded into its panel. Only the archive, database and
    ''' PDF-conversion types get a fix-up; other names pass through untouched.
    ''' </summary>
    Private Sub mTreeCtrl_eLoadAfter(ByVal vName As String,
                                     ByVal vNode As TreeNode) Handles mTreeCtrl.eLoadAfter
        Try
            Select Case vName
                Case "ArchiveType"
                    LoadAfterControlOnArchiveType(vNode)
                Case "DatabaseType"
                    LoadAfterControlOnDatabaseType(vNode)
                Case "ConvertPdfType"
                    LoadAfterControlOnConvertPdfType(vNode)
            End Select
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Detects a PDF-conversion node stored in the older layout, which has a
    ''' `txtConvertPdfOutputFile` entry. It shows that stored output path in the folder box and
    ''' warns in the title. It then locks the folder box, the browse button and the rename option so
    ''' the legacy setting cannot be half-edited.
    ''' </summary>
    Private Sub LoadAfterControlOnConvertPdfType(vNode As TreeNode)
        Try

            Dim Tdb As TreeDBClass = mSetting.CreateThreadOfPath(mTreeCtrl.GetFullPathOfKey(vNode))
            ' The key's thread may either be the node itself or hold a `ConvertPdfType` child;
            ' descending here lets both shapes be read the same way.
            If Tdb.Exists("ConvertPdfType") Then Tdb = Tdb.Thread("ConvertPdfType")

            If Tdb.Exists("txtConvertPdfOutputFile") Then
                lblConvertPdfTitle.Text = "PDF変換 (Ver.2.4.13以前で作成されたPDF変換処理です。再作成してください。)"
                Dim OutputFile As String = Tdb.Thread("txtConvertPdfOutputFile").DataValue("Text")
                txtConvertPdfToFolder.Text = OutputFile
                txtConvertPdfToFolder.Enabled = False
                lblConvertPdfToFolder.Text = "変換先パス"
                btnConvertPdfRefToFolder.Enabled = False
                chkConvertPdfRename.Checked = False
                chkConvertPdfRename.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gives archive targets loaded from older data a default for their "WithOutFile" column. A new
    ''' message registry is built just for this `ListView`, and it shadows the form-level `mMsg`.
    ''' </summary>
    Private Sub LoadAfterControlOnArchiveType(vNode As TreeNode)
        Try
            Dim mMsg As New MessageControlClass
            mMsg.Form = Me
            Dim lstMsg As New ListViewMessage(livArchiveTarget, "", ListViewMessage.eListSequence.Tail, -1)
            lstMsg.NameOfMessage = "Folder"
            mMsg.RegisterObject("ファイル検索", livArchiveTarget.Name, lstMsg)
            For Each Itm As ListViewItem In livArchiveTarget.Items
                ' Only rows with no "WithOutFile" subitem are touched. Rows that already carry a
                ' value keep it, so running this twice changes nothing.
                If Itm.SubItems("WithOutFile") Is Nothing Then
                    DirectCast(mMsg.GetObject("ファイル検索", livArchiveTarget.Name), ListViewMessage).SetSubItemMessage("WithOutFile", "しない")
                    ' Writes through the registered `ListViewMessage` using the item's `Name` as
                    ' the key. This fills the default column into the existing row.
                    mMsg.MessageOut(Itm.Text, "ファイル検索", Itm.Name)
                End If
            Next
            mMsg = Nothing

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' DB作成処理
    ''' </summary>
    ''' <param name="vNode"></param>
    Private Sub LoadAfterControlOnDatabaseType(vNode As TreeNode)
        Try
            ' The path box may contain macros, so it is expanded first. An empty result or an
            ' existing file ends the check without prompting.
            Dim DbPath As String = ParseMacro(txtDatabaseUserDbPath.Text)

            If DbPath = "" Then Exit Sub
            If File.Exists(DbPath) Then Exit Sub
            ' Uses the form-level `mMsg`, not a local one. The create step below runs only when
            ' the user answers Yes.
            mMsg.MessageOut("DBファイルが存在しません。自動作成しますか。" & Environment.NewLine &
                            "Path : " & DbPath, "MsgBoxYesNo", "")
            If mMsg.MessageBoxResult <> MsgBoxResult.Yes Then
                Exit Sub
            End If

            ' Creates the parent folder first so the SQLite file can be written. If the folder
            ' already exists this call does nothing.
            Directory.CreateDirectory(Path.GetDirectoryName(DbPath))

            Dim SQLite As New SQLiteClass(DbPath, 3)
            ' Executes each row's `Sql` subitem in list order. Tables that depend on earlier ones
            ' must therefore appear later in the list.
            For Each Itm As ListViewItem In livDatabaseDbTableSql.Items
                SQLite.ExecuteNonQuery(Itm.SubItems("Sql").Text)
            Next

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves and closes. If `CompareLaunchDateTime` returns false, both stores are rolled back and
    ''' the form closes without writing anything.
    ''' </summary>
    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Try
            If Not AppCommonClass.CompareLaunchDateTime() Then
                mSetting.Rollback()
                If mSettingTool IsNot Nothing Then
                    mSettingTool.Rollback()
                End If
                mClickedCloseButton = True
                Me.Close()
                Return
            End If

            ' One saver object writes both trees. `TreeData` is switched between saves so "Home"
            ' goes into `mSetting` and "ToolHome" into `mSettingTool`.
            Dim Data As New TreeViewSaveLoadForTreeDBClass(TreeView1, Nothing)
            Data.TreeData = mSetting
            Data.Save(TreeView1.Nodes("Home"))
            Data.TreeData = mSettingTool
            Data.Save(TreeView1.Nodes("ToolHome"))

            ' A non-empty regex result means the selected node lies under the common-settings
            ' root. That decides which tree controller and store receive the currently open panel.
            If GetStringWithRegEx(TreeView1.SelectedNode.FullPath, "^(共通設定)", RegexOptions.None) <> "" Then
                mTreeCtrl.SavePanelOfSelectedNode(Me, mSetting, TreeView1.SelectedNode)
            Else
                mTreeCtrlOfTool.SavePanelOfSelectedNode(Me, mSettingTool, TreeView1.SelectedNode)
            End If

            Try
                ' A failure here is wrapped in an `AppException`, with the original text kept in
                ' `DetailMessage`, and reported on the spot. Saving then continues, so only the
                ' sequence-number share is lost.
                SaveSeqNumberShare()
            Catch ex As Exception
                Try
                    Throw (New AppException("連番共有ファイルの保存でエラーが発生しました。連番共有ファイルのパスやアクセス権を確認してください。連番設定は保存されません。") With {.DetailMessage = ex.Message})

                Catch ex2 As Exception
                    ErrorMessage(ex2)
                End Try
            End Try

            ' Stamps the running application version into `BasicState` on every OK.
            Dim tdb As TreeDBClass = mSetting.CreateThread("BasicState")
            tdb.AddData(My.Application.Info.Version.ToString, "Version")

            ' `UseBackSlash` becomes True only if the node exists, its `Checked` value is string
            ' data, and it equals "True". For example, a stored "False" or a missing node leaves
            ' it False, and the conversion below then runs.
            Dim TargetPath As String = "\Home\HomeType\chkCommonReplaceYen\"
            Dim UseBackSlash As Boolean = False
            If mSetting.ExistsOfPath(TargetPath) Then
                With mSetting.ThreadOfPath(TargetPath)
                    If .Exists("Checked") AndAlso .DataType("Checked") = TreeDBClass.eDataType.StringData Then
                        If .DataValue("Checked") = "True" Then
                            UseBackSlash = True
                        End If
                    End If
                End With
            End If
            If Not UseBackSlash Then
                ' The tree view's save above leaves the root's cached key list short: read the keys afresh.
                mSetting.ClearCache()
                ' Walks the entire settings tree with `ReplaceUnicodeYenToBackSlash` before
                ' commit, so the replaced values are the ones persisted.
                mSetting.Accept(AddressOf ReplaceUnicodeYenToBackSlash)
            End If


            ' Commit happens only after every edit above. An exception before this point leaves
            ' both stores uncommitted and the form open.
            mSetting.Commit()
            If mSettingTool IsNot Nothing Then
                mSettingTool.Commit()
            End If

            ' Runs only after both stores have committed successfully.
            AppCommonClass.WriteUpdateDateAndCopyToAllUsers(mSetting, False)

            ' Set on both exit paths, the rollback one and this one, before `Close` is called.
            mClickedCloseButton = True
            Me.DialogResult = DialogResult.OK
            Me.Close()

        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub


End Class
