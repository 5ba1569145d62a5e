''' <summary>
''' Moves or copies one file to a macro-resolved destination, optionally renaming it, or splits an
''' XDW document at pages supplied by the data manager and moves or copies each piece. Exec reads
''' every setting from mCurrent, resolves macros, records a true or false ProcResult under ProcName,
''' and rethrows failures as AppException carrying source and destination paths. MoveCopy applies
''' the same-name policy for each file (skip, bind into an existing XDW at front or end, or hand a
''' replace mode to FileSystem2) and can record the final path in user data. Set Type before Exec,
''' because its setter also fills the label used in messages.
''' </summary>
Public Class AppFileMoveCopyClass
    Inherits AppBaseFunctionClass

    Public Enum eType
        Move
        Copy
    End Enum
    'この処理が何を行うか（移動 or コピー）
    Private mType As eType
    Public Property Type() As eType
        Set(ByVal Value As eType)
            ' Move selects the move label and any other value selects the copy label.
            mType = Value
            If mType = eType.Move Then
                mTypeJp = "移動"
            Else
                mTypeJp = "コピー"
            End If
        End Set
        Get
            Return mType
        End Get
    End Property
    'この処理が何を行うか（移動 or コピー）（2015/12/25追加）
    Private mTypeJp As String


    '------------------------------------------------------------------------------------------
    '　コンストラクタ
    '------------------------------------------------------------------------------------------
    Public Sub New(ByVal vAppExec As AppExecClass, ByVal vBatchKey As String, ByVal vCurrent As TreeDBClass, ByVal vData As AppDataManagerClass, ByVal vFileList As AppFileListClass, ByVal vMsg As MessageControlClass, ByVal vProcLevel As Integer, ByVal vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
    End Sub


    '------------------------------------------------------------------------------------------
    '　実行
    '------------------------------------------------------------------------------------------
    Public Overrides Sub Exec()
        ' Both paths are declared outside Try so every Catch can report them; toPath is still
        ' empty if the failure comes before the destination is resolved.
        Dim fromPath As String = ""
        Dim toPath As String = ""
        Dim iSplitStartPageNo As Integer = 0
        Dim iSplitPageNo As Integer = 0
        Dim iSplitEndPageNo As Integer = 0
        ' Expected page count for each split piece; it stays 0 unless the page-check option is on.
        Dim iSplitCheckPage As Integer = 0

        Try
            'ファイル移動/コピー前にユーザデータに登録されているデータリストをクリア(2021/12/9追加)
            If mCurrent.Exists("chkMoveCopySetFileNameToUserData") Then
                If mCurrent.Thread("chkMoveCopySetFileNameToUserData").DataValue("Checked") = "True" Then
                    mUserData.RemoveData(ProcName)
                End If
            End If

            'fromファイルの存在チェック
            mProcType = "ファイル" & mTypeJp
            fromPath = ParseMacro(mCurrent.Thread("txtMoveCopyFolderFrom").DataValue("Text"))
            ' A missing source counts as success: a message is logged, ProcResult is set to true
            ' and nothing is moved.
            If Not System.IO.File.Exists(fromPath) Then
                mMsg.MessageOut(FormatMessage("ファイルが見つからないためスキップします。 ファイル=""" & fromPath & """"), "正常", "")
                mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)
                Exit Sub
            End If

            'ファイル名にマクロを指定して空文字列の場合に例外を発生させる
            '  (2023/8/21追加)
            Dim RaiseErrorWhenRenameFileNameIsEmpty As Action(Of String) =
                Sub(destinationFileName)
                    ' Callers run this after cleaning, so a rename that resolves to empty fails
                    ' instead of producing a path that is only a folder.
                    If String.IsNullOrEmpty(destinationFileName) Then
                        Throw New Exception("「ファイル名をリネームする」が有効の時のファイル名が空文字列です。ファイル名にマクロを記述している場合はマクロの実行結果が空文字列となった可能性があります。")
                    End If
                End Sub

            ' Default destination name is the source's own name; the rename option replaces it.
            Dim toFileName As String = System.IO.Path.GetFileName(fromPath)

            If mCurrent.Thread("chkMoveCopySplit").DataValue("Checked") = "True" Then
                Dim pageDataList As New List(Of Integer)
                Dim toPathList As New Dictionary(Of Integer, String)
                Dim pagecutIndex As Integer = 0

                Dim openMode As New BelvoRo.DocuWorksAPI.XDW_OPEN_MODE_EX(BelvoRo.DocuWorksAPI.XDW_OPEN.XDW_OPEN_MODE_VIEWING, BelvoRo.DocuWorksAPI.XDW_AUTH.XDW_DISCLOSURE_KEY_NONE)
                ' 注釈を非表示にする(処理時間短縮のため) 2019/05/23
                openMode.Option.Value = BelvoRo.DocuWorksAPI.XDW_OPEN.XDW_OPEN_HIDE_ANNOTATIONS

                ' The document is opened only to read its page count, with annotations hidden, and
                ' is closed at once.
                Using docudoc As New BelvoRo.DocuWorksDocument(fromPath, openMode, Nothing)
                    iSplitEndPageNo = docudoc.Info.Pages.Value
                End Using

                'toフォルダーの置き換え
                toPath = ParseMacro(mCurrent.Thread("txtMoveCopyFolderTo").DataValue("Text"))

                ' Each split page number arrives as a string and is published as the current loop
                ' page before macros are parsed, so folder and rename macros can resolve per page.
                For Each val As String In mData.GetSplitPageData(fromPath).Key
                    mData.AddStringByName(ProcName, val, AppDataManagerClass.enumObjectTypeByName.CurrentPageOfSplitPageLoop)

                    ' The folder macro is parsed again for every page because its result can
                    ' depend on the current page.
                    Dim splitPath As String = ParseMacro(mCurrent.Thread("txtMoveCopyFolderTo").DataValue("Text"))

                    '新ファイル名で移動コピー（ファイル名置き換えマクロが「ファイル名をリネームする」に依存しないように修正 2023/9/14）
                    Dim tmpPath As String = splitPath
                    If mCurrent.Thread("chkMoveCopyRename").DataValue("Checked") = "True" Then
                        toFileName = ParseMacro(mCurrent.Thread("txtMoveCopyRename").DataValue("Text"))
                        toFileName = FileSystemClass.DeleteCanNotUseFileName(toFileName)
                        'ファイル名にマクロを指定して空文字列の場合に例外を発生させる
                        '  (2023/8/21追加)
                        RaiseErrorWhenRenameFileNameIsEmpty(toFileName)
                    End If
                    splitPath = System.IO.Path.Combine(FileSystemClass.DeleteCanNotUseFilePath(tmpPath), toFileName)

                    '新しいファイル名を作成し、分割データリスト、分割データパスリストに登録する
                    'pageDataListに登録されている数がページリストファイルに書き込むページ数となる
                    Dim splitcheck As Boolean = True
                    ' With the condition option on, the macro result must equal "true" after
                    ' trimming, in any case, or this page is left out of pageDataList and
                    ' toPathList.
                    If mCurrent.Thread("chkMoveCopySplitCondition").DataValue("Checked") = "True" Then
                        If Not Trim(ParseMacro(mCurrent.Thread("txtMoveCopySplitCondition").DataValue("Text"))).ToLower() = "true" Then
                            splitcheck = False
                        End If
                    End If

                    '分割データが先頭ページの時は、先頭ページは必ず分割データとする
                    If pagecutIndex = 0 AndAlso val <> "1" AndAlso splitcheck Then
                        Throw New AppException(String.Format("先頭ページに分割データがありません。"))
                    End If

                    If splitcheck Then
                        '分割条件一致の場合
                        If mCurrent.Thread("chkMoveCopySplitPageCheck").DataValue("Checked") = "True" Then
                            Dim splitcheckstr As String = ParseMacro(mCurrent.Thread("txtMoveCopySplitPageCheck").DataValue("Text"))
                            If Not Integer.TryParse(splitcheckstr, iSplitCheckPage) Then
                                Throw New AppException(String.Format("分割後のページチェックのページ数が数値ではありません。ページ数:{0}", splitcheckstr))
                            Else
                                ' Each accepted page must lie exactly iSplitCheckPage after the
                                ' previous accepted one: with a check of 2, pages 1, 3, 5 pass,
                                ' while pages 1, 4 throw at 4 because 4 - 1 = 3.
                                If pagecutIndex > 0 AndAlso CInt(val) - iSplitPageNo <> iSplitCheckPage Then
                                    Throw New AppException(String.Format("分割後のページ数が指定したページ数({0})と違います。ページ番号{1} ページ数:{2}", iSplitCheckPage, CInt(val) - (CInt(val) - iSplitPageNo), CInt(val) - iSplitPageNo))
                                End If
                            End If
                            iSplitPageNo = CInt(val)
                        End If

                        pageDataList.Add(CInt(val))
                        toPathList.Add(CInt(val), splitPath)
                        pagecutIndex += 1
                    End If
                    ' After the loop this holds the last listed page, whether accepted or not.
                    iSplitStartPageNo = CInt(val)
                Next

                '分割ページの最終ページの最終分割チェック
                If mCurrent.Thread("chkMoveCopySplitPageCheck").DataValue("Checked") = "True" Then
                    ' Checks the last piece against the document end: for a 10-page document whose
                    ' last split page is 9 with a check of 2, 9 - 1 + 2 = 10 passes.
                    If iSplitStartPageNo - 1 + iSplitCheckPage <> iSplitEndPageNo Then
                        Throw New AppException(String.Format("分割後のページ数が指定したページ数({0})と違います。ページ番号{1} ページ数:{2}", iSplitCheckPage, iSplitStartPageNo, iSplitEndPageNo - (iSplitStartPageNo - 1)))
                    End If
                End If

                ' Pagination supplies the names of the produced pieces through this array.
                Dim resultFiles(0) As String

                '指定ページで分割、分割データの新ファイル名は上でセットしている
                Using BelvoRo.DocuWorks.Pagination(fromPath, pageDataList.ToArray, resultFiles)
                    For Each resultName In resultFiles
                        Dim sDocName = System.IO.Path.GetFileNameWithoutExtension(resultName)
                        ' A piece's file name without extension is read as its start page number;
                        ' pages in toPathList get their per-page destination, and any other piece
                        ' falls back to the folder from the first parse.
                        If toPathList.ContainsKey(CInt(sDocName)) Then
                            'データページの場合
                            sDocName = toPathList(CInt(sDocName))
                        Else
                            If mCurrent.Thread("chkMoveCopyRename").DataValue("Checked") = "True" Then
                                '新ファイル名で移動コピー
                                Dim rFileName As String = ParseMacro(mCurrent.Thread("txtMoveCopyRename").DataValue("Text"))
                                sDocName = System.IO.Path.Combine(toPath, FileSystemClass.DeleteCanNotUseFileName(rFileName))
                                'ファイル名にマクロを指定して空文字列の場合に例外を発生させる
                                '  (2023/8/21追加)
                                RaiseErrorWhenRenameFileNameIsEmpty(sDocName)
                            Else
                                sDocName = System.IO.Path.Combine(toPath, System.IO.Path.GetFileName(fromPath))
                            End If
                        End If

                        ' Every piece goes through MoveCopy, so the same-name policy and user-data
                        ' recording apply to each piece.
                        MoveCopy(resultName, sDocName)
                    Next
                End Using

                '移動で分割し場合はここで元ファイル削除する
                If Me.mType = eType.Move Then
                    ' For a move the source is deleted only after all pieces are handled; for a
                    ' copy it stays.
                    FileSystemClass.DeleteFile(fromPath, 5)
                End If
            Else
                'toフォルダーの置き換え
                toPath = ParseMacro(mCurrent.Thread("txtMoveCopyFolderTo").DataValue("Text"))
                '新ファイル名で移動コピー（ファイル名置き換えマクロが「ファイル名をリネームする」に依存しないように修正 2023/9/14）
                Dim tmpPath As String = toPath
                If mCurrent.Thread("chkMoveCopyRename").DataValue("Checked") = "True" Then
                    toFileName = ParseMacro(mCurrent.Thread("txtMoveCopyRename").DataValue("Text"))
                    toFileName = FileSystemClass.DeleteCanNotUseFileName(toFileName)
                    'ファイル名にマクロを指定して空文字列の場合に例外を発生させる
                    '  (2023/8/21追加)
                    RaiseErrorWhenRenameFileNameIsEmpty(toFileName)
                End If
                ' Non-split path: the folder is cleaned first and then joined with the plain or
                ' renamed file name.
                toPath = System.IO.Path.Combine(FileSystemClass.DeleteCanNotUseFilePath(tmpPath), toFileName)

                MoveCopy(fromPath, toPath)
            End If
            ' Success is recorded only after every step has finished.
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)
        Catch ex As BelvoRo.DocuWorksException
            ' Each failure branch records ProcResult false before rethrowing.
            mData.AddBooleanByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' The error situation becomes the main message, and the API text goes into DwApi.
            Dim ae As New AppException(ex.ErrorMessageSituation)
            ae.TitleMessage = "ファイル" & mTypeJp & "でエラー"
            ae.DwApi = ex.ErrorMessage
            ae.DetailMessage = mTypeJp & "元=""" & fromPath & """ " & mTypeJp & "先=""" & toPath & """"
            Throw ae
        Catch ex As AppException
            mData.AddBooleanByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' AppException is rethrown unchanged, keeping its own title and details.
            Throw ex
        Catch ex As Exception
            mData.AddBooleanByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Dim ae As New AppException(ex.Message)
            ae.TitleMessage = "ファイル" & mTypeJp & "でエラー"
            ae.DetailMessage = mTypeJp & "元=""" & fromPath & """ " & mTypeJp & "先=""" & toPath & """"
            Throw ae
        End Try
    End Sub

    '------------------------------------------------------------------------------------------
    '　ファイルの移動・コピー
    '　・同名ファイル存在の場合の処理を含む
    '------------------------------------------------------------------------------------------
    Private Sub MoveCopy(ByVal fromPath As String, ByVal toPath As String)
        Dim overlapType As String = ""
        Dim xdwInsert As Boolean = False

        ' The selected value of the overlap setting decides what happens when the destination
        ' exists.
        overlapType = mCurrent.Thread("cboMoveCopyOverlap").DataValue("SelectedValue")
        Select Case overlapType
            Case "None"
                '同名のファイルが存在する場合はキャンセル
                If System.IO.File.Exists(toPath) Then
                    ' With "None", an existing destination is logged and skipped: the source
                    ' stays, and no user-data entry is made.
                    mMsg.MessageOut(FormatMessage(mTypeJp & "先に同名のファイルが存在するため" & mTypeJp & "は行いません。Path=""" & toPath & """"), "正常", "")
                    Exit Sub
                End If

            Case "XdwInsertFront", "XdwInsertBottom"
                'XDW文書をとじる
                xdwInsert = True

            ' Any other value falls through to the plain move or copy, with the replace mode
            ' chosen below.
            Case Else
        End Select

        ' Binding happens only when the target already exists; otherwise the insert options fall
        ' back to a plain move or copy.
        If xdwInsert AndAlso System.IO.File.Exists(toPath) Then
            ' The last four characters are compared case-insensitively with ".xdw".
            If Microsoft.VisualBasic.Right(toPath, 4).ToLower <> ".xdw" Then
                Dim ae As New AppException("拡張子が.xdw以外のファイルにXDW文書の束ね処理はできません。")
                ae.TitleMessage = "ファイル" & mTypeJp & "でエラー"
                ae.DetailMessage = mTypeJp & "元=""" & fromPath & """ " & mTypeJp & "先=""" & toPath & """"
                Throw ae
            End If

            Dim mergeDocumentAttribute As Boolean = False
            ' When this option is absent, attributes are not merged.
            If mCurrent.Exists("chkMoveCopyMargeDocAttribute") Then
                ' ドキュメント属性をマージする
                mergeDocumentAttribute = mCurrent.Thread("chkMoveCopyMargeDocAttribute").DataValue("Checked") = "True"
            End If

            '既存ファイルへ差し込み
            xdwInsertDocument(fromPath, toPath, overlapType, mergeDocumentAttribute)
            'ファイルの移動と判断するならば、元ファイルを削除
            If Me.mType = eType.Move Then FileSystemClass.DeleteFile(fromPath, 5)
        Else
            ' Only "overwrite", in any case, maps to Overwrite; every other value, including
            ' insert options whose target is missing, maps to SeqNo.
            Dim replaceAPI As String = "SeqNo"
            If overlapType.ToLower = "overwrite" Then replaceAPI = "Overwrite"

            If Me.mType = eType.Move Then
                ' A move defaults to CopyDelete; when the checkbox exists, checked selects
                ' CopyDelete and unchecked selects a plain Move.
                Dim value = "CopyDelete"
                If mCurrent.Exists("chkMoveCopyCopyDelete") Then
                    value = If(mCurrent.Thread("chkMoveCopyCopyDelete").DataValue("Checked") = "True", "CopyDelete", "Move")
                End If
                ' toPath becomes the name actually written, which can differ from the request, so
                ' the log and user data show the real path.
                toPath = FileSystem2.MoveFile(fromPath, toPath, replaceAPI, "File", value).DestinationFileName
            Else
                toPath = FileSystem2.CopyFile(fromPath, toPath, replaceAPI, "File").DestinationFileName
            End If
        End If
        '戻り値
        mMsg.MessageOut(FormatMessage(mTypeJp & "元=""" & fromPath & """ " & mTypeJp & "先=""" & toPath & """"), "正常", "")

        '「ファイル名をユーザーデータに登録」が有効の場合はユーザーデータにパスの登録を行う(2021/12/9)
        If mCurrent.Exists("chkMoveCopySetFileNameToUserData") Then
            If mCurrent.Thread("chkMoveCopySetFileNameToUserData").DataValue("Checked") = "True" Then
                ' Each handled file adds its path under ProcName, so a split run adds one entry
                ' per piece.
                Dim ThreadData As DataClass = mUserData.CreateThread(ProcName)
                ThreadData.AddData(toPath, "")
            End If
        End If

    End Sub


    Private Sub xdwInsertDocument(ByVal fromPath As String, ByVal toPath As String, ByVal overlapType As String, Optional ByVal mergeDocumentAttribute As Boolean = False)
        '同名のファイルがある場合は束ね処理を行う
        ' ドキュメント属性のマージを指定している場合に追加文書のドキュメント属性を取得する
        Dim fromDocumentAttributes As New List(Of BelvoRo.DocuWorksDocumentAttribute.Element)
        ' Source attributes are read in a separate Using before the target is opened.
        If mergeDocumentAttribute Then
            Using fromDoc As New BelvoRo.DocuWorksDocument(fromPath, Nothing, Nothing)
                For Each attr As KeyValuePair(Of String, BelvoRo.DocuWorksDocumentAttribute.Element) In fromDoc.Attributes
                    fromDocumentAttributes.Add(attr.Value)
                Next
            End Using
        End If
        '差し込む文書をドキュメントモードで開く
        Using toDoc As New BelvoRo.DocuWorksDocument(toPath, Nothing, Nothing)
            ' Pages are numbered from 1: front insertion uses 1, and bottom uses page count + 1,
            ' so a 5-page target gets the source at 6.
            Dim insertIndex As Integer = 1
            If overlapType = "XdwInsertBottom" Then
                insertIndex = toDoc.Info.Pages.Value + 1
            End If
            ' The whole source file is inserted at that position.
            toDoc.Pages.Insert(insertIndex, fromPath)
            ' ドキュメント属性をマージする
            If mergeDocumentAttribute Then
                For Each attr In fromDocumentAttributes
                    ' A source attribute with the same name replaces the target's.
                    toDoc.Attributes(attr.Name) = attr
                Next
            End If

            ' 文書の保存に失敗した時にリトライして保存する 2018/03/01
            Dim retry As Integer = toDoc.Save()

            If 0 < retry Then
                mMsg.MessageOut(FormatMessage($"XDW文書の保存でリトライが発生しました。 {retry}回リトライ"), "正常", "")
            End If
        End Using
        mMsg.MessageOut(FormatMessage(mTypeJp & "先のファイル """ & toPath & """ " & "に束ねました。"), "正常", "")
    End Sub

End Class 'AppFileMoveCopyClass
