' Reads QR codes from one DocuWorks page through DocuWorksAndQrUtility.Decode, with the settings
' read from the step's controls. Exec resolves the page number, one or more render resolutions, a
' detection limit, an optional regex filter, an optional percentage region and a character set. It
' decodes the page, keeps only matches when the filter is on, and writes each result to user data
' through SetUserData. It then records a split mark if asked and stores the step's pass/fail
' result.
Option Strict Off

Imports BelvoRo
Imports BelvoRo.DocuWorks
Imports BelvoRo.DocuWorksAPI
Imports BelvoRo.DocuWorksAndQrUtility
Imports BelvoRo.QrUtility
Imports BelvoRo.PdfAPI
Imports System.Text.RegularExpressions

Public Class AppDecodeQrClass
	Inherits AppBaseXdwFunctionClass

	Private Const PROC_TYPE As String = "QRコード読み取り"

	Public Sub New(ByVal vAppExec As AppExecClass, ByVal vBatchKey As String, ByVal vCurrent As TreeDBClass, ByVal vData As AppDataManagerClass, ByVal vFileList As AppFileListClass, ByVal vMsg As MessageControlClass, ByVal vProcLevel As Integer, ByVal vParent As Object)
		MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)

		' Used in the error title built in Exec's general catch.
		mProcType = PROC_TYPE
	End Sub

	Public Overrides Sub Exec()
		Try
			Dim vOpenReference As String = ParseMacro(mCurrent.Thread("cboDecodeQrOpenReference").DataValue("SelectedValue"))
			Dim vPageStr As String = ParseMacro(mCurrent.Thread("txtDecodeQrPage").DataValue("Text"))
			Dim vPage As Integer = CheckInteger(vPageStr, "ページには整数を指定してください。")

			Dim vResolutionStr As String = ParseMacro(mCurrent.Thread("txtDecodeQrResolution").DataValue("Text"))
			Dim vResolutionList As New List(Of Integer)
			' The resolution text is split on commas and each part must parse as an integer, so
			' "200,300" yields the list 200, 300.
			Dim vResolutions() As String = Split(vResolutionStr, ",")
			For Each vResolution As String In vResolutions

				Dim vResolutionInt As Integer = CheckInteger(vResolution, "DPIには数字を指定してください。(カンマ区切りで複数指定できます)")
				vResolutionList.Add(vResolutionInt)
			Next

			Dim vMaximunDetectionStr As String = ParseMacro(mCurrent.Thread("txtDecodeQrMaximunDetection").DataValue("Text"))
			Dim vMaximunDetection As Integer = 64
			vMaximunDetection = CheckInteger(vMaximunDetectionStr, "最大検出個数には数字を指定してください。")
			' The utility receives three times the entered limit, for example 5 becomes 15.
			vMaximunDetection = vMaximunDetection * 3

			Dim isSearchStringChecked As String = ParseMacro(mCurrent.Thread("chkDecodeQrSearchString").DataValue("Checked"))
			Dim searchStr As String = ParseMacro(mCurrent.Thread("txtDecodeQrSearchString").DataValue("Text"))

			' The Regex is built only to validate the pattern; the error it raises is wrapped by
			' the outer catch with the step title.
			If isSearchStringChecked = "True" Then
				Try
					Dim reg As Regex = New Regex(searchStr)
				Catch ex As Exception
					Throw New Exception("検索文字列の正規表現が間違っています。指定された値:" & searchStr)
				End Try

			End If

			Dim vIsRangeChecked As String = ParseMacro(mCurrent.Thread("chkDecodeQrRange").DataValue("Checked"))
			' These defaults span 0–100 on both axes, the full page, and stay in force when the
			' range checkbox is off.
			Dim vStartX As Integer = 0
			Dim vEndX As Integer = 100
			Dim vStartY As Integer = 0
			Dim vEndY As Integer = 100

			If vIsRangeChecked = "True" Then
				Dim vStartXStr As String = ParseMacro(mCurrent.Thread("txtDecodeQrRangeStartX").DataValue("Text"))
				Dim vEndXStr As String = ParseMacro(mCurrent.Thread("txtDecodeQrRangeEndX").DataValue("Text"))
				Dim vStartYStr As String = ParseMacro(mCurrent.Thread("txtDecodeQrRangeStartY").DataValue("Text"))
				Dim vEndYStr As String = ParseMacro(mCurrent.Thread("txtDecodeQrRangeEndY").DataValue("Text"))

				vStartX = CheckInteger(vStartXStr, "範囲指定 X座標開始には数字(%指定 範囲 0～100)を指定してください。")
				vEndX = CheckInteger(vEndXStr, "範囲指定 X座標終了には数字(%指定 範囲 0～100)を指定してください。")
				vStartY = CheckInteger(vStartYStr, "範囲指定 Y座標開始には数字(%指定 範囲 0～100)を指定してください。")
				vEndY = CheckInteger(vEndYStr, "範囲指定 Y座標終了には数字(%指定 範囲 0～100)を指定してください。")
			End If


			' The combo's SelectedValue is converted directly to the TextEncoding enum and passed
			' on unchecked.
			Dim vCharSet As TextEncoding = CType(mCurrent.Thread("cboDecodeCharSet").DataValue("SelectedValue"), TextEncoding)


			Dim Xdw = GetDocuWorks(vOpenReference)
			Dim page As DocuWorksPage = Xdw.Documents(vOpenReference).Pages.Item(vPage)


			' デコード
			Dim results() As DecodeData =
				DocuWorksAndQrUtility.Decode(page, vResolutionList.ToArray, page.ColorInfo.Color.Value, vStartX, vEndX, vStartY, vEndY, vMaximunDetection, vCharSet)

			' The array is replaced only when the filter dropped at least one item, so an
			' all-matching result keeps the original array.
			If isSearchStringChecked = "True" Then
				Dim filteredList As New List(Of DecodeData)
				For Each item As DecodeData In results
					If Regex.IsMatch(item.Data, searchStr) Then
						filteredList.Add(item)
					End If
				Next
				If results.Length <> filteredList.Count Then
					results = filteredList.ToArray
				End If
			End If

			SetUserData(results)

			' Requires at least one result after filtering before recording a split mark.
			If results.Length > 0 AndAlso mCurrent.Thread("chkDecodeQrSplitMark").DataValue("Checked") = "True" Then
				Dim vSplitMarkText As String = ParseMacro(mCurrent.Thread("txtDecodeQrSplitData").DataValue("Text"))
				mData.AddSplitPageData(Xdw.Documents.Item(vOpenReference).FileName, vPage, mProcName, vSplitMarkText)
			End If

			Dim vMessage As String = FormatMessage(String.Format("Page:{0}", vPageStr))
			mMsg.MessageOut(vMessage, "正常", "")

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
	''' デコード結果をユーザーデータに設定
	''' </summary>
	Private Sub SetUserData(ByVal results() As DecodeData)
		' Clears the previous entry so results from an earlier run do not linger. Each result goes
		' into a child thread named by its 1-based position, so the first is "1".
		mUserData.RemoveData(ProcName)
		Dim vThread As DataClass = mUserData.CreateThread(ProcName)
		For i As Integer = 0 To results.Length - 1
			Dim vDataNoThread As DataClass = mUserData.Thread(ProcName).CreateThread(CStr(i + 1))
			vDataNoThread.AddData(CStr(results(i).Dpi), "Dpi")
			vDataNoThread.AddData(results(i).Data, "Data")
			vDataNoThread.AddData(CStr(results(i).Version), "Version")
			' Level is stored as its integer value, not its enum name.
			vDataNoThread.AddData(CStr(CInt(results(i).Level)), "Level")
			vDataNoThread.AddData(CStr(results(i).LeftTopX), "LeftTopX")
			vDataNoThread.AddData(CStr(results(i).LeftTopY), "LeftTopY")
			vDataNoThread.AddData(CStr(results(i).RightTopX), "RightTopX")
			vDataNoThread.AddData(CStr(results(i).RightTopY), "RightTopY")
			vDataNoThread.AddData(CStr(results(i).RightBottomX), "RightBottomX")
			vDataNoThread.AddData(CStr(results(i).RightBottomY), "RightBottomY")
			vDataNoThread.AddData(CStr(results(i).LeftBottomX), "LeftBottomX")
			vDataNoThread.AddData(CStr(results(i).LeftBottomY), "LeftBottomY")
			' The key is spelled "Dgree" here, and readers of this user data must use that exact
			' spelling.
			vDataNoThread.AddData(CStr(results(i).Degree), "Dgree")

			vDataNoThread.AddData(CStr(results(i).DegreeForRotatePage), "DegreeForRotatePage")
			vDataNoThread.AddData(CStr(results(i).TotalNumber), "TotalNumber")
			vDataNoThread.AddData(CStr(results(i).SequenceNumber), "SequenceNumber")
			vDataNoThread.AddData(CStr(results(i).CheckDigit), "CheckDigit")

		Next
	End Sub

End Class
