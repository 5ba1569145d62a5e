' Handles a node selection in the settings tree by showing the matching settings panel, building
' it only the first time that node type is chosen. Each call first refreshes the macro right-click
' menu through CreateContextMenuMacro. It then creates the panel if mPanelLoadFlag has no entry
' for the type and records the type there. Finally it attaches mMacroContextMenu's strip to the
' text boxes of that panel. mPanelLoadFlag is the state shared between calls, and it is what keeps
' the building step from running twice for the same type.
Option Strict On

Imports BelvoRo.Data.DataClass
Imports eDocArrangement2Lib.PaperClass
Imports eDocArrangement2Lib.ConvertClass
Imports eDocArrangement2Lib.TextClass
Imports eDocArrangement2Lib.MacroClass
Imports eDocArrangement2Lib.FileSystemClass
Imports eDocArrangement2Lib.ControlClass
Imports eDocArrangement2Lib.AnnotationClass
Imports eDocArrangement2Lib.BatchClass
Imports BelvoRo.QrUtility
Imports eDocArrangement2.NavigateClass

Partial Public Class FormConfig
	Inherits Form

#Region "ツリーリストでパネル切り替え"
#Region "パネル切り替えイベント"
	''' <summary>
	''' Raised by mTreeCtrl with the node type name in vName; vNode is passed in but not read here.
	''' The three steps run in a fixed order: refresh the menu, build the panel if needed, then bind
	''' the menu. On a first visit, binding therefore happens only after the panel's builder has
	''' run.
	''' </summary>
	Private Sub mTreeCtrl_eChangePanel(vName As String, vNode As TreeNode) Handles mTreeCtrl.eChangePanel
		' Any exception from menu creation, panel building or menu binding is caught below. This
		' keeps the handler from throwing out of the tree control's event.
		Try
			'右クリックメニューを生成
			CreateContextMenuMacro()

			'初回のみパネルを生成
			If Not (mPanelLoadFlag.ContainsKey(vName)) Then
				' Each type name maps to exactly one builder call. A name not listed here builds
				' nothing but is still recorded at the Add below. It is then treated as loaded on
				' every later visit.
				Select Case vName
					Case "HomeType"
						' The home panel is built before the TabPageManagerClass is created over
						' tabCommon. The manager is therefore set up only after the home panel's
						' builder has run.
						CreatePanelHome() : mTabPageManager = New TabPageManagerClass(tabCommon)
						If mTabPageManager Is Nothing Then mTabPageManager = New TabPageManagerClass(tabCommon)
					' List types and item types (for example MailServerListType and
					' MailServerType) each have their own builder and their own load flag.
					' Visiting one does not build the other.
					Case "MailServerListType" : CreatePanelMailServerList()
					Case "MailServerType" : CreatePanelMailServer()
					Case "SequentialNumberListType" : CreatePanelSequentialNumberList()
					Case "SequentialNumberType" : CreatePanelSequentialNumber()
					Case "BatchListType" : CreatePanelBatchList()
					Case "BatchType" : CreatePanelBatch()
					Case "LoopFileType" : CreatePanelLoopFile()
					' Move and copy share one panel built by CreatePanelMoveCopy. Marking
					' FileCopyType as loaded here means a later copy selection finds the key and
					' skips a second build. The Add at the end of the block then records
					' FileMoveType itself.
					Case "FileMoveType" : CreatePanelMoveCopy() : mPanelLoadFlag.Add("FileCopyType", True)
					' Mirror of the move case. Choosing copy first flags FileMoveType, so the
					' shared panel is built once whichever of the two is opened first.
					Case "FileCopyType" : CreatePanelMoveCopy() : mPanelLoadFlag.Add("FileMoveType", True)
					Case "DeleteFileType" : CreatePanelDeleteFile()
					Case "MacroType" : CreatePanelMacro()
					Case "LoopType" : CreatePanelLoop()
					' The If, IfThen and IfElse types each get a separate panel builder, even
					' though two of them get no menu binding below.
					Case "IfType" : CreatePanelIf()
					Case "IfThenType" : CreatePanelIfThen()
					Case "IfElseType" : CreatePanelIfElse()
					Case "OpenXdwType" : CreatePanelOpenXdw()
					Case "CloseXdwType" : CreatePanelCloseXdw()
					Case "LoopXdwPageType" : CreatePanelLoopXdwPage()
					' As with mail servers, the database list and single database panels are built
					' and flagged independently.
					Case "DatabaseListType" : CreatePanelDatabaseList()
					Case "DatabaseType" : CreatePanelDatabase()
					Case "DbConnectType" : CreatePanelDbConnect()
					Case "ExecuteSqlType" : CreatePanelExecuteSql()
					Case "LoopRecordType" : CreatePanelLoopRecord()
					Case "CommandType" : CreatePanelCommand()
					Case "ArchiveType" : CreatePanelArchive()
					Case "SearchProcessType" : CreatePanelSearchProcess()
					Case "LoopProcessType" : CreatePanelLoopProcess()
					Case "SearchFileType" : CreatePanelSearchFile()
					Case "WriteTextOpenType" : CreatePanelWriteTextOpen()
					Case "WriteTextCloseType" : CreatePanelWriteTextClose()
					Case "WriteTextType" : CreatePanelWriteText()
					Case "ReadTextType" : CreatePanelReadText()
					Case "LoopTextType" : CreatePanelLoopText()
					Case "ConvertPdfType" : CreatePanelConvertPdf()
					Case "CreateFolderType" : CreatePanelCreateFolder()
					Case "FolderType" : CreatePanelFolder()
					Case "CommentType" : CreatePanelComment()
					Case "XdwGetAnnotationType" : CreatePanelXdwGetAnnotation()
					Case "LoopXdwAnnotationType" : CreatePanelLoopXdwAnnotation()
					Case "PasteAnnoTextType" : CreatePanelPasteAnnoText()
					Case "PasteAnnoQrType" : CreatePanelPasteAnnoQr()
					Case "PasteAnnoImageType" : CreatePanelPasteAnnoImage()
					Case "PasteAnnoRectType" : CreatePanelPasteAnnoRect()
					Case "PasteAnnoStraightLineType" : CreatePanelPasteAnnoStraightLine()
					Case "PrintXdwType" : CreatePanelPrintXdw()
					Case "ImagingXdwType" : CreatePanelImagingXdw()
					Case "DecodeQrType" : CreatePanelDecodeQr()
					Case "DecodeQr2Type" : CreatePanelDecodeQr2()
					Case "OcrType" : CreatePanelOcr()
					Case "ConvertXdwType" : CreatePanelConvertXdw()
					' Tool types use the same lazy building as the batch types. None of them
					' appear in the binding step below, so their text boxes get no macro menu from
					' this handler.
					Case "ToolHomeType" : CreatePanelToolHome()
					Case "ToolReplaceListType" : CreatePanelToolReplaceList()
					Case "ToolReplaceType" : CreatePanelToolReplace()
					Case "ToolFolderType" : CreatePanelToolFolder()
				End Select
				' The flag is added only after the builder returns. If a builder throws, control
				' jumps to the Catch and this line is skipped. The next selection of the same type
				' then tries the build again.
				mPanelLoadFlag.Add(vName, True)
			End If

			'右クリックメニューを設定
			Select Case vName
				' This binding step runs on every selection, not just the first. After
				' CreateContextMenuMacro, the text boxes are pointed again at the strip
				' mMacroContextMenu holds at that moment. Each listed box gets the same strip
				' object.
				Case "HomeType"
					txtGlobalDataString.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtCommonLogFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtCommonErrLogFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				' Cases with no statements, such as list and container types, bind nothing. Any
				' name missing from this Select also binds nothing.
				Case "MailServerListType"
				Case "MailServerType"
					txtMailServerSmtpServer.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "SequentialNumberListType"
				Case "SequentialNumberType"
					' The step, initial, limit, length and share file path fields all get the
					' macro menu. This lets each of these values be entered through the
					' right-click macro menu.
					txtSeqNumberStep.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtSeqNumberInit.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtSeqNumberLimit.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtSeqNumberLength.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtSeqNumberShareFilePath.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "BatchListType"
				Case "BatchType"
					' The batch panel binds its local data, log, error log and error procedure
					' boxes. These are the batch-level counterparts of the Home panel's global
					' data and log boxes.
					txtLocalDataString.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtBatchLogFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtBatchErrLogFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtBatchErrorProc.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "LoopFileType"
					' Some loop-file boxes are assigned twice in this case. Assigning the same
					' strip again leaves the result unchanged.
					txtLoopFileUntil.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtLoopFileErrorProc.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtLoopFileGroupRegEx.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtLoopFileErrorProc.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtLoopFileUntil.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				' Move and copy bind the identical set of boxes, which matches the single shared
				' panel built for both types above.
				Case "FileMoveType"
					txtMoveCopyFolderTo.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtMoveCopyRename.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtMoveCopyFolderFrom.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtMoveCopySplitPageCheck.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtMoveCopySplitCondition.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				' Whichever of move or copy is shown, the same five text boxes end up holding the
				' macro menu strip.
				Case "FileCopyType"
					txtMoveCopyFolderTo.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtMoveCopyRename.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtMoveCopyFolderFrom.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtMoveCopySplitPageCheck.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtMoveCopySplitCondition.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "DeleteFileType"
					txtDeleteFileInputFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "MacroType"
					txtMacroSource.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "LoopType"
					txtLoopCondition.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtLoopErrorProc.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				' Only the condition box of the If panel takes the menu. Its Then and Else
				' branches bind nothing.
				Case "IfType"
					txtIfCondition.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "IfThenType"
				Case "IfElseType"
				Case "OpenXdwType"
					txtOpenXdwInputFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "CloseXdwType"
				Case "LoopXdwPageType"
					txtLoopXdwPageUntil.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtLoopXdwPageErrorProc.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "DatabaseListType"
				Case "DatabaseType"
					txtDatabaseUserDbPath.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				' DbConnectType has a panel builder above but binds no text boxes here.
				Case "DbConnectType"
				Case "ExecuteSqlType"
					txtExecuteSqlSql.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "LoopRecordType"
					txtLoopRecordErrorProc.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				' The command panel binds the executable, parameter and environment-value boxes.
				Case "CommandType"
					txtCommandExeFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtCommandParameter.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtCommandEnvValValue.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "ArchiveType"
					txtArchiveTargetFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtArchiveTargetFolder.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtArchiveSaveFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "SearchProcessType"
				Case "LoopProcessType"
					txtLoopProcessErrorProc.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "SearchFileType"
					txtSearchFileFolder.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtSearchFileFileName.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtSearchFileFolderRegexp.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "WriteTextOpenType"
					txtWriteTextOpenFilePath.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "WriteTextCloseType"
				Case "WriteTextType"
					txtWriteTextOutputText.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "ReadTextType"
					txtReadTextInputFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtReadTextDataLine.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtReadTextHeaderLine.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtReadTextSkipItemName.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtReadTextSkipItemValue.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtReadTextSeparateCount.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				' Loop panels (text, record, process, XDW page, annotation) each bind at least
				' their error procedure box. Some, such as the XDW page loop, also bind an until
				' box.
				Case "LoopTextType"
					txtLoopTextErrorProc.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "ConvertPdfType"
					txtConvertPdfTargetFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtConvertPdfToFolder.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtConvertPdfRename.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtConvertPdfSizeFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtConvertPdfDpi.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "CreateFolderType"
					txtCreateFolderFolder.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "FolderType"
				' Folder and comment panels are built on first visit but get no macro menu
				' binding.
				Case "CommentType"
				Case "XdwGetAnnotationType"
					txtXdwGetAnnotationPage.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtXdwGetAnnotationValue.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtXdwGetAnnotationSplitData.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "LoopXdwAnnotationType"
					txtLoopXdwAnnotationErrorProc.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtLoopXdwAnnotationUntil.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				' The text annotation panel binds its page and format boxes, its position and wrap
				' size boxes, and its orientation, spacing and four margin boxes.
				Case "PasteAnnoTextType"
					txtPasteAnnoTextPage.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoTextFormat.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoTextX.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoTextY.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoTextWordWrapWidth.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoTextWordWrapHeight.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoTextOrientation.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoTextLineSpace.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoTextSpacing.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoTextTopMargin.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoTextRightMargin.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoTextBottomMargin.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoTextLeftMargin.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				' The QR and image annotation panels bind page, content or file, X/Y position, and
				' dpi boxes. QR also binds cell size and margin, while image also binds width and
				' height.
				Case "PasteAnnoQrType"
					txtPasteAnnoQrPage.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoQrText.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoQrX.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoQrY.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoQrCellSize.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoQrMargin.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoQrDpi.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "PasteAnnoImageType"
					txtPasteAnnoImagePage.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoImageFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoImageX.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoImageY.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoImageWidth.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoImageHeight.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoImageDpi.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				' The rectangle and straight line panels bind page, X/Y, and border width boxes.
				' The rectangle also binds width and height, and the line binds horizontal and
				' vertical vector boxes.
				Case "PasteAnnoRectType"
					txtPasteAnnoRectPage.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoRectX.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoRectY.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoRectWidth.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoRectHeight.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoRectBorderWidth.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "PasteAnnoStraightLineType"
					txtPasteAnnoStraightLinePage.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoStraightLineX.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoStraightLineY.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoStraightLineHorVec.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoStraightLineVerVec.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtPasteAnnoStraightLineBorderWidth.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "PrintXdwType"
					txtPrintXdwInputFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				Case "ImagingXdwType"
					txtImagingXdwInputFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				' The first QR decoding panel binds page, resolution, search string and split data
				' boxes.
				Case "DecodeQrType"
					txtDecodeQrPage.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtDecodeQrResolution.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtDecodeQrSearchString.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtDecodeQrSplitData.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				' The second QR decoding panel drops the resolution box. Instead it adds time
				' budget, brightness border, module size, finder module size and maximum symbol
				' boxes.
				Case "DecodeQr2Type"
					txtDecodeQr2Page.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtDecodeQr2SearchString.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtDecodeQr2SplitData.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtDecodeQr2TimeBudgetMs.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtDecodeQr2BrightnessBorder.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtDecodeQr2MinimumModuleSize.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtDecodeQr2MinFinderModuleSize.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtDecodeQr2MaxSymbols.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				' The OCR panel binds page, start and end tag, regular expression, the four area
				' rectangle boxes, and split data.
				Case "OcrType"
					txtOcrPage.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtOcrStartTag.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtOcrEndTag.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtOcrRegexp.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtOcrAreaRectsX.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtOcrAreaRectsY.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtOcrAreaRectsWidth.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtOcrAreaRectsHeight.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtOcrSplitData.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
				' ConvertXdwType binds the target, destination folder, rename and size file boxes,
				' the same four the PDF conversion panel binds. PDF conversion also binds a dpi
				' box.
				Case "ConvertXdwType"
					txtConvertXdwTargetFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtConvertXdwToFolder.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtConvertXdwRename.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
					txtConvertXdwSizeFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
			End Select
		Catch ex As Exception
			' Failures from any step are shown through ErrorMessage and the handler returns
			' normally. Binding for the current selection may then be left partly done.
			ErrorMessage(ex)
		End Try
	End Sub
#End Region
#End Region

End Class
