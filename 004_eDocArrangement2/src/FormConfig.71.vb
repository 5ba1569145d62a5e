' Builds the settings editor when the form loads: a tree of setting nodes, with each node type
' tied to one panel of input controls. The handler sets the form and splitter sizes and registers
' the message boxes and icon keys. It then creates the tokenizer, the macro object and the parser
' that share it, loads mSetting and starts a transaction on it. Next it tells mTreeCtrl which
' panel, named controls and icon belong to each of 51 type names. The tree is loaded from
' mSetting, given a Home skeleton or any missing lists, saved back, and its stored selection
' restored.
Imports eDocArrangement2Lib
Imports BelvoRo

Partial Public Class FormConfig
    Inherits Form

#Region "フォーム　ロード"
    'フォーム　ロード
    Private Sub frmTreeConnfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Every step, from sizing the form to enabling the OK button, is inside this one Try.
        Try
            'フォームサイズ
            Me.Width = 640
            ' Width and height are set in code on each load, so the form starts at 640 by 460
            ' whatever size the designer gives it. This happens before LoadSetting,
            ' LoadToolSetting and LoadFormSetting run further down.
            Me.Height = 460

            'コントロール
            With Me.SplitContainer1
                ' Both minimum sizes are set before SplitterDistance, so the distance is checked
                ' against these values. Together they take 630 pixels, so the container must be
                ' wider than that for any distance to fit. With a container 700 wide, the allowed
                ' distance runs from 150 to 220, and 163 lies inside that range.
                .Panel1MinSize = 150
                .Panel2MinSize = 480
                ' This value has to lie between Panel1MinSize (150) and the container width minus
                ' Panel2MinSize (480).
                .SplitterDistance = 163
            End With

            ' This registers error, warning and yes/no message boxes under the names Err, Warning
            ' and MsgBoxYesNo. All three are captioned eDocArrangement2 and owned by this form.
            ' mMsg has to exist before the macro object is created, because it is passed to it.
            mMsg = New MessageControlClass
            ' The form is handed to the message control before any box is registered. Each
            ' MsgboxMessage below also receives Me as its last argument.
            With mMsg
                .Form = Me
                ' The second string is kept as given. For Err it is MsgBox1, while the Warning and
                ' MsgBoxYesNo entries repeat their first string there.
                .RegisterObject("Err", "MsgBox1", New MsgboxMessage("eDocArrangement2", MessageBoxButtons.OK, MessageBoxIcon.Error, Me))
                .RegisterObject("Warning", "MsgBoxWarning", New MsgboxMessage("eDocArrangement2", MessageBoxButtons.OK, MessageBoxIcon.Warning, Me))
                ' This is the only registered box with two buttons, Yes and No, and a question
                ' icon, so it alone can return a choice between two answers. The other two boxes
                ' offer OK only.
                .RegisterObject("MsgBoxYesNo", "MsgBoxYesNo", New MsgboxMessage("eDocArrangement2", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Me))
            End With
            ' The icons are added here, before the tree controller exists, so every icon key that
            ' RegisterNode names further down is already in ImageList1 when the node types are
            ' registered.
            With ImageList1.Images
                ' RegisterNode refers to these keys, not to the resource names. Several keys
                ' differ from their resource, such as "PasteAnnoQr16" holding Qr16 and "Ocr16"
                ' holding OCR16.
                .Add("Home16", My.Resources.Home16)
                ' Batch16 is the icon of both the BatchList and the Batch node types.
                .Add("Batch16", My.Resources.Batch16)
                ' Loop16 is shared by seven node types: LoopFile, LoopText, LoopRecord, Loop,
                ' LoopProcess, LoopXdwPage and LoopXdwAnnotation. Changing this image changes all
                ' seven at once.
                .Add("Loop16", My.Resources.Loop16)
                .Add("Command16", My.Resources.Command16)
                ' AddFolder16 belongs to the CreateFolder node type. The plain Folder16 added
                ' further down belongs to the Folder node type.
                .Add("AddFolder16", My.Resources.AddFolder16)
                ' DeleteFile16 is the icon of the DeleteFile node type. Delete16, added further
                ' down, is a separate key.
                .Add("DeleteFile16", My.Resources.DeleteFile16)

                ' This group covers the icons of the PDF, macro, text, database, condition, file
                ' search, process, SQL, mail and archive node types.
                .Add("Pdf16", My.Resources.PDF16)
                .Add("Macro16", My.Resources.Macro16)
                .Add("ReadText16", My.Resources.ReadText16)
                .Add("WriteText16", My.Resources.WriteText16)
                ' DB16 is shared by DatabaseList, Database and DbConnect, so all three node types
                ' show the same icon.
                .Add("DB16", My.Resources.DB16)
                ' If16 serves the If node type and both of its branch types, IfThen and IfElse.
                .Add("If16", My.Resources.If16)
                .Add("SearchFile16", My.Resources.SearchFile16)
                .Add("Process16", My.Resources.Process16)
                .Add("Sql16", My.Resources.SQL16)
                ' Mail16 is the icon of both MailServerList and MailServer.
                .Add("Mail16", My.Resources.Mail16)
                ' Zip16 is the icon that RegisterNode gives to the Archive node type.
                .Add("Zip16", My.Resources.Zip16)

                ' This group covers the document, move and copy, folder, annotation, numbering,
                ' printing, imaging, QR, OCR and comment icons. Xdw16 is shared by OpenXdw,
                ' CloseXdw and ConvertXdw.
                .Add("Xdw16", My.Resources.Xdw16)
                .Add("Move16", My.Resources.Move16)
                .Add("Copy16", My.Resources.Copy16)
                .Add("Cut16", My.Resources.Cut16)
                .Add("Folder16", My.Resources.Folder16)
                .Add("PasteAnnoText16", My.Resources.AnnotationText16)
                .Add("PasteAnnoQr16", My.Resources.Qr16)
                .Add("PasteAnnoImage16", My.Resources.AnnotationBitmap16)
                .Add("PasteAnnoRect16", My.Resources.AnnotationRectangle16)
                ' PasteAnnoStraightLine nodes use this key, PasteAnnoLine16, not a key matching
                ' their own name. Renaming it here means changing that RegisterNode call too.
                .Add("PasteAnnoLine16", My.Resources.AnnotationLine16)
                ' Number16 is shared by SequentialNumberList and SequentialNumber.
                .Add("Number16", My.Resources.Number16)
                .Add("PrintXdw16", My.Resources.PrintXdw16)
                .Add("ImagingXdw16", My.Resources.ImagingXdw16)
                .Add("DecodeQr16", My.Resources.DecodeQr16)
                .Add("Ocr16", My.Resources.OCR16)
                .Add("Xdw16", My.Resources.Xdw16)
                .Add("Up16", My.Resources.Up16)
                .Add("Down16", My.Resources.Down16)
                .Add("Delete16", My.Resources.Delete16)
                ' SearchAnnotation16 is the icon of XdwGetAnnotation nodes.
                .Add("SearchAnnotation16", My.Resources.SearchAnnotation16)
                .Add("Comment16", My.Resources.Comment16)

                .Add("eDocArrangementTool16", My.Resources.eDocArrangementTool16)

            End With

            'トークナイザー。
            mSt = New eDocArrangement2Lib.StringTokenizerOfeDocArrangementClass

            ' mSt and mMsg are passed in here, so both must be created before this line.
            mAppMacro = New AppMacroInConfigClass(mSt, mMsg)

            'パーサー
            mParse = New ParseOfeDocArrangementClass(mSt, mAppMacro.pMacro)

            '設定ファイル
            LoadSetting()
            ' The transaction starts on mSetting right after LoadSetting and before any node is
            ' added or saved. The default nodes built below and the Save further down therefore
            ' all happen inside it.
            mSetting.BeginTransaction()

            'Treeコントロールの初期化
            mTreeCtrl = New TreeAndPanelContorlForTreeDBClass(Me, TreeView1)
            ' This is called once, after the controller is tied to TreeView1 and before any panel,
            ' control group or node type is registered on it. Me is passed both to the constructor
            ' and to this call.
            mTreeCtrl.CreateControlSaveLoad(Me)
            ' Panels, control groups and node types are all keyed by the same type-name strings,
            ' such as "BatchType". A name typed differently in one of the three places does not
            ' match the others.
            With mTreeCtrl
                'パネルの登録
                .RegisterPanel("HomeType", PanelHome)
                ' Each list type has a panel of its own, separate from the panel of the item type
                ' under it. SequentialNumberListType and SequentialNumberType are one such pair,
                ' and the database, mail server and batch types follow the same pattern.
                .RegisterPanel("SequentialNumberListType", PanelSequentialNumberList)
                .RegisterPanel("SequentialNumberType", PanelSequentialNumber)
                .RegisterPanel("DatabaseListType", PanelDatabaseList)
                .RegisterPanel("DatabaseType", PanelDatabase)
                .RegisterPanel("MailServerListType", PanelMailServerList)
                .RegisterPanel("MailServerType", PanelMailServer)
                .RegisterPanel("BatchListType", PanelBatchList)
                ' BatchListType and BatchType have separate panels. FolderType, registered further
                ' down, has its own panel as well.
                .RegisterPanel("BatchType", PanelBatch)
                .RegisterPanel("LoopFileType", PanelLoopFile)
                .RegisterPanel("CommandType", PanelCommand)
                .RegisterPanel("CreateFolderType", PanelCreateFolder)
                .RegisterPanel("ConvertPdfType", PanelConvertPdf)
                .RegisterPanel("MacroType", PanelMacro)
                .RegisterPanel("ReadTextType", PanelReadText)
                ' Text writing is split into three node types, open, write and close, each with
                ' its own panel. The write and close groups each list an OpenReference combo box,
                ' and the open group does not.
                .RegisterPanel("WriteTextOpenType", PanelWriteTextOpen)
                .RegisterPanel("WriteTextType", PanelWriteText)
                .RegisterPanel("WriteTextCloseType", PanelWriteTextClose)
                .RegisterPanel("LoopTextType", PanelLoopText)
                .RegisterPanel("ExecuteSqlType", PanelExecuteSql)
                .RegisterPanel("LoopRecordType", PanelLoopRecord)
                .RegisterPanel("DbConnectType", PanelDbConnect)
                .RegisterPanel("LoopType", PanelLoop)
                ' IfType, IfThenType and IfElseType each get a panel of their own, even though
                ' only the IfType group lists any controls.
                .RegisterPanel("IfType", PanelIf)
                .RegisterPanel("IfThenType", PanelIfThen)
                .RegisterPanel("IfElseType", PanelIfElse)
                .RegisterPanel("SearchFileType", PanelSearchFile)
                .RegisterPanel("SearchProcessType", PanelSearchProcess)
                .RegisterPanel("LoopProcessType", PanelLoopProcess)
                .RegisterPanel("ArchiveType", PanelArchive)
                ' Opening a document, closing it and looping over its pages are three node types,
                ' each with a separate panel.
                .RegisterPanel("OpenXdwType", PanelOpenXdw)
                .RegisterPanel("CloseXdwType", PanelCloseXdw)
                .RegisterPanel("LoopXdwPageType", PanelLoopXdwPage)
                .RegisterPanel("XdwGetAnnotationType", PanelXdwGetAnnotation)
                .RegisterPanel("LoopXdwAnnotationType", PanelLoopXdwAnnotation)

                .RegisterPanel("FileMoveType", PanelMoveCopy)
                ' File move and file copy nodes share one panel. Their control groups differ only
                ' in that the copy group leaves out chkMoveCopyCopyDelete, so that check box
                ' belongs to move nodes alone.
                .RegisterPanel("FileCopyType", PanelMoveCopy)
                .RegisterPanel("DeleteFileType", PanelDeleteFile)
                .RegisterPanel("FolderType", PanelFolder)
                .RegisterPanel("PasteAnnoTextType", PanelPasteAnnoText)
                .RegisterPanel("PasteAnnoQrType", PanelPasteAnnoQr)
                .RegisterPanel("PasteAnnoImageType", PanelPasteAnnoImage)
                .RegisterPanel("PasteAnnoRectType", PanelPasteAnnoRect)
                .RegisterPanel("PasteAnnoStraightLineType", PanelPasteAnnoStraightLine)
                .RegisterPanel("PrintXdwType", PanelPrintXdw)
                .RegisterPanel("ImagingXdwType", PanelImagingXdw)
                .RegisterPanel("DecodeQrType", PanelDecodeQr)
                ' The two QR decoder types register two distinct panels, PanelDecodeQr and
                ' PanelDecodeQr2.
                .RegisterPanel("DecodeQr2Type", PanelDecodeQr2)
                .RegisterPanel("OcrType", PanelOcr)
                .RegisterPanel("ConvertXdwType", PanelConvertXdw)
                ' CommentType is the last of 51 panel registrations. Each of these 51 type names
                ' also appears in exactly one Ctrl.Group block and one RegisterNode call below, so
                ' a new node type needs all three.
                .RegisterPanel("CommentType", PanelComment)
                'ツールごとのコントロールを配列codにする
                With .Ctrl.Group("HomeType")
                    ' Control names are given as strings, so each must equal the Name of a control
                    ' on the form. HomeType covers both the common settings tab and the global
                    ' data list.
                    .AddControlName("tabCommon")
                    ' The common tab lists list clearing, icon, log writing and yen replacement
                    ' check boxes, a temporary folder, and the log file, error log file, line
                    ' limit, append type, cyclic maximum and character set.
                    .AddControlName("chkCommonNotListClearBeforeSearch")
                    .AddControlName("chkCommonIconDisable")
                    .AddControlName("chkCommonWriteLog")
                    .AddControlName("chkCommonReplaceYen")
                    .AddControlName("txtCommonTemporaryFolder")
                    .AddControlName("cboCommonLogMaxLine")
                    .AddControlName("cboCommonLogAppendType")
                    .AddControlName("txtCommonLogCyclicMax")
                    .AddControlName("rdoCommonLogCyclic")
                    .AddControlName("rdoCommonLogAppend")
                    .AddControlName("txtCommonErrLogFile")
                    .AddControlName("txtCommonLogFile")
                    .AddControlName("cboCommonLogCharSet")

                    ' The global data controls are a splitter, a list view, a name box, a
                    ' multi-line check box and a value box. The folder data controls in FolderType
                    ' and the local data controls in BatchType follow the same five-part pattern.
                    .AddControlName("splGlobalData")
                    .AddControlName("livGlobalDataList")
                    .AddControlName("txtGlobalDataName")
                    .AddControlName("chkGlobalDataMultiLine")
                    .AddControlName("txtGlobalDataString")
                End With
                ' List, branch and Then/Else types get a group with no control names of their own.
                ' Only the node types under them list controls.
                .Ctrl.Group("SequentialNumberListType")
                ' The sequence number group holds the length, zero padding, limit, start, step and
                ' current value. It also has a shared-file path and four reset choices,
                ' designation, day, month and year, with their inputs and the last reset day.
                With .Ctrl.Group("SequentialNumberType")
                    .AddControlName("tabSeqNumber")
                    .AddControlName("txtSeqNumberShareFilePath")
                    .AddControlName("chkSeqNumberShare")
                    .AddControlName("txtSeqNumberLength")
                    .AddControlName("chkSeqNumberZeroPadding")
                    .AddControlName("txtSeqNumberLimit")
                    .AddControlName("txtSeqNumberInit")
                    .AddControlName("txtSeqNumberStep")
                    .AddControlName("txtSeqNumber")
                    .AddControlName("livSeqNumberReset")
                    .AddControlName("txtSeqNumberResetDesignationInDay")
                    .AddControlName("txtSeqNumberResetMonthInDay")
                    .AddControlName("cboSeqNumberResetYearInMonth")
                    .AddControlName("rdoSeqNumberDesignation")
                    .AddControlName("rdoSeqNumberResetDay")
                    .AddControlName("rdoSeqNumberResetMonth")
                    .AddControlName("rdoSeqNumberResetYear")
                    .AddControlName("txtSeqNumberLastResetDay")
                    .AddControlName("splitSeqNumber")
                End With
                .Ctrl.Group("DatabaseListType")
                ' A database node lists a user database path, a list view and a text box for table
                ' SQL, and the splitter between them.
                With .Ctrl.Group("DatabaseType")
                    .AddControlName("txtDatabaseUserDbPath")
                    .AddControlName("livDatabaseDbTableSql")
                    .AddControlName("txtDatabaseDbTableSql")
                    .AddControlName("splitDbTable")
                End With
                .Ctrl.Group("MailServerListType")
                ' A mail server node holds the SMTP host, port, authentication settings, auth
                ' mode, secure type and a host-check option, plus To, From, Subject and Body
                ' inputs for a test mail.
                With .Ctrl.Group("MailServerType")
                    .AddControlName("txtMailServerSmtpServer")
                    .AddControlName("txtMailServerSmtpPort")
                    .AddControlName("chkMailServerSmtpAuth")
                    .AddControlName("txtMailServerSmtpAuthUser")
                    .AddControlName("txtMailServerSmtpAuthPasswordFile")
                    .AddControlName("chkMailServerUseCryptFile")
                    .AddControlName("cboMailServerSmtpAuthMode")
                    .AddControlName("cboMailServerSecureType")
                    .AddControlName("txtMailServerTestTo")
                    .AddControlName("txtMailServerTestFrom")
                    .AddControlName("txtMailServerTestSubject")
                    .AddControlName("txtMailServerTestBody")
                    .AddControlName("chkMailServerNoCheckHost")
                End With
                .Ctrl.Group("BatchListType")
                ' The folder group holds the folder data list and the toolbar and schedule hide
                ' options.
                With .Ctrl.Group("FolderType")
                    ' Only this group has the toolbar and schedule hide check boxes, so those
                    ' options belong to folder nodes and not to batch nodes.
                    .AddControlName("chkFolderHiddenToolbar")
                    .AddControlName("chkFolderHiddenSchedule")
                    .AddControlName("splFolderData")
                    .AddControlName("livFolderDataList")
                    .AddControlName("txtFolderDataName")
                    .AddControlName("chkFolderDataMultiLine")
                    .AddControlName("txtFolderDataString")
                End With
                ' The batch log controls parallel the common ones: append type, cyclic maximum,
                ' append and cyclic radio buttons, log and error log file, and character set. This
                ' group adds cboBatchLog, a description and an error procedure.
                With .Ctrl.Group("BatchType")
                    .AddControlName("tabBatch")

                    .AddControlName("txtBatchDescription")
                    .AddControlName("txtBatchErrorProc")
                    .AddControlName("cboBatchLogAppendType")
                    .AddControlName("txtBatchLogCyclicMax")
                    .AddControlName("rdoBatchLogAppend")
                    .AddControlName("rdoBatchLogCyclic")
                    .AddControlName("txtBatchErrLogFile")
                    .AddControlName("txtBatchLogFile")
                    .AddControlName("cboBatchLog")
                    .AddControlName("cboBatchLogCharSet")
                    .AddControlName("splitBatch")
                    .AddControlName("livLocalDataList")
                    .AddControlName("txtLocalDataName")
                    .AddControlName("chkLocalDataMultiLine")
                    .AddControlName("txtLocalDataString")
                End With
                ' Each of the seven loop groups lists an error-catch check box, an error procedure
                ' box and an Until box. These are LoopFile, LoopText, LoopRecord, Loop,
                ' LoopProcess, LoopXdwPage and LoopXdwAnnotation, and a new loop type would follow
                ' the same trio.
                With .Ctrl.Group("LoopFileType")
                    .AddControlName("cboLoopTarget")
                    .AddControlName("cboLoopFileGroup")
                    .AddControlName("cboLoopFileGroupSortOrder")
                    .AddControlName("txtLoopFileGroupRegEx")
                    .AddControlName("cboLoopFileSortOrder")
                    .AddControlName("cboLoopFileSortTarget")
                    .AddControlName("txtLoopFileSortRegEx")

                    ' Only LoopFile, among the loop groups, also has a target, grouping and
                    ' sorting with regular expressions, and a user-data clear option with
                    ' txtLoopFileUserDataNotCleared.
                    .AddControlName("chkLoopFileSort")
                    .AddControlName("chkLoopFileErrCatch")
                    .AddControlName("txtLoopFileErrorProc")
                    .AddControlName("txtLoopFileUntil")
                    .AddControlName("chkLoopFileClearUserData")
                    .AddControlName("txtLoopFileUserDataNotCleared")


                End With
                ' Standard output and standard error each have two check boxes, a plain one and a
                ' Log variant. An environment variable list view comes with its name and value
                ' inputs, next to the executable and parameter boxes.
                With .Ctrl.Group("CommandType")
                    .AddControlName("chkCommandStandardErrorOut")
                    .AddControlName("chkCommandStandardOut")
                    .AddControlName("txtCommandEnvValName")
                    .AddControlName("txtCommandEnvValValue")
                    .AddControlName("livCommandEnvVar")
                    .AddControlName("txtCommandParameter")
                    .AddControlName("txtCommandExeFile")
                    .AddControlName("chkCommandStandardErrorOutLog")
                    .AddControlName("chkCommandStandardOutLog")
                End With
                With .Ctrl.Group("CreateFolderType")
                    .AddControlName("txtCreateFolderFolder")
                End With
                ' ConvertPdf and ConvertXdw share one shape: a target combo and path, a
                ' destination folder, rename, overlap, compression, size pattern and selection, a
                ' size file, and three anti-aliasing check boxes. Only this group adds DPI and
                ' color reduction controls.
                With .Ctrl.Group("ConvertPdfType")
                    .AddControlName("cboConvertPdfTargetFile")
                    .AddControlName("txtConvertPdfTargetFile")
                    .AddControlName("txtConvertPdfToFolder")
                    .AddControlName("TabConvertPdf")
                    .AddControlName("chkConvertPdfRename")
                    .AddControlName("txtConvertPdfRename")
                    .AddControlName("cboConvertPdfOverlap")
                    .AddControlName("chkConvertPdfSetFileNameToUserData")
                    .AddControlName("cboConvertPdfCompress")
                    .AddControlName("cboConvertPdfDpi")
                    .AddControlName("txtConvertPdfDpi")
                    .AddControlName("cboConvertPdfColorReduction")
                    .AddControlName("cboConvertPdfSizePattern")
                    .AddControlName("cboConvertPdfSizeSelect")
                    .AddControlName("chkConvertPdfSizeFile")
                    .AddControlName("txtConvertPdfSizeFile")

                    .AddControlName("chkConvertPdfBeforePdfToImageAntiAliasingText")
                    .AddControlName("chkConvertPdfBeforePdfToImageAntiAliasingImage")
                    .AddControlName("chkConvertPdfBeforePdfToImageAntiAliasingPath")
                End With
                With .Ctrl.Group("MacroType")
                    .AddControlName("txtMacroSource")
                End With
                ' Read text holds the input file, file type, header and data line, quote handling,
                ' encoding and a separator count check. It also has a skip list view with item
                ' name, sign, value, item type, operation and behavior inputs.
                With .Ctrl.Group("ReadTextType")
                    .AddControlName("txtReadTextInputFile")
                    .AddControlName("cboReadTextFileType")
                    .AddControlName("txtReadTextHeaderLine")
                    .AddControlName("txtReadTextDataLine")
                    .AddControlName("cboReadTextQuartProcType")

                    .AddControlName("chkReadTextSeparateCheck")
                    .AddControlName("txtReadTextSeparateCount")
                    .AddControlName("livReadTextSkipList")
                    .AddControlName("txtReadTextSkipItemName")
                    .AddControlName("cboReadTextSkipSign")
                    .AddControlName("txtReadTextSkipItemValue")
                    .AddControlName("cboReadTextSkipItemType")
                    .AddControlName("cboReadTextSkipOperation")
                    .AddControlName("cboReadTextSkipBehavior")
                    .AddControlName("cboReadTextEncoding")
                End With
                ' LoopText, LoopRecord and LoopProcess each name their source through a reference
                ' combo box: cboLoopTextReadTextOpenReference, cboLoopRecordExecuteSqlReference
                ' and cboLoopProcessProcessSearchReference.
                With .Ctrl.Group("LoopTextType")
                    .AddControlName("cboLoopTextReadTextOpenReference")
                    .AddControlName("chkLoopTextErrCatch")
                    .AddControlName("txtLoopTextErrorProc")
                    .AddControlName("txtLoopTextUntil")
                End With
                ' Append and overwrite are two radio buttons. The BOM check box and the newline
                ' combo box sit in this open group, not in the write group.
                With .Ctrl.Group("WriteTextOpenType")
                    .AddControlName("txtWriteTextOpenFilePath")
                    .AddControlName("cboWriteTextOpenEncoding")
                    .AddControlName("rdoWriteTextOpenWriteModeAppend")
                    .AddControlName("rdoWriteTextOpenWriteModeOverwrite")
                    .AddControlName("chkWriteTextBom")
                    .AddControlName("cboWriteTextNewLine")
                End With
                With .Ctrl.Group("WriteTextType")
                    .AddControlName("cboWriteTextOpenReference")
                    .AddControlName("txtWriteTextOutputText")
                End With
                With .Ctrl.Group("WriteTextCloseType")
                    .AddControlName("cboWriteTextCloseOpenReference")
                End With
                With .Ctrl.Group("ExecuteSqlType")
                    .AddControlName("cboExecuteSqlTargetDb")
                    .AddControlName("txtExecuteSqlSql")
                    .AddControlName("chkExecuteSqlResultSql")
                End With
                With .Ctrl.Group("LoopRecordType")
                    .AddControlName("cboLoopRecordExecuteSqlReference")
                    .AddControlName("chkLoopRecordErrCatch")
                    .AddControlName("txtLoopRecordErrorProc")
                    .AddControlName("txtLoopRecordUntil")
                End With
                ' DbConnect picks its database through cboDbConnectDbReference, while ExecuteSql
                ' above uses cboExecuteSqlTargetDb.
                With .Ctrl.Group("DbConnectType")
                    .AddControlName("cboDbConnectDbReference")
                    .AddControlName("chkDbConnectTransactionStart")
                End With

                With .Ctrl.Group("LoopType")
                    .AddControlName("cboLoopMode")
                    .AddControlName("txtLoopCondition")
                    .AddControlName("chkLoopErrCatch")
                    .AddControlName("txtLoopErrorProc")
                    .AddControlName("txtLoopUntil")

                End With
                ' IfType offers two radio buttons, error and condition. Each has its own input,
                ' cboIfErrorCount and txtIfCondition.
                With .Ctrl.Group("IfType")
                    .AddControlName("rdoIfError")
                    .AddControlName("rdoIfCondition")
                    .AddControlName("cboIfErrorCount")
                    .AddControlName("txtIfCondition")
                End With
                .Ctrl.Group("IfThenType")
                .Ctrl.Group("IfElseType")
                ' Search file holds a folder list view with a folder input, the file name, a
                ' subfolder option and a folder regular expression. It also has an open check and
                ' a size check, each with its own time box.
                With .Ctrl.Group("SearchFileType")
                    .AddControlName("livSearchFileFolderList")
                    .AddControlName("txtSearchFileFolder")
                    .AddControlName("txtSearchFileFileName")
                    .AddControlName("chkSearchFileUnderFolder")
                    .AddControlName("txtSearchFileFolderRegexp")
                    .AddControlName("chkSearchFileOpenCheck")
                    .AddControlName("txtSearchFileOpenCheckTime")
                    .AddControlName("chkSearchFileSizeCheck")
                    .AddControlName("txtSearchFileSizeCheckTime")
                End With
                ' Module and title each have a compare-mode combo box and a condition text box,
                ' and cboProsessCondition is a fifth control beside them.
                With .Ctrl.Group("SearchProcessType")
                    .AddControlName("cboProsessModuleCompareMode")
                    .AddControlName("txtProsessModuleCondition")
                    .AddControlName("cboProsessTitleCompareMode")
                    .AddControlName("txtProsessTitleCondition")
                    .AddControlName("cboProsessCondition")

                End With
                With .Ctrl.Group("LoopProcessType")
                    .AddControlName("cboLoopProcessProcessSearchReference")
                    .AddControlName("chkLoopProcessErrCatch")
                    .AddControlName("txtLoopProcessErrorProc")
                    .AddControlName("txtLoopProcessUntil")
                End With
                With .Ctrl.Group("ArchiveType")
                    .AddControlName("livArchiveTarget")
                    .AddControlName("txtArchiveTargetFile")
                    .AddControlName("txtArchiveTargetFolder")
                    .AddControlName("chkArchiveTargetLowerFolder")
                    .AddControlName("chkArchiveWithOutSearchFolder")
                    .AddControlName("txtArchiveSaveFile")
                    .AddControlName("chkArchiveFileWriteLog")
                    .AddControlName("chkArchiveEmptyFolder")
                    .AddControlName("cboArchiveEncryption")
                    .AddControlName("cboArchiveEncoding")
                    .AddControlName("chkArchiveMultiThread")
                End With
                ' OpenXdw lists the input file, an open mode, an extract option and binder color
                ' and size. CloseXdw below refers to the opened document and holds the save file
                ' and binder position.
                With .Ctrl.Group("OpenXdwType")
                    .AddControlName("txtOpenXdwInputFile")
                    .AddControlName("cboOpenXdwOpenMode")
                    .AddControlName("chkOpenXdwExtract")
                    .AddControlName("cboOpenXdwOpenBinderColor")
                    .AddControlName("cboOpenXdwOpenBinderSize")
                End With
                With .Ctrl.Group("CloseXdwType")
                    .AddControlName("cboCloseXdwOpenReference")
                    .AddControlName("cboCloseXdwSaveFile")
                    .AddControlName("cboCloseXdwPositionToAddBinder")
                End With
                With .Ctrl.Group("LoopXdwPageType")
                    .AddControlName("cboLoopXdwPageOpenReference")
                    .AddControlName("cboLoopXdwPageDirection")
                    .AddControlName("txtLoopXdwPageUntil")
                    .AddControlName("chkLoopXdwPageErrCatch")
                    .AddControlName("txtLoopXdwPageErrorProc")
                End With
                ' The annotation query combines a list view with type, attribute, sign, value and
                ' operation inputs, a page box, and check boxes for page, fusen, group and custom.
                With .Ctrl.Group("XdwGetAnnotationType")
                    .AddControlName("cboXdwGetAnnotationOpenReference")
                    .AddControlName("txtXdwGetAnnotationPage")
                    .AddControlName("livXdwGetAnnotationList")
                    .AddControlName("cboXdwGetAnnotationType")
                    .AddControlName("chkXdwGetAnnotationSignEnabled")
                    .AddControlName("cboXdwGetAnnotationAttribute")
                    .AddControlName("cboXdwGetAnnotationSign")
                    .AddControlName("txtXdwGetAnnotationValue")
                    .AddControlName("cboXdwGetAnnotationOperation")
                    .AddControlName("chkXdwGetAnnotationSplitMark")
                    .AddControlName("txtXdwGetAnnotationSplitData")
                    .AddControlName("chkXdwGetAnnotationPage")
                    .AddControlName("chkXdwGetAnnotationFusen")
                    .AddControlName("chkXdwGetAnnotationGroup")
                    .AddControlName("chkXdwGetAnnotationCustom")
                End With
                With .Ctrl.Group("LoopXdwAnnotationType")
                    .AddControlName("cboLoopXdwAnnotationAnnotationReference")
                    .AddControlName("cboLoopXdwAnnotationDirection")
                    .AddControlName("txtLoopXdwAnnotationUntil")
                    .AddControlName("chkLoopXdwAnnotationErrCatch")
                    .AddControlName("txtLoopXdwAnnotationErrorProc")
                End With
                ' The split options form two check-and-text pairs, page check and condition, under
                ' chkMoveCopySplit.
                With .Ctrl.Group("FileMoveType")
                    .AddControlName("txtMoveCopyFolderFrom")
                    .AddControlName("txtMoveCopyFolderTo")
                    .AddControlName("chkMoveCopyRename")
                    .AddControlName("txtMoveCopyRename")
                    .AddControlName("cboMoveCopyOverlap")
                    .AddControlName("chkMoveCopySplit")
                    .AddControlName("chkMoveCopySplitPageCheck")
                    .AddControlName("txtMoveCopySplitPageCheck")
                    .AddControlName("chkMoveCopySplitCondition")
                    .AddControlName("txtMoveCopySplitCondition")
                    .AddControlName("chkMoveCopyCopyDelete")
                    .AddControlName("chkMoveCopyMargeDocAttribute")
                    .AddControlName("chkMoveCopySetFileNameToUserData")
                End With
                ' This is the same control list as FileMoveType except for chkMoveCopyCopyDelete.
                ' Keep the two lists in step when a control is added to PanelMoveCopy.
                With .Ctrl.Group("FileCopyType")
                    .AddControlName("txtMoveCopyFolderFrom")
                    .AddControlName("txtMoveCopyFolderTo")
                    .AddControlName("chkMoveCopyRename")
                    .AddControlName("txtMoveCopyRename")
                    .AddControlName("cboMoveCopyOverlap")
                    .AddControlName("chkMoveCopySplit")
                    .AddControlName("chkMoveCopySplitPageCheck")
                    .AddControlName("txtMoveCopySplitPageCheck")
                    .AddControlName("chkMoveCopySplitCondition")
                    .AddControlName("txtMoveCopySplitCondition")
                    .AddControlName("chkMoveCopyMargeDocAttribute")
                    .AddControlName("chkMoveCopySetFileNameToUserData")
                End With
                With .Ctrl.Group("DeleteFileType")
                    .AddControlName("txtDeleteFileInputFile")
                End With
                ' The text annotation group has a font list, format text, colors, position and
                ' base point, four margins, spacing, line space, orientation, direction, and word
                ' wrap with width, height and an auto-height option.
                With .Ctrl.Group("PasteAnnoTextType")
                    .AddControlName("livPasteAnnoTextFont")

                    .AddControlName("cboPasteAnnoTextOpenReference")
                    .AddControlName("txtPasteAnnoTextPage")

                    .AddControlName("TabPasteAnnoText")
                    .AddControlName("txtPasteAnnoTextFormat")
                    '代入タブ
                    .AddControlName("chkPasteAnnoTextFontDisp")

                    .AddControlName("cboPasteAnnoTextBackColor")
                    .AddControlName("cboPasteAnnoTextForeColor")
                    .AddControlName("chkPasteAnnoTextHold")
                    .AddControlName("chkPasteAnnoTextInside")
                    .AddControlName("cboPasteAnnoTextBasePoint")
                    .AddControlName("txtPasteAnnoTextY")
                    .AddControlName("txtPasteAnnoTextX")
                    .AddControlName("txtPasteAnnoTextLeftMargin")
                    .AddControlName("txtPasteAnnoTextBottomMargin")
                    .AddControlName("txtPasteAnnoTextRightMargin")
                    .AddControlName("txtPasteAnnoTextTopMargin")
                    .AddControlName("txtPasteAnnoTextSpacing")
                    .AddControlName("txtPasteAnnoTextLineSpace")
                    .AddControlName("txtPasteAnnoTextOrientation")

                    .AddControlName("cboPasteAnnoTextDirection")
                    .AddControlName("chkPasteAnnoTextWordWrapAutoHeight")
                    .AddControlName("txtPasteAnnoTextWordWrapHeight")
                    .AddControlName("txtPasteAnnoTextWordWrapWidth")
                    .AddControlName("chkPasteAnnoTextWordWrap")
                End With
                ' Each of the five PasteAnno groups lists an OpenReference combo box, a page box,
                ' X and Y, a base point and Hold and Inside check boxes, in varying order.
                With .Ctrl.Group("PasteAnnoQrType")
                    .AddControlName("cboPasteAnnoQrOpenReference")
                    .AddControlName("txtPasteAnnoQrPage")

                    .AddControlName("txtPasteAnnoQrText")
                    .AddControlName("txtPasteAnnoQrX")
                    .AddControlName("txtPasteAnnoQrY")
                    .AddControlName("txtPasteAnnoQrCellSize")
                    .AddControlName("cboPasteAnnoQrLevel")
                    .AddControlName("txtPasteAnnoQrMargin")
                    .AddControlName("txtPasteAnnoQrDpi")
                    .AddControlName("cboPasteAnnoQrBasePoint")
                    .AddControlName("chkPasteAnnoQrHold")
                    .AddControlName("chkPasteAnnoQrInside")
                End With
                With .Ctrl.Group("PasteAnnoImageType")
                    .AddControlName("cboPasteAnnoImageOpenReference")
                    .AddControlName("txtPasteAnnoImagePage")

                    .AddControlName("txtPasteAnnoImageFile")
                    .AddControlName("txtPasteAnnoImageX")
                    .AddControlName("txtPasteAnnoImageY")
                    .AddControlName("txtPasteAnnoImageWidth")
                    .AddControlName("txtPasteAnnoImageHeight")
                    .AddControlName("cboPasteAnnoImageDpiHandling")
                    .AddControlName("txtPasteAnnoImageDpi")
                    .AddControlName("cboPasteAnnoImageBasePoint")
                    .AddControlName("chkPasteAnnoImageHold")
                    .AddControlName("chkPasteAnnoImageInside")
                End With
                With .Ctrl.Group("PasteAnnoRectType")
                    .AddControlName("cboPasteAnnoRectOpenReference")
                    .AddControlName("txtPasteAnnoRectPage")

                    .AddControlName("txtPasteAnnoRectX")
                    .AddControlName("txtPasteAnnoRectY")
                    .AddControlName("cboPasteAnnoRectBasePoint")
                    .AddControlName("chkPasteAnnoRectHold")
                    .AddControlName("chkPasteAnnoRectInside")
                    .AddControlName("txtPasteAnnoRectWidth")
                    .AddControlName("txtPasteAnnoRectHeight")
                    .AddControlName("chkPasteAnnoRectBorder")
                    .AddControlName("cboPasteAnnoRectBorderColor")
                    .AddControlName("txtPasteAnnoRectBorderWidth")
                    .AddControlName("chkPasteAnnoRectFill")
                    .AddControlName("cboPasteAnnoRectFillColor")
                    .AddControlName("chkPasteAnnoRectFillTransparent")
                End With
                ' The line is given by horizontal and vertical vector boxes rather than width and
                ' height. Border width, type, color and transparency come with it, along with
                ' arrowhead type and style.
                With .Ctrl.Group("PasteAnnoStraightLineType")
                    .AddControlName("cboPasteAnnoStraightLineOpenReference")
                    .AddControlName("txtPasteAnnoStraightLinePage")

                    .AddControlName("txtPasteAnnoStraightLineX")
                    .AddControlName("txtPasteAnnoStraightLineY")
                    .AddControlName("cboPasteAnnoStraightLineBasePoint")
                    .AddControlName("chkPasteAnnoStraightLineHold")
                    .AddControlName("chkPasteAnnoStraightLineInside")
                    .AddControlName("cboPasteAnnoStraightLineBasePoint")
                    .AddControlName("chkPasteAnnoStraightLineHold")
                    .AddControlName("chkPasteAnnoStraightLineInside")
                    .AddControlName("txtPasteAnnoStraightLineHorVec")
                    .AddControlName("txtPasteAnnoStraightLineVerVec")
                    .AddControlName("txtPasteAnnoStraightLineBorderWidth")
                    .AddControlName("cboPasteAnnoStraightLineBorderType")
                    .AddControlName("cboPasteAnnoStraightLineBorderColor")
                    .AddControlName("chkPasteAnnoStraightLineBorderTransparent")
                    .AddControlName("cboPasteAnnoStraightLineArrowheadType")
                    .AddControlName("cboPasteAnnoStraightLineArrowheadStyle")
                End With
                With .Ctrl.Group("PrintXdwType")
                    .AddControlName("txtPrintXdwInputFile")
                End With
                ' Color, DPI and DPI type each appear twice, once with the ForImageXdw suffix and
                ' once with ForAppXdw.
                With .Ctrl.Group("ImagingXdwType")
                    .AddControlName("txtImagingXdwInputFile")
                    .AddControlName("cboImagingXdwColorForImageXdw")
                    .AddControlName("txtImagingXdwDpiForImageXdw")
                    .AddControlName("cboImagingXdwColorForAppXdw")
                    .AddControlName("txtImagingXdwDpiForAppXdw")
                    .AddControlName("cboImagingXdwDpiTypeForAppXdw")
                    .AddControlName("cboImagingXdwDpiTypeForImageXdw")
                End With
                ' The first decoder has txtDecodeQrMaximunDetection and txtDecodeQrResolution,
                ' which the DecodeQr2 group does not list. DecodeQr2 adds cboDecodeQr2Mode in
                ' their place.
                With .Ctrl.Group("DecodeQrType")
                    .AddControlName("txtDecodeQrPage")
                    .AddControlName("cboDecodeQrOpenReference")
                    .AddControlName("txtDecodeQrMaximunDetection")
                    .AddControlName("txtDecodeQrResolution")
                    .AddControlName("chkDecodeQrSearchString")
                    .AddControlName("txtDecodeQrSearchString")
                    .AddControlName("chkDecodeQrRange")
                    .AddControlName("txtDecodeQrRangeEndY")
                    .AddControlName("txtDecodeQrRangeStartY")
                    .AddControlName("txtDecodeQrRangeEndX")
                    .AddControlName("txtDecodeQrRangeStartX")
                    .AddControlName("cboDecodeCharSet")

                    ' A split mark check box paired with a split data box appears in four groups:
                    ' XdwGetAnnotation, DecodeQr, DecodeQr2 and Ocr.
                    .AddControlName("chkDecodeQrSplitMark")
                    .AddControlName("txtDecodeQrSplitData")

                End With

                ' This group holds the advanced settings tab (time budget, brightness border,
                ' module sizes, maximum symbols), which the first QR decoder group does not have.
                With .Ctrl.Group("DecodeQr2Type")
                    .AddControlName("cboDecodeQr2Mode")
                    .AddControlName("txtDecodeQr2Page")
                    .AddControlName("cboDecodeQr2OpenReference")
                    .AddControlName("chkDecodeQr2SearchString")
                    .AddControlName("txtDecodeQr2SearchString")
                    .AddControlName("chkDecodeQr2Range")
                    .AddControlName("txtDecodeQr2RangeEndY")
                    .AddControlName("txtDecodeQr2RangeStartY")
                    .AddControlName("txtDecodeQr2RangeEndX")
                    .AddControlName("txtDecodeQr2RangeStartX")
                    .AddControlName("chkDecodeQr2SplitMark")
                    .AddControlName("txtDecodeQr2SplitData")
                    .AddControlName("TabDecodeQr2")
                    .AddControlName("chkDecodeQr2AdvancedSettings")
                    .AddControlName("txtDecodeQr2TimeBudgetMs")
                    .AddControlName("txtDecodeQr2BrightnessBorder")
                    .AddControlName("txtDecodeQr2MinimumModuleSize")
                    .AddControlName("txtDecodeQr2MinFinderModuleSize")
                    .AddControlName("txtDecodeQr2MaxSymbols")
                    .AddControlName("cboDecodeQr2CharSet")

                End With

                ' One OCR group holds both the V9 settings (language check boxes, V9 priority) and
                ' the V7 settings (single language, mixed rate, V7 priority).
                With .Ctrl.Group("OcrType")

                    ' rdoOcrRegexp and rdoOcrTag are paired with txtOcrRegexp and the start and
                    ' end tag boxes. Page, global match and text extraction options sit beside
                    ' them.
                    .AddControlName("cboOcrOpenReference")
                    .AddControlName("rdoOcrRegexp")
                    .AddControlName("rdoOcrTag")
                    .AddControlName("txtOcrPage")
                    .AddControlName("txtOcrEndTag")
                    .AddControlName("txtOcrStartTag")
                    .AddControlName("txtOcrRegexp")
                    .AddControlName("chkOcrGlobalMatch")
                    .AddControlName("chkOcrTextExtraction")

                    .AddControlName("TabOcr")
                    .AddControlName("cboOcrForm")
                    ' The area list view is edited through txtOcrAreaRectsX, Y, Width and Height
                    ' listed further down.
                    .AddControlName("livOcrAreaRectsList")
                    .AddControlName("cboOcrPriorityV9")
                    .AddControlName("cboOcrPriorityV7")
                    .AddControlName("cboOcrColumn")
                    .AddControlName("cboOcrNoiseReduction")
                    .AddControlName("cboOcrAutoDeskew")
                    .AddControlName("chkOcrLanguagesV9Japanese")
                    .AddControlName("chkOcrLanguagesV9English")
                    .AddControlName("chkOcrLanguagesV9SimplifiedChinese")
                    .AddControlName("chkOcrLanguagesV9TraditionalChinese")
                    .AddControlName("chkOcrLanguagesV9Thai")
                    .AddControlName("chkOcrLanguagesV9Korean")
                    .AddControlName("chkOcrLanguagesV9Vietnamese")
                    .AddControlName("chkOcrLanguagesV9Indonesian")
                    .AddControlName("chkOcrLanguagesV9Malay")
                    .AddControlName("chkOcrLanguagesV9Tagalog")
                    .AddControlName("cboOcrLanguageV7")
                    .AddControlName("txtOcrAreaRectsHeight")
                    .AddControlName("txtOcrAreaRectsWidth")
                    .AddControlName("txtOcrAreaRectsY")
                    .AddControlName("txtOcrAreaRectsX")
                    .AddControlName("cboOcrHalfSizeChar")
                    .AddControlName("cboOcrInsertSpaceCharacter")
                    .AddControlName("cboOcrEngineLevel")
                    .AddControlName("chkOcrSplitMark")
                    .AddControlName("txtOcrSplitData")
                    .AddControlName("cboOcrLanguageMixedRateV7")

                End With
                ' Unlike ConvertPdf, this group has auto rotation and a PDF-to-image step with its
                ' own DPI box. It lists no DPI or color reduction combo boxes.
                With .Ctrl.Group("ConvertXdwType")
                    .AddControlName("cboConvertXdwTargetFile")
                    .AddControlName("txtConvertXdwTargetFile")

                    .AddControlName("chkConvertXdwAutoRotation")

                    .AddControlName("txtConvertXdwSizeFile")
                    .AddControlName("chkConvertXdwSizeFile")

                    .AddControlName("cboConvertXdwSizeSelect")
                    .AddControlName("cboConvertXdwSizePattern")
                    .AddControlName("cboConvertXdwCompress")
                    .AddControlName("cboConvertXdwOverlap")
                    .AddControlName("txtConvertXdwRename")
                    .AddControlName("chkConvertXdwRename")
                    .AddControlName("txtConvertXdwToFolder")
                    .AddControlName("TabConvertXdw")
                    .AddControlName("chkConvertXdwSetFileNameToUserData")

                    .AddControlName("chkConvertXdwBeforePdfToImage")
                    .AddControlName("txtConvertXdwBeforePdfToImageDpi")

                    .AddControlName("chkConvertXdwBeforePdfToImageAntiAliasingText")
                    .AddControlName("chkConvertXdwBeforePdfToImageAntiAliasingImage")
                    .AddControlName("chkConvertXdwBeforePdfToImageAntiAliasingPath")
                End With
                ' With this group every one of the 51 type names has a panel and a control group,
                ' and RegisterNode below ties each name to a node key and an icon.
                With .Ctrl.Group("CommentType")
                    .AddControlName("txtCommentText")
                End With
                'Treeの登録
                .RegisterNode("Home", "HomeType", "Home16", "")
                ' RegisterNode takes the node key that AddNode and InsertNode pass as their last
                ' argument, the shared type name, an ImageList1 key, and a fourth string that is
                ' empty in all 51 calls.
                .RegisterNode("SequentialNumberList", "SequentialNumberListType", "Number16", "")
                .RegisterNode("SequentialNumber", "SequentialNumberType", "Number16", "")
                .RegisterNode("DatabaseList", "DatabaseListType", "DB16", "")
                .RegisterNode("Database", "DatabaseType", "DB16", "")
                .RegisterNode("MailServerList", "MailServerListType", "Mail16", "")
                .RegisterNode("MailServer", "MailServerType", "Mail16", "")
                .RegisterNode("BatchList", "BatchListType", "Batch16", "")
                .RegisterNode("Batch", "BatchType", "Batch16", "")
                .RegisterNode("LoopFile", "LoopFileType", "Loop16", "")
                .RegisterNode("Command", "CommandType", "Command16", "")
                .RegisterNode("CreateFolder", "CreateFolderType", "AddFolder16", "")
                .RegisterNode("ConvertPdf", "ConvertPdfType", "Pdf16", "")
                'テクストコマンド
                .RegisterNode("Macro", "MacroType", "Macro16", "")
                ' The text node types use three icons: ReadText16 for reading, Loop16 for the
                ' loop, and WriteText16 for open, write and close.
                .RegisterNode("ReadText", "ReadTextType", "ReadText16", "")
                .RegisterNode("LoopText", "LoopTextType", "Loop16", "")
                .RegisterNode("WriteTextOpen", "WriteTextOpenType", "WriteText16", "")
                .RegisterNode("WriteText", "WriteTextType", "WriteText16", "")
                .RegisterNode("WriteTextClose", "WriteTextCloseType", "WriteText16", "")
                'SQLコマンド
                .RegisterNode("ExecuteSql", "ExecuteSqlType", "Sql16", "")
                .RegisterNode("LoopRecord", "LoopRecordType", "Loop16", "")
                .RegisterNode("DbConnect", "DbConnectType", "DB16", "")


                ' The If node type and its two branch types all show If16.
                .RegisterNode("Loop", "LoopType", "Loop16", "")
                .RegisterNode("If", "IfType", "If16", "")
                .RegisterNode("IfThen", "IfThenType", "If16", "")
                .RegisterNode("IfElse", "IfElseType", "If16", "")
                .RegisterNode("SearchFile", "SearchFileType", "SearchFile16", "")
                .RegisterNode("SearchProcess", "SearchProcessType", "Process16", "")
                .RegisterNode("LoopProcess", "LoopProcessType", "Loop16", "")
                .RegisterNode("Archive", "ArchiveType", "Zip16", "")

                ' OpenXdw, CloseXdw and ConvertXdw all show Xdw16, while the page and annotation
                ' loops show Loop16.
                .RegisterNode("OpenXdw", "OpenXdwType", "Xdw16", "")
                .RegisterNode("CloseXdw", "CloseXdwType", "Xdw16", "")
                .RegisterNode("LoopXdwPage", "LoopXdwPageType", "Loop16", "")
                .RegisterNode("XdwGetAnnotation", "XdwGetAnnotationType", "SearchAnnotation16", "")
                .RegisterNode("LoopXdwAnnotation", "LoopXdwAnnotationType", "Loop16", "")
                ' FileMove and FileCopy have different icons, Move16 and Copy16, although both
                ' were registered on PanelMoveCopy above.
                .RegisterNode("FileMove", "FileMoveType", "Move16", "")
                .RegisterNode("FileCopy", "FileCopyType", "Copy16", "")
                .RegisterNode("DeleteFile", "DeleteFileType", "DeleteFile16", "")
                .RegisterNode("Folder", "FolderType", "Folder16", "")
                .RegisterNode("PasteAnnoText", "PasteAnnoTextType", "PasteAnnoText16", "")
                .RegisterNode("PasteAnnoQr", "PasteAnnoQrType", "PasteAnnoQr16", "")
                .RegisterNode("PasteAnnoImage", "PasteAnnoImageType", "PasteAnnoImage16", "")
                .RegisterNode("PasteAnnoRect", "PasteAnnoRectType", "PasteAnnoRect16", "")
                .RegisterNode("PasteAnnoStraightLine", "PasteAnnoStraightLineType", "PasteAnnoLine16", "")
                .RegisterNode("PrintXdw", "PrintXdwType", "PrintXdw16", "")
                .RegisterNode("ImagingXdw", "ImagingXdwType", "ImagingXdw16", "")
                .RegisterNode("DecodeQr", "DecodeQrType", "DecodeQr16", "")
                ' DecodeQr2 reuses the DecodeQr16 icon but has its own type, panel and control
                ' group.
                .RegisterNode("DecodeQr2", "DecodeQr2Type", "DecodeQr16", "")
                ' Ocr16 is the key that holds the OCR16 resource.
                .RegisterNode("Ocr", "OcrType", "Ocr16", "")
                .RegisterNode("ConvertXdw", "ConvertXdwType", "Xdw16", "")
                ' Comment is the last node type. Every icon key used in these 51 calls was added
                ' to ImageList1 at the top of this handler.
                .RegisterNode("Comment", "CommentType", "Comment16", "")

                ' This is set after every panel, group and node type is registered, and before the
                ' tree is loaded from mSetting.
                .BaseKeyName = "設定"
            End With

            'Dbの最上位キーを作る。
            Dim nb As New TreeViewSaveLoadForTreeDBClass(TreeView1, Nothing)
            ' nb reads and writes the same mSetting that the transaction above was started on.
            nb.TreeData = mSetting
            ' This fills TreeView1 from mSetting. The Home check that follows depends on this load
            ' having run.
            nb.Load(Nothing, Nothing, False, "")


            ' If no Home node exists after the tree is loaded, mSetting held no tree yet. The
            ' default skeleton is then built: Home with the sequence number, mail server, database
            ' and batch lists, in that order.
            If TreeView1.Nodes("Home") Is Nothing Then
                ' AddNode returns the new TreeNode. Only Home is kept in b, because the four lists
                ' are added straight under it and nothing is added under them.
                With mTreeCtrl

                    'ベースノード　共通
                    Dim b As TreeNode
                    ' "Home" is the key that the Home check above, the "\Home" paths below and the
                    ' Save all look up. The last argument is a node key registered with
                    ' RegisterNode, and it decides the panel and icon.
                    b = .AddNode(TreeView1.Nodes, "Home", "共通設定", "Home")
                    '　連番シリアルNo
                    .AddNode(b.Nodes, "SequentialNumberList", "連番設定", "SequentialNumberList")
                    'メールサーバー設定
                    .AddNode(b.Nodes, "MailServerList", "メールサーバー設定", "MailServerList")
                    '    データベースグループ
                    .AddNode(b.Nodes, "DatabaseList", "データベース設定", "DatabaseList")

                    '    バッチグループ
                    .AddNode(b.Nodes, "BatchList", "バッチ設定", "BatchList")

                    ' The default tree opens fully expanded with Home selected. The selection
                    ' restore at the end can still move the selection to the stored node.
                    TreeView1.SelectedNode = b

                    ' ExpandAll opens Home and every list under it, and it runs only when the Home
                    ' skeleton was just built.
                    b.ExpandAll()
                End With
            End If

            'セットアップの既定の作成
            With mTreeCtrl
                'メールサーバーの追加。
                If .ExistsUniqueName(.GetNode("\Home").Nodes, "MailServerList", "") = False Then
                    ' Inserting at index 1 puts the missing list right after the first child of
                    ' Home. If Home holds only DatabaseList and BatchList, MailServerList is
                    ' inserted first (DatabaseList, MailServerList, BatchList).
                    ' SequentialNumberList is then inserted ahead of it (DatabaseList,
                    ' SequentialNumberList, MailServerList, BatchList).
                    .InsertNode(1, .GetNode("\Home").Nodes, "MailServerList", "メールサーバー設定", "MailServerList")
                End If
                '連番を追加。
                If .ExistsUniqueName(.GetNode("\Home").Nodes, "SequentialNumberList", "") = False Then
                    ' This runs after the mail server insert, so inserting at index 1 here pushes
                    ' a MailServerList that was just inserted down to index 2.
                    .InsertNode(1, .GetNode("\Home").Nodes, "SequentialNumberList", "連番設定", "SequentialNumberList")
                End If
            End With

            'ノードの最終選択ノード
            Dim sn As String
            ' The last selected node is read before the tree is written back by the Save that
            ' follows. It is applied only at the end, after the tool and form settings are loaded.
            sn = mSetting.DataValue("SelectedNode")
            'セーブ
            nb.Save(TreeView1.Nodes("Home"))
            ' This runs after the tree has been saved back and before the selection is restored.
            LoadToolSetting()

            ' ButtonOK.Enabled is set from AllowSaveSetting only after this and the selection
            ' restore. Until then, including while the tool and form settings load, the button
            ' keeps the state the designer gave it.
            LoadFormSetting()

            '最終選択ノードのロード
            nb.LoadSelectedNode("\", sn)

            '保存ボタン
            Me.ButtonOK.Enabled = AllowSaveSetting
        Catch ex As Exception
            ' Any failure in the steps above ends the load here. The later steps, including the
            ' selection restore and the OK button setting, are skipped, and the form stays open.
            ErrorMessage(ex)
        End Try

    End Sub
#End Region

End Class
