' Reads a QR code from one page of an open DocuWorks document, driven by settings read from the
' current step's controls. Exec resolves each setting through ParseMacro, checks it, and builds a
' DecodeOptions for the chosen mode. It then renders the page to a bitmap and decodes it with
' QrDecoder. Symbols are optionally filtered by a regular expression and written to user data
' through SetUserData. An optional split mark is recorded, and the step's pass/fail result is
' stored under ProcName on every exit path.
Imports System.Drawing
Imports BelvoRo
Imports BelvoRo.DocuWorks
Imports BelvoRo.DocuWorksAPI
Imports BelvoRo.DocuWorksProperty
Imports BelvoRo.EDocQR
Imports BelvoRo.PdfAPI
Imports BelvoRo.QrUtility
Imports System.Text.RegularExpressions

Public Class AppDecodeQr2Class
	Inherits AppBaseXdwFunctionClass

	Private Const PROC_TYPE As String = "QRコード読み取り(v2)"
	''' <summary>
	''' Appended to ProcName to name the second user-data entry, which holds the decode summary; for
	''' ProcName "Q1" that entry is "Q1_Info".
	''' </summary>
	Private Const INFO_DATA_SUFFIX As String = "_Info"

	Public Sub New(ByVal vAppExec As AppExecClass, ByVal vBatchKey As String, ByVal vCurrent As TreeDBClass, ByVal vData As AppDataManagerClass, ByVal vFileList As AppFileListClass, ByVal vMsg As MessageControlClass, ByVal vProcLevel As Integer, ByVal vParent As Object)
		MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)

		' mProcType feeds the error title built in Exec's general catch.
		mProcType = PROC_TYPE
	End Sub

	''' <summary>
	''' Checks every input before the document is touched, so a bad setting fails without rendering
	''' the page. The mode combo and split-mark checkbox are read raw, without ParseMacro.
	''' </summary>
	Public Overrides Sub Exec()
		Try
			Dim vOpenReference = ParseMacro(mCurrent.Thread("cboDecodeQr2OpenReference").DataValue("SelectedValue"))

			Dim vPageStr = ParseMacro(mCurrent.Thread("txtDecodeQr2Page").DataValue("Text"))
			Dim entirePage = CheckInteger(vPageStr, "ページには整数を指定してください。")
			CheckRange(entirePage, 1, Integer.MaxValue, "ページには1以上の整数を指定してください。")

			Dim options As DecodeOptions
			Select Case mCurrent.Thread("cboDecodeQr2Mode").DataValue("SelectedValue")
				Case "SpeedPriority"
					options = DecodeOptions.SpeedPriority()
				Case "Standard"
					options = DecodeOptions.Standard()
				Case "RecognitionPriority"
					options = DecodeOptions.RecognitionPriority()
				' ThrowInputValueException always throws, so this Exit Sub and the ones after
				' later calls to it are never reached.
				Case Else
					ThrowInputValueException("モードの指定が正しくありません。", mCurrent.Thread("cboDecodeQr2Mode").DataValue("SelectedValue"))
					Exit Sub
			End Select

			' Auto leaves ForcedCharacterSet as Nothing, so the decoder is not held to one
			' encoding.
			Dim textSetting As TextEncoding = CType(mCurrent.Thread("cboDecodeQr2CharSet").DataValue("SelectedValue"), TextEncoding)
			Select Case textSetting
				Case TextEncoding.SHIFT_JIS
					options.ForcedCharacterSet = "SHIFT_JIS"
				Case TextEncoding.UTF8
					options.ForcedCharacterSet = "UTF-8"
				Case TextEncoding.Auto
					options.ForcedCharacterSet = Nothing
				Case Else
					ThrowInputValueException("文字コードの指定が正しくありません。", CStr(CInt(textSetting)))
					Exit Sub
			End Select

			' Without this checkbox, the time budget, threshold, module sizes and symbol limit
			' keep the values chosen by the mode preset.
			If ParseMacro(mCurrent.Thread("chkDecodeQr2AdvancedSettings").DataValue("Checked")) = "True" Then
				Dim timeBudgetStr = ParseMacro(mCurrent.Thread("txtDecodeQr2TimeBudgetMs").DataValue("Text"))
				Dim timeBudgetMs = CheckInteger(timeBudgetStr, "処理時間の上限には整数を指定してください。")
				CheckRange(timeBudgetMs, 0, Integer.MaxValue, "処理時間の上限には0以上の整数を指定してください。")
				options.TimeBudgetMs = timeBudgetMs

				Dim borderStr = ParseMacro(mCurrent.Thread("txtDecodeQr2BrightnessBorder").DataValue("Text"))
				Dim border = CheckInteger(borderStr, "固定2値化しきい値には整数を指定してください。")
				' The 0–255 check keeps CByte from overflowing.
				CheckRange(border, 0, 255, "固定2値化しきい値には0～255の整数を指定してください。")
				options.BrightnessBorder = CByte(border)

				Dim moduleSizeStr = ParseMacro(mCurrent.Thread("txtDecodeQr2MinimumModuleSize").DataValue("Text"))
				Dim moduleSize = CheckInteger(moduleSizeStr, "最小モジュールサイズには整数を指定してください。")
				CheckRange(moduleSize, 1, 255, "最小モジュールサイズには1～255の整数を指定してください。")
				options.MinimumModuleSize = CByte(moduleSize)

				Dim finderModuleSizeStr = ParseMacro(mCurrent.Thread("txtDecodeQr2MinFinderModuleSize").DataValue("Text"))
				Dim finderModuleSize = CheckDouble(finderModuleSizeStr, "ファインダー検出の最小モジュールには数値を指定してください。")
				' Rejects NaN, infinities, zero, negatives and values above Single.MaxValue, so
				' CSng cannot produce infinity; "1e39" parses as a Double but fails here.
				If Double.IsNaN(finderModuleSize) _
					OrElse Double.IsInfinity(finderModuleSize) _
					OrElse finderModuleSize <= 0R _
					OrElse Single.MaxValue < finderModuleSize Then
					ThrowInputValueException("ファインダー検出の最小モジュールには0より大きい数値を指定してください。", finderModuleSizeStr)
					Exit Sub
				End If
				options.MinFinderModuleSize = CSng(finderModuleSize)

				Dim maxSymbolsStr = ParseMacro(mCurrent.Thread("txtDecodeQr2MaxSymbols").DataValue("Text"))
				Dim maxSymbols = CheckInteger(maxSymbolsStr, "検出最大数には整数を指定してください。")
				CheckRange(maxSymbols, 0, Integer.MaxValue, "検出最大数には0以上の整数を指定してください。")
				options.MaxSymbols = maxSymbols
			End If

			Dim isSearchStringChecked = ParseMacro(mCurrent.Thread("chkDecodeQr2SearchString").DataValue("Checked"))
			Dim searchStr = ParseMacro(mCurrent.Thread("txtDecodeQr2SearchString").DataValue("Text"))
			' The Regex is built only to test the pattern and is then discarded. The Exception
			' thrown for a bad pattern is caught by the outer handler and becomes an AppException
			' with the step title.
			If isSearchStringChecked = "True" Then
				Try
					Dim reg As Regex = New Regex(searchStr)
				Catch ex As Exception
					Throw New Exception("検索文字列の正規表現が間違っています。指定された値:" & searchStr)
				End Try
			End If

			' Coordinates are percentages of the page. Start must be strictly below end, so 10–10
			' is rejected while 0–100 covers the whole page.
			If ParseMacro(mCurrent.Thread("chkDecodeQr2Range").DataValue("Checked")) = "True" Then
				Dim xStartStr = ParseMacro(mCurrent.Thread("txtDecodeQr2RangeStartX").DataValue("Text"))
				Dim xEndStr = ParseMacro(mCurrent.Thread("txtDecodeQr2RangeEndX").DataValue("Text"))
				Dim yStartStr = ParseMacro(mCurrent.Thread("txtDecodeQr2RangeStartY").DataValue("Text"))
				Dim yEndStr = ParseMacro(mCurrent.Thread("txtDecodeQr2RangeEndY").DataValue("Text"))
				Dim xStart = CheckInteger(xStartStr, "範囲指定 X座標開始には整数を指定してください。")
				Dim xEnd = CheckInteger(xEndStr, "範囲指定 X座標終了には整数を指定してください。")
				Dim yStart = CheckInteger(yStartStr, "範囲指定 Y座標開始には整数を指定してください。")
				Dim yEnd = CheckInteger(yEndStr, "範囲指定 Y座標終了には整数を指定してください。")

				CheckRange(xStart, 0, 100, "範囲指定 X座標開始には0～100の整数を指定してください。")
				CheckRange(xEnd, 0, 100, "範囲指定 X座標終了には0～100の整数を指定してください。")
				CheckRange(yStart, 0, 100, "範囲指定 Y座標開始には0～100の整数を指定してください。")
				CheckRange(yEnd, 0, 100, "範囲指定 Y座標終了には0～100の整数を指定してください。")

				If xStart >= xEnd Then
					ThrowInputValueException("範囲指定 X座標は開始を終了より小さくしてください。", xStartStr & "～" & xEndStr)
					Exit Sub
				End If
				If yStart >= yEnd Then
					ThrowInputValueException("範囲指定 Y座標は開始を終了より小さくしてください。", yStartStr & "～" & yEndStr)
					Exit Sub
				End If

				options.Region = New RegionPercent(xStart, yStart, xEnd, yEnd)
			End If

			Dim Xdw = GetDocuWorks(vOpenReference)
			Dim page = Xdw.Documents.Item(vOpenReference).Pages.Item(entirePage)

			' Pages made from images are rendered at their own horizontal resolution, for example
			' 200 dpi stays 200. Other page types, and any resolution of zero or below, use 300.
			Dim imageResolution As Integer =
				If(page.Info.PageType.Value = XDW_PGT.XDW_PGT_FROMIMAGE, page.Info.HorRes.Value, 300)
			If imageResolution <= 0 Then
				imageResolution = 300
			End If

			Dim imageOption As New XDW_IMAGE_OPTION()
			imageOption.Dpi.Value = imageResolution
			imageOption.Color.Value = page.ColorInfo.Color.Value
			Dim result As DecodeResult
			' The bitmap is disposed right after decoding; only the DecodeResult is kept.
			Using tempBmp As Bitmap = page.ConvertToBitmap(imageOption)
				result = New QrDecoder().Decode(tempBmp, options)
			End Using

			' Copies the symbols so filtering never changes result.Symbols. The filtered count is
			' what gets reported and stored.
			Dim symbols As New List(Of QrSymbol)(result.Symbols)
			If isSearchStringChecked = "True" Then
				Dim filtered As New List(Of QrSymbol)
				For Each symbol In symbols
					If Regex.IsMatch(symbol.Text, searchStr) Then filtered.Add(symbol)
				Next
				symbols = filtered
			End If
			SetUserData(result, symbols, imageResolution)

			' Needs at least one symbol left after filtering, so a page whose codes are all
			' filtered out gets no split mark.
			If symbols.Count > 0 AndAlso mCurrent.Thread("chkDecodeQr2SplitMark").DataValue("Checked") = "True" Then
				Dim splitMarkText = ParseMacro(mCurrent.Thread("txtDecodeQr2SplitData").DataValue("Text"))
				mData.AddSplitPageData(Xdw.Documents.Item(vOpenReference).FileName, entirePage, mProcName, splitMarkText)
			End If

			' Reports the page as typed, the filtered symbol count, the decode time and whether
			' the time budget ran out.
			Dim message As String =
				FormatMessage(String.Format("Page:{0} QR:{1} Time:{2}ms TimedOut:{3}",
											vPageStr,
											symbols.Count,
											result.ElapsedMilliseconds,
											result.TimedOut))
			mMsg.MessageOut(message, "正常", "")

			mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)
		Catch dwe As DocuWorksException
			mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
			Throw New AppException(dwe.ErrorMessageSituation) With {.DwApi = dwe.ErrorMessage}
		Catch ae As AppException
			mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
			Throw ae
		Catch ex As Exception
			mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
			Throw New AppException(ex.Message) With {.TitleMessage = String.Format("{0} ({1}) でエラー", mProcType, ProcName)}
		End Try
	End Sub

	''' <summary>
	''' Always throws; the detail shows the rejected value in brackets.
	''' </summary>
	Private Sub ThrowInputValueException(message As String, value As String)
		Throw New AppException(message) With {.TitleMessage = "エラー", .DetailMessage = "指定された値 [" & value & "]"}
	End Sub

	Private Sub SetUserData(
			result As DecodeResult,
			symbols As IList(Of QrSymbol),
			dpi As Integer)
		' Old entries are removed before writing, so a rerun leaves no symbols from an earlier
		' page. The info entry is written with the filtered count and the dpi used.
		mUserData.RemoveData(ProcName)
		DecodeQrUserDataWriterClass.WriteSymbols(mUserData.CreateThread(ProcName), symbols, dpi)

		Dim infoDataName = ProcName & INFO_DATA_SUFFIX
		mUserData.RemoveData(infoDataName)
		DecodeQrUserDataWriterClass.WriteInfo(mUserData.CreateThread(infoDataName), result, symbols.Count, dpi)
	End Sub
End Class
