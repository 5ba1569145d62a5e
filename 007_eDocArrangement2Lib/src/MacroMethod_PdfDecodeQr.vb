' Reads QR codes from one page or every page of a PDF and stores the decoded symbols and decode
' statistics in a named user data tree. Method normalizes the arguments and builds DecodeOptions
' from the mode, the character set and an optional option thread. It then asks the PDF module for
' the page count and renders each chosen page to an image file at the chosen DPI. Each image is
' decoded with QrDecoder, optionally filtered by a regular expression, written under Pages and
' Info for that page, and deleted. Helper methods parse the options, check ranges and apply the
' module's resultCode convention, and any error that is not an AppException is rewrapped with the
' macro name.
Option Explicit On
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports BelvoRo.EDocQR
Imports BelvoRo.Pdf

'''--------------------------------------------------------------------------------
''' <summary>
''' PDFQR読み取りマクロクラス
''' </summary>
'''--------------------------------------------------------------------------------
Public Class MacroMethod_PdfDecodeQr
  Inherits BaseMacroMethodClass

  ''' <summary>
  ''' Macro context from the owning class: it supplies the default PDF key, the user data store, the
  ''' data manager that yields the PDF module, and message output.
  ''' </summary>
  Private mMacroClass As PdfMacroClass

  ''' <summary>
  ''' Rendering resolution used when the option thread gives no Dpi; a Dpi that is given must lie
  ''' within MIN_DPI and MAX_DPI inclusive.
  ''' </summary>
  Private Const DEFAULT_DPI As Integer = 300
  Private Const MIN_DPI As Integer = 72
  Private Const MAX_DPI As Integer = 600
  ''' <summary>
  ''' Page argument that selects every page; it is compared after trimming and ignoring case, so "
  ''' all " also matches.
  ''' </summary>
  Private Const ALL_PAGES As String = "All"

  '================================================================================
  ' メソッド
  '================================================================================
  Public Sub New(ByVal aMacroClass As PdfMacroClass, ByVal aMacroName As String)
    MyBase.New(aMacroName)
    Me.mMacroClass = aMacroClass
  End Sub

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' PDFQR読み取りマクロ
  ''' </summary>
  ''' <param name="aArg">マクロ引数</param>
  ''' <returns>マクロの戻り</returns>
  '''--------------------------------------------------------------------------------
  Public Overrides Function Method(ByVal aArg As List(Of String)) As String
    ' Works on a copy, so the padding below does not change the caller's list.
    Dim lParams As New List(Of String)(aArg)
    ' With #Key the layout is #Key, PDF key, pages, result name, then an optional mode, character
    ' set and option user data name, which gives 4 to 7 arguments.
    If (0 < lParams.Count) AndAlso (lParams(0) = "#Key") Then
      ' #Keyあり
      If (lParams.Count < 4) OrElse (lParams.Count > 7) Then
        Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は4～7個指定してください。", Me.mMacroName))
      End If
    Else
      ' #Keyなし
      If (2 <= lParams.Count) AndAlso (lParams.Count <= 5) Then
        ' Without #Key, two empty slots are prepended so the same indices apply. For example,
        ' ("All", "Res") becomes ("", "", "All", "Res"); index 0 is then not "#Key", so the macro
        ' class's current PdfKey is used.
        lParams.InsertRange(0, {"", ""})
      Else
        Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は2～5個指定してください。", Me.mMacroName))
      End If
    End If

    ' Declared outside the Try so it can be returned after the block; it accumulates the symbols
    ' kept across all pages.
    Dim lTotalCount As Integer = 0
    Try
      Dim lPdfKey = If(lParams(0) = "#Key", lParams(1), Me.mMacroClass.PdfKey)
      Dim lPagesStr = lParams(2)
      Dim lResultUserDataName = lParams(3)
      ' The trailing arguments are optional, and a missing one becomes an empty string, which the
      ' helpers turn into the Standard mode and SJIS.
      Dim lModeStr = If(4 < lParams.Count, lParams(4), String.Empty)
      Dim lForcedCharSetStr = If(5 < lParams.Count, lParams(5), String.Empty)
      Dim lOptionUserDataStr = If(6 < lParams.Count, lParams(6), String.Empty)

      If String.IsNullOrWhiteSpace(lResultUserDataName) Then
        Throw New Exception("結果ユーザーデータ名を指定してください。")
      End If

      '--------------------------------------------------------------------
      ' 対象ページを確認
      '--------------------------------------------------------------------
      Dim lIsAllPages = String.Equals(lPagesStr.Trim(), ALL_PAGES, StringComparison.OrdinalIgnoreCase)
      ' Stays 0 when All is given. Otherwise the text must parse as an Integer of at least 1, so
      ' "0", "-2" or "1.5" are rejected here; the upper bound is checked only once the page count
      ' is known.
      Dim lPageNo As Integer = 0
      If lIsAllPages = False Then
        If Integer.TryParse(lPagesStr.Trim(), lPageNo) = False Then
          Throw New Exception(String.Format("ページ番号には1以上の整数またはAllを指定してください。 指定された値 [{0}]", lPagesStr))
        End If
        If lPageNo < 1 Then
          Throw New Exception(String.Format("ページ番号には1以上の整数またはAllを指定してください。 指定された値 [{0}]", lPagesStr))
        End If
      End If

      '--------------------------------------------------------------------
      ' オプションユーザーデータからデコードオプションを生成
      '--------------------------------------------------------------------
      Dim lDecodeOptions As DecodeOptions = Me.CreateDecodeOptions(lModeStr)
      ' ForcedCharacterSet is applied after the mode preset is created, so the character set
      ' argument replaces whatever value the preset held.
      Me.SetForcedCharacterSet(lDecodeOptions, lForcedCharSetStr)
      Dim lDpi As Integer = DEFAULT_DPI   ' デフォルト値 300
      Dim lSearchPattern As String = String.Empty
      Dim lOptionUserData As DataClass = Nothing
      If String.IsNullOrWhiteSpace(lOptionUserDataStr) = False Then
        With Me.mMacroClass.AppMacro.UserDataMacro.UserData
          ' The option name must refer to an existing Thread entry; a missing name and a plain
          ' string entry both give the same not-found error.
          If (.Exists(lOptionUserDataStr)) AndAlso (.DataType(lOptionUserDataStr) = DataClass.eDataType.Thread) Then
            lOptionUserData = .Thread(lOptionUserDataStr)
          Else
            Throw New Exception(String.Format("ユーザーデータに指定されたキーが存在しません。 {0}", lOptionUserDataStr))
          End If
        End With
      End If
      If lOptionUserData IsNot Nothing Then
        ' Every option below is read through GetOptionValue, so a key that is absent, not a
        ' string, or blank leaves the preset's value untouched.
        Dim lDpiStr As String = Me.GetOptionValue(lOptionUserData, "Dpi")
        If lDpiStr IsNot Nothing Then
          lDpi = Me.CheckInteger(lDpiStr, "解像度(Dpi)には整数を指定してください。")
          Me.CheckRange(lDpi, MIN_DPI, MAX_DPI, String.Format("解像度(Dpi)には{0}～{1}の整数を指定してください。", MIN_DPI, MAX_DPI), lDpiStr)
        End If
        Dim lTimeBudgetStr As String = Me.GetOptionValue(lOptionUserData, "TimeBudgetMs")
        If lTimeBudgetStr IsNot Nothing Then
          Dim lTimeBudget = Me.CheckInteger(lTimeBudgetStr, "処理時間の上限には整数を指定してください。")
          Me.CheckRange(lTimeBudget, 0, Integer.MaxValue, "処理時間の上限には0以上の整数を指定してください。", lTimeBudgetStr)
          lDecodeOptions.TimeBudgetMs = lTimeBudget
        End If
        Dim lBrightnessBorderStr As String = Me.GetOptionValue(lOptionUserData, "BrightnessBorder")
        If lBrightnessBorderStr IsNot Nothing Then
          Dim lBrightnessBorder = Me.CheckInteger(lBrightnessBorderStr, "固定2値化しきい値には整数を指定してください。")
          Me.CheckRange(lBrightnessBorder, 0, 255, "固定2値化しきい値には0～255の整数を指定してください。", lBrightnessBorderStr)
          ' The 0 to 255 check above guarantees that CByte cannot overflow.
          lDecodeOptions.BrightnessBorder = CByte(lBrightnessBorder)
        End If
        Dim lMinimumModuleStr As String = Me.GetOptionValue(lOptionUserData, "MinimumModuleSize")
        If lMinimumModuleStr IsNot Nothing Then
          Dim lMinimumModule = Me.CheckInteger(lMinimumModuleStr, "最小モジュールサイズには整数を指定してください。")
          Me.CheckRange(lMinimumModule, 1, 255, "最小モジュールサイズには1～255の整数を指定してください。", lMinimumModuleStr)
          lDecodeOptions.MinimumModuleSize = CByte(lMinimumModule)
        End If
        Dim lMinFinderStr As String = Me.GetOptionValue(lOptionUserData, "MinFinderModuleSize")
        If lMinFinderStr IsNot Nothing Then
          Dim lMinFinderModule = Me.CheckDouble(lMinFinderStr, "ファインダー検出の最小モジュールには数値を指定してください。")
          ' Double.TryParse can yield NaN or infinity, and values above Single.MaxValue do not fit
          ' a Single, so these are rejected before CSng. For example, "0" or "-1" fail while "1.5"
          ' passes.
          If Double.IsNaN(lMinFinderModule) OrElse Double.IsInfinity(lMinFinderModule) OrElse lMinFinderModule <= 0 OrElse lMinFinderModule > Single.MaxValue Then
            Throw New Exception(String.Format("ファインダー検出の最小モジュールには0より大きい数値を指定してください。 指定された値 [{0}]", lMinFinderStr))
          End If
          lDecodeOptions.MinFinderModuleSize = CSng(lMinFinderModule)
        End If
        Dim lMaxSymbolsStr As String = Me.GetOptionValue(lOptionUserData, "MaxSymbols")
        If lMaxSymbolsStr IsNot Nothing Then
          Dim lMaxSymbols = Me.CheckInteger(lMaxSymbolsStr, "検出最大数には整数を指定してください。")
          Me.CheckRange(lMaxSymbols, 0, Integer.MaxValue, "検出最大数には0以上の整数を指定してください。", lMaxSymbolsStr)
          lDecodeOptions.MaxSymbols = lMaxSymbols
        End If
        Dim lSearchStringStr As String = Me.GetOptionValue(lOptionUserData, "SearchString")
        If lSearchStringStr IsNot Nothing Then
          Try
            ' The Regex is built only to validate the pattern, so a bad expression fails before
            ' any page is rendered; the pattern is kept as a string and applied per symbol later.
            Dim lDummyRegex As New Regex(lSearchStringStr)
          Catch ex As Exception
            Throw New Exception("検索文字列の正規表現が間違っています。指定された値:" & lSearchStringStr)
          End Try
          lSearchPattern = lSearchStringStr
        End If
        ' Range is optional, but if the sub-thread exists all four corners must be present as
        ' strings. Each must be 0 to 100 with start strictly below end, so StartX=10 with EndX=10
        ' is rejected while 10 and 11 pass.
        If (lOptionUserData.Exists("Range")) AndAlso (lOptionUserData.DataType("Range") = DataClass.eDataType.Thread) Then
          Dim lRangeUserData As DataClass = lOptionUserData.Thread("Range")
          Dim lStartXStr As String = Me.GetOptionValue(lRangeUserData, "StartX")
          Dim lStartYStr As String = Me.GetOptionValue(lRangeUserData, "StartY")
          Dim lEndXStr As String = Me.GetOptionValue(lRangeUserData, "EndX")
          Dim lEndYStr As String = Me.GetOptionValue(lRangeUserData, "EndY")
          If lStartXStr Is Nothing OrElse lStartYStr Is Nothing OrElse lEndXStr Is Nothing OrElse lEndYStr Is Nothing Then
            Throw New Exception("範囲指定はStartX・StartY・EndX・EndYをすべて指定してください。")
          End If
          Dim lStartX = Me.CheckInteger(lStartXStr, "範囲指定 X座標開始には整数を指定してください。")
          Dim lEndX = Me.CheckInteger(lEndXStr, "範囲指定 X座標終了には整数を指定してください。")
          Dim lStartY = Me.CheckInteger(lStartYStr, "範囲指定 Y座標開始には整数を指定してください。")
          Dim lEndY = Me.CheckInteger(lEndYStr, "範囲指定 Y座標終了には整数を指定してください。")
          Me.CheckRange(lStartX, 0, 100, "範囲指定 X座標開始には0～100の整数を指定してください。", lStartXStr)
          Me.CheckRange(lEndX, 0, 100, "範囲指定 X座標終了には0～100の整数を指定してください。", lEndXStr)
          Me.CheckRange(lStartY, 0, 100, "範囲指定 Y座標開始には0～100の整数を指定してください。", lStartYStr)
          Me.CheckRange(lEndY, 0, 100, "範囲指定 Y座標終了には0～100の整数を指定してください。", lEndYStr)
          If lStartX >= lEndX Then
            Throw New Exception("範囲指定 X座標は開始を終了より小さくしてください。 指定された値 [" & lStartXStr & "～" & lEndXStr & "]")
          End If
          If lStartY >= lEndY Then
            Throw New Exception("範囲指定 Y座標は開始を終了より小さくしてください。 指定された値 [" & lStartYStr & "～" & lEndYStr & "]")
          End If
          ' RegionPercent receives the corners in the order StartX, StartY, EndX, EndY.
          lDecodeOptions.Region = New RegionPercent(lStartX, lStartY, lEndX, lEndY)
        End If
      End If

      '--------------------------------------------------------------------
      ' PDFのページ数を取得
      '--------------------------------------------------------------------
      Dim lPdf = Me.mMacroClass.AppMacro.DataManager.GetPdf()
      Dim lDocInfo = lPdf.GetDocumentInfo(lPdfKey)
      ' Throws if the document info call reported a nonzero resultCode, before pageCount is read.
      Me.CheckModuleResult(lDocInfo)
      Dim lPageCount As Integer = 0
      ' A missing, non-numeric or zero pageCount counts as failure, so the page loop never runs
      ' over an empty document.
      If (Integer.TryParse(If(lDocInfo.Exists("pageCount"), lDocInfo.DataValue("pageCount"), String.Empty), lPageCount) = False) OrElse (lPageCount < 1) Then
        Throw New Exception("内部モジュールの結果データからPDFファイルのページ数を取得できませんでした。")
      End If

      '--------------------------------------------------------------------
      ' 結果ユーザーデータを作成
      '--------------------------------------------------------------------
      Dim lPages As New List(Of Integer)
      ' For All the list is 1 through pageCount. For a single page, page 5 of a 3-page PDF throws,
      ' while page 3 is accepted.
      If lIsAllPages = True Then
        For i As Integer = 1 To lPageCount
          lPages.Add(i)
        Next
      Else
        If lPageCount < lPageNo Then
          Throw New Exception(String.Format("指定されたページはPDFファイルのページ範囲外です。 ページ: {0}  PDFファイルのページ数: {1}", lPagesStr, lPageCount))
        Else
          lPages.Add(lPageNo)
        End If
      End If
      ' Created only after all validation and the page count have succeeded, so an argument error
      ' leaves any existing entry of that name untouched.
      Dim lResultUserData As DataClass = Me.CreateResultUserData(lResultUserDataName, lPageCount)
      Dim lPagesUserData As DataClass = lResultUserData.Thread("Pages")
      Dim lInfoUserData As DataClass = lResultUserData.Thread("Info")
      Dim lInfoPagesUserData As DataClass = lInfoUserData.Thread("Pages")
      Dim lPdfFileName As String = String.Empty
      Dim lTimedOut As Boolean = False
      Dim lElapsed As Long = 0
      Dim lSuspected As Integer = 0
      ' The temporary folder is created first because the work folder is opened inside it and the
      ' converted images are written there.
      Dim lTempPath As String = AppCommonClass.GetTempFolder("", False)
      System.IO.Directory.CreateDirectory(lTempPath)
      Using lWorkTemp As New BelvoRo.DocuWorksIO.SafeWorkFolder(lTempPath, "decodeQrPdf")
        For Each lPageNumber In lPages
          ' Pages are rendered one per call, so each loop pass handles a single image file; the
          ' page number is passed, and later looked up, as a string.
          Dim lResultData = lPdf.ConvertPageToImage(lPdfKey, CStr(lPageNumber), lWorkTemp.Path, lDpi, False, False, False)
          Me.CheckModuleResult(lResultData)
          ' The PDF file name is taken from the first conversion result that carries it as a
          ' string.
          If (String.IsNullOrEmpty(lPdfFileName) = True) AndAlso lResultData.Exists("pdfFileName") AndAlso (lResultData.DataType("pdfFileName") = BelvoRo.Data.DataClass.eDataType.Str) Then
            lPdfFileName = lResultData.DataValue("pdfFileName")
          End If
          If (lResultData.Exists("convertedImageFileNames") = False) OrElse (lResultData.DataType("convertedImageFileNames") <> BelvoRo.Data.DataClass.eDataType.Thread) Then
            Throw New Exception("内部モジュールの結果データにイメージファイル名のキーが存在しません。")
          End If
          Dim lFileNames As BelvoRo.Data.DataClass = lResultData.Thread("convertedImageFileNames")
          ' convertedImageFileNames is keyed by the page number string; a missing key means this
          ' page was not converted.
          If Not lFileNames.Exists(CStr(lPageNumber)) Then
            Throw New Exception(String.Format("ページのイメージファイルへの変換に失敗しました。 ページ: {0}", lPageNumber))
          End If
          Dim lImageFileName As String = lFileNames.DataValue(CStr(lPageNumber))
          Try
            Dim lSymbols As List(Of QrSymbol)
            Dim lDecodeResult As DecodeResult
            ' The Bitmap is disposed right after decoding, so the image file is no longer held
            ' open when the Finally block deletes it.
            Using lImage As New System.Drawing.Bitmap(lImageFileName)
              lDecodeResult = New QrDecoder().Decode(lImage, lDecodeOptions)
            End Using
            lSymbols = New List(Of QrSymbol)(lDecodeResult.Symbols)
            ' Filtering uses Regex.IsMatch, which matches anywhere in the text unless the pattern
            ' is anchored; with no pattern every symbol is kept.
            If String.IsNullOrEmpty(lSearchPattern) = False Then
              Dim lFilteredSymbols As New List(Of QrSymbol)
              For Each lSymbol In lSymbols
                If Regex.IsMatch(lSymbol.Text, lSearchPattern) Then
                  lFilteredSymbols.Add(lSymbol)
                End If
              Next
              lSymbols = lFilteredSymbols
            End If

            ' Both page threads are keyed by the page number string and receive the filtered
            ' symbols and count, while the decode result itself (time, timeout, suspected regions)
            ' still covers everything the decoder found.
            DecodeQrUserDataWriterClass.WriteSymbols(lPagesUserData.CreateThread(CStr(lPageNumber)), lSymbols, lDpi)
            DecodeQrUserDataWriterClass.WriteInfo(lInfoPagesUserData.CreateThread(CStr(lPageNumber)), lDecodeResult, lSymbols.Count, lDpi)
            ' The symbol total uses the filtered list, elapsed time and suspected regions are
            ' summed over every page, and TimedOut becomes True if any page timed out.
            lTotalCount += lSymbols.Count
            lElapsed += lDecodeResult.ElapsedMilliseconds
            lSuspected += lDecodeResult.SuspectedRegions.Count
            If lDecodeResult.TimedOut Then
              lTimedOut = True
            End If
            Me.mMacroClass.OutputMessage(String.Format("Page:{0} QR:{1} Time:{2}ms TimedOut:{3} PDFファイル識別子: {4}", lPageNumber, lSymbols.Count, lDecodeResult.ElapsedMilliseconds, lDecodeResult.TimedOut, lPdfKey))
          Finally
            Try
              If System.IO.File.Exists(lImageFileName) Then
                System.IO.File.Delete(lImageFileName)
              End If
            Catch
            End Try
          End Try
        Next
      End Using
      ' The aggregates are written under the keys that CreateResultUserData seeded; FileName stays
      ' empty if no conversion result supplied pdfFileName.
      lResultUserData.AddData(lPdfFileName, "FileName")
      lResultUserData.AddData(CStr(lTotalCount), "Count")
      lInfoUserData.AddData(CStr(lTotalCount), "Count")
      lInfoUserData.AddData(CStr(lTimedOut), "TimedOut")
      lInfoUserData.AddData(CStr(lElapsed), "ElapsedMilliseconds")
      lInfoUserData.AddData(CStr(lSuspected), "SuspectedRegionCount")

      Me.mMacroClass.OutputMessage(String.Format("QRコードを読み取りました。 PDFファイル識別子: {0}  ページ: {1}  件数: {2}", lPdfKey, lPagesStr, lTotalCount))
    Catch ex As Exception When (ex.GetType IsNot GetType(AppException))
      Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", Me.mMacroName, ex.Message))
    End Try

    ' The macro returns the total number of symbols kept after filtering, across all processed
    ' pages.
    Return CStr(lTotalCount)
  End Function

  ''' <summary>
  ''' Blank or Nothing selects Standard, and names compare case-insensitively, so "speedpriority"
  ''' returns the SpeedPriority preset; any other name throws and quotes the original text.
  ''' </summary>
  Private Function CreateDecodeOptions(ByVal aModeName As String) As DecodeOptions
    Dim lModeName As String = (If(aModeName, String.Empty)).Trim()
    If lModeName.Length = 0 Then
      lModeName = "Standard"
    End If

    If String.Equals(lModeName, "SpeedPriority", StringComparison.OrdinalIgnoreCase) Then
      Return DecodeOptions.SpeedPriority()
    ElseIf String.Equals(lModeName, "Standard", StringComparison.OrdinalIgnoreCase) Then
      Return DecodeOptions.Standard()
    ElseIf String.Equals(lModeName, "RecognitionPriority", StringComparison.OrdinalIgnoreCase) Then
      Return DecodeOptions.RecognitionPriority()
    End If

    Throw New Exception(String.Format("モードの指定が正しくありません。 指定された値 [{0}]", aModeName))
  End Function

  ''' <summary>
  ''' Blank or Nothing means SJIS. The name is upper-cased before matching, so "utf8" sets "UTF-8"
  ''' and "Shift-JIS" sets "SHIFT_JIS". The automatic spellings set Nothing, which leaves the
  ''' decoder without a forced character set.
  ''' </summary>
  Private Sub SetForcedCharacterSet(ByVal aOptions As DecodeOptions, ByVal aCharSetName As String)
    Dim lCharSetName As String = (If(aCharSetName, String.Empty)).Trim()
    If lCharSetName.Length = 0 Then
      lCharSetName = "SJIS"
    End If

    Select Case lCharSetName.ToUpper()
      Case "SJIS", "SHIFT_JIS", "SHIFT-JIS", "SHIFTJIS"
        aOptions.ForcedCharacterSet = "SHIFT_JIS"
      Case "UTF-8", "UTF8"
        aOptions.ForcedCharacterSet = "UTF-8"
      Case "自動", "自動判定", "AUTO", "AUTODETECT"
        aOptions.ForcedCharacterSet = Nothing
      Case Else
        Throw New Exception(String.Format("文字コードの指定が正しくありません。 指定された値 [{0}]", aCharSetName))
    End Select
  End Sub

  ''' <summary>
  ''' Returns Nothing for a missing option thread, an absent key, a non-string entry or a blank
  ''' value, so callers treat all four cases as "not specified".
  ''' </summary>
  Private Function GetOptionValue(ByVal aOptionData As DataClass, ByVal aKey As String) As String
    If aOptionData Is Nothing Then
      Return Nothing
    End If

    If (Not aOptionData.Exists(aKey)) OrElse (aOptionData.DataType(aKey) <> DataClass.eDataType.Str) Then
      Return Nothing
    End If

    Dim lValue As String = aOptionData.DataValue(aKey)
    If String.IsNullOrWhiteSpace(lValue) Then
      Return Nothing
    End If

    Return lValue
  End Function

  ''' <summary>
  ''' Parses with Integer.TryParse, so decimals such as "1.5", or values beyond the Integer range,
  ''' throw with the message and the original text appended.
  ''' </summary>
  Private Function CheckInteger(ByVal aStr As String, ByVal aErrorMessage As String) As Integer
    Dim lValue As Integer
    If Integer.TryParse(aStr, lValue) = False Then
      Throw New Exception(String.Format("{0} 指定された値 [{1}]", aErrorMessage, aStr))
    End If
    Return lValue
  End Function

  Private Function CheckDouble(ByVal aStr As String, ByVal aErrorMessage As String) As Double
    Dim lValue As Double
    If Double.TryParse(aStr, lValue) = False Then
      Throw New Exception(String.Format("{0} 指定された値 [{1}]", aErrorMessage, aStr))
    End If
    Return lValue
  End Function

  ''' <summary>
  ''' Both bounds are inclusive; aStr is the original text shown in the error.
  ''' </summary>
  Private Sub CheckRange(ByVal aValue As Integer, ByVal aStartValue As Integer, ByVal aEndValue As Integer, ByVal aErrorMessage As String, ByVal aStr As String)
    If (aValue < aStartValue) OrElse (aValue > aEndValue) Then
      Throw New Exception(String.Format("{0} 指定された値 [{1}]", aErrorMessage, aStr))
    End If
  End Sub

  ''' <summary>
  ''' Replaces any existing user data of this name with a fresh thread. It is seeded with FileName,
  ''' PageCount, zero counts, TimedOut False, and empty Pages threads at the top and under Info,
  ''' which Method fills in afterwards.
  ''' </summary>
  Private Function CreateResultUserData(ByVal aResultUserDataName As String, ByVal aPageCount As Integer) As DataClass
    ' ユーザーデータ作成
    With Me.mMacroClass.AppMacro.UserDataMacro.UserData
      ' Not applies to the whole comparison, so the entry is removed only when it already exists.
      If Not .Exists(aResultUserDataName) = False Then
        .RemoveData(aResultUserDataName)
      End If

      Dim lResultUserData As DataClass = .CreateThread(aResultUserDataName)
      lResultUserData.AddData("", "FileName")
      lResultUserData.AddData(CStr(aPageCount), "PageCount")
      lResultUserData.AddData("0", "Count")
      lResultUserData.CreateThread("Pages")
      Dim lInfoUserData As DataClass = lResultUserData.CreateThread("Info")
      lInfoUserData.AddData("0", "Count")
      lInfoUserData.AddData(CStr(False), "TimedOut")
      lInfoUserData.AddData("0", "ElapsedMilliseconds")
      lInfoUserData.AddData("0", "SuspectedRegionCount")
      lInfoUserData.CreateThread("Pages")

      Return lResultUserData
    End With
  End Function

  ''' <summary>
  ''' Interprets a PDF module result. A missing or non-numeric resultCode throws, zero returns
  ''' normally, a positive code throws with the message only, and a negative code throws with the
  ''' message and the ex detail on a new line.
  ''' </summary>
  Private Sub CheckModuleResult(ByVal aResultData As BelvoRo.Data.DataClass)
    Dim lResultCode As String = If(aResultData.Exists("resultCode"), aResultData.DataValue("resultCode"), String.Empty)
    Dim lResultCodeInt As Integer = 0
    If Integer.TryParse(lResultCode, lResultCodeInt) = False Then
      Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", lResultCode))
    End If
    Dim lMessage As String = If(aResultData.Exists("message"), aResultData.DataValue("message"), String.Empty)
    Dim lEx As String = If(aResultData.Exists("ex"), aResultData.DataValue("ex"), String.Empty)
    ' The module's message is normalized by replacing "フォルダー" with "フォルダ" before it is thrown.
    lMessage = lMessage.Replace("フォルダー", "フォルダ")

    If 0 < lResultCodeInt Then
      Throw New Exception(lMessage)
    ElseIf lResultCodeInt < 0 Then
      Throw New Exception(String.Format("{0}{1}{2}", lMessage, vbNewLine, lEx))
    End If
  End Sub

End Class
