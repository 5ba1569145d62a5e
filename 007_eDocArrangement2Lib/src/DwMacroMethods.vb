' Macro methods that read DocuWorks state into the macro language. DwGet starts at the processing
' object that is currently executing and climbs its Parent chain to find the nearest enclosing
' page or annotation loop. The Info macros copy DocuWorks document, binder or page structures into
' a named user-data thread. DwBrightnessRatio renders a page to a bitmap and measures how much of
' it falls in a gray-level range. Each class reaches execution state, the data manager and user
' data through the DwMacroClass it gets at construction. DocuWorksException goes to
' DocuWorksExceptionProc and the macro returns ""; other exceptions are rethrown as AppException
' carrying the macro name.
Option Strict On
Imports System.Linq
Imports BelvoRo
Imports BelvoRo.DocuWorksAPI
Imports Txt = BelvoRo.Text

''' <summary>
''' DwGetマクロ
''' </summary>
''' <remarks></remarks>
Public Class MacroMethod_DwGet
	Inherits BaseMacroMethodClass
	''' <summary>
	''' Owner macro class; every lookup below goes through its AppMacro, so it must be set before
	''' Method runs.
	''' </summary>
	Private mMacroClass As DwMacroClass

	Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' マクロメソッド
	''' </summary>
	''' <param name="aArg">引数群 [0]:保持するプロパティ名</param>
	''' <returns>値</returns>
	''' <remarks></remarks>
	Public Overrides Function Method(aArg As List(Of String)) As String
		Dim lPropertyName As String = ""

		' Only the first argument is read, and any extra arguments are ignored.
		lPropertyName = aArg(0)
		' A name that matches no case raises AppException quoting both the macro name and the
		' unknown name, rather than returning "".
		Select Case lPropertyName
			Case "PageLoopCount" : Return GetPageLoopCount() 'ページ処理
			Case "PageCount" : Return GetPageCount() 'ページ数
			Case "PageWidth" : Return GetPageWidth() 'ページ幅
			Case "PageHeight" : Return GetPageHeight() 'ページ高さ
			Case "AnnotationLoopCount" : Return GetAnnotationLoopCount() '注釈検索処理
			Case "AnnotationSearchResultCount" : Return GetAnnotationSearchResultCount() '注釈検索結果
			Case "AnnotationKey" : Return GetAnnotationKey() '注釈キー
			Case "OpenName" : Return GetOpenName() '状態一覧の先頭のファイル名
			Case Else : Throw New AppException(String.Format("{0}マクロの引数で指定された名前が未定義です。名前=""{1}""", mMacroName, lPropertyName))
		End Select

	End Function

	''' <summary>
	''' ページ処理回数を返す
	''' </summary>
	''' <returns>ページ処理回数</returns>
	Private Function GetPageLoopCount() As String
		Dim lObj As Object

		' Walks from the running object toward the AppExecClass root, so the innermost enclosing
		' page loop wins, and "" means no page loop encloses the call. Every object between the
		' current one and the root must be an AppBaseFunctionClass, or the cast to reach Parent
		' fails.
		lObj = mMacroClass.AppMacro.AppExec.CurrentProcObject
		Do Until TypeOf (lObj) Is AppExecClass
			If TypeOf (lObj) Is AppLoopXdwPageClass Then Return CType(lObj, AppLoopXdwPageClass).LoopCount.ToString
			lObj = CType(lObj, AppBaseFunctionClass).Parent
		Loop
		Return ""
	End Function

	''' <summary>
	''' ページ数を返す
	''' </summary>
	''' <returns>ページ数</returns>
	Private Function GetPageCount() As String
		Dim lObj As Object

		' Same upward walk as GetPageLoopCount, but it returns the loop's Count, the total rather
		' than the current iteration.
		lObj = mMacroClass.AppMacro.AppExec.CurrentProcObject
		Do Until TypeOf (lObj) Is AppExecClass
			If TypeOf (lObj) Is AppLoopXdwPageClass Then Return CType(lObj, AppLoopXdwPageClass).Count.ToString
			lObj = CType(lObj, AppBaseFunctionClass).Parent
		Loop
		Return ""
	End Function

	''' <summary>
	''' ページ幅を返す
	''' </summary>
	''' <returns>ページ幅</returns>
	Private Function GetPageWidth() As String
		Dim lObj As Object

		lObj = mMacroClass.AppMacro.AppExec.CurrentProcObject
		Do Until TypeOf (lObj) Is AppExecClass
			If TypeOf (lObj) Is AppLoopXdwPageClass Then
				' A page loop with no DocuWorksPage is skipped and the climb continues, so with
				' nested loops whose inner one has no page, the outer loop's page width is
				' returned.
				If CType(lObj, AppLoopXdwPageClass).DocuWorksPage Is Nothing Then
					lObj = CType(lObj, AppBaseFunctionClass).Parent
					Continue Do
				End If
				Return CType(lObj, AppLoopXdwPageClass).DocuWorksPage.Info.Width.Ja
			End If
			lObj = CType(lObj, AppBaseFunctionClass).Parent
		Loop
		Return ""
	End Function

	''' <summary>
	''' ページ高さを返す
	''' </summary>
	''' <returns>ページ高さ</returns>
	Private Function GetPageHeight() As String
		Dim lObj As Object

		lObj = mMacroClass.AppMacro.AppExec.CurrentProcObject
		Do Until TypeOf (lObj) Is AppExecClass
			If TypeOf (lObj) Is AppLoopXdwPageClass Then
				' Same skipping rule as GetPageWidth: a page loop without a page defers to an
				' outer page loop.
				If CType(lObj, AppLoopXdwPageClass).DocuWorksPage Is Nothing Then
					lObj = CType(lObj, AppBaseFunctionClass).Parent
					Continue Do
				End If
				Return CType(lObj, AppLoopXdwPageClass).DocuWorksPage.Info.Height.Ja
			End If
			lObj = CType(lObj, AppBaseFunctionClass).Parent
		Loop
		Return ""
	End Function

	''' <summary>
	''' 連続注釈処理回数を返す
	''' </summary>
	''' <returns>連続注釈処理回数</returns>
	Private Function GetAnnotationLoopCount() As String
		Dim lObj As Object

		' Same walk as the page lookups, but it stops at the nearest AppLoopXdwAnnotationClass.
		lObj = mMacroClass.AppMacro.AppExec.CurrentProcObject
		Do Until TypeOf (lObj) Is AppExecClass
			If TypeOf (lObj) Is AppLoopXdwAnnotationClass Then Return CType(lObj, AppLoopXdwAnnotationClass).LoopCount.ToString
			lObj = CType(lObj, AppBaseFunctionClass).Parent
		Loop
		Return ""
	End Function

	''' <summary>
	''' 連続注釈検索件数を返す
	''' </summary>
	''' <returns>連続注釈検索件数</returns>
	Private Function GetAnnotationSearchResultCount() As String
		Dim lObj As Object

		lObj = mMacroClass.AppMacro.AppExec.CurrentProcObject
		Do Until TypeOf (lObj) Is AppExecClass
			' The loop's ProcName is the key into the data manager's annotation search results,
			' and the count of that collection is returned as text.
			If TypeOf (lObj) Is AppLoopXdwAnnotationClass Then Return CStr(mMacroClass.AppMacro.DataManager.GetDwAnotationSearchResultCollectionByName(CType(lObj, AppLoopXdwAnnotationClass).ProcName).Count)
			lObj = CType(lObj, AppBaseFunctionClass).Parent
		Loop
		Return ""
	End Function

	''' <summary>
	''' 連続注釈キーを返す
	''' </summary>
	''' <returns>連続注釈キー</returns>
	Private Function GetAnnotationKey() As String
		Dim lObj As Object

		lObj = mMacroClass.AppMacro.AppExec.CurrentProcObject
		Do Until TypeOf (lObj) Is AppExecClass
			' Looks up the annotation registered under the enclosing loop's ProcName and returns
			' its Key.
			If TypeOf (lObj) Is AppLoopXdwAnnotationClass Then Return mMacroClass.AppMacro.DataManager.GetDwAnotationByName(CType(lObj, AppLoopXdwAnnotationClass).ProcName).Key
			lObj = CType(lObj, AppBaseFunctionClass).Parent
		Loop
		Return ""
	End Function

	''' <summary>
	''' 状態一覧の先頭アイテムのオリジナルファイル名を返す
	''' </summary>
	''' <returns>状態一覧の先頭アイテムのオリジナルファイル名</returns>
	Private Function GetOpenName() As String
		Dim lList As List(Of String)

		' Returns "" before GetDocuWorks is touched when the data manager holds no DocuWorks
		' object.
		If mMacroClass.AppMacro.DataManager.ExistsTypeByName("", AppDataManagerClass.enumObjectTypeByName.DocuWorks) = False Then Return ""
		lList = New List(Of String)
		' Keeps only documents that have a non-null Handle and returns the last kept key in
		' enumeration order. For example, A (handle), B (no handle) and C (handle) give [A, C] and
		' return C.
		For Each lItem In mMacroClass.AppMacro.DataManager.GetDocuWorks.Documents
			Dim lDwFileName As String = lItem.Key
			Dim lDwDocument As DocuWorksDocument = lItem.Value
			If lDwDocument IsNot Nothing AndAlso lDwDocument.Handle IsNot Nothing Then lList.Add(lDwFileName)
		Next
		' With no document holding a handle, the result is "".
		If 0 < lList.Count Then Return lList(lList.Count - 1)
		Return ""
	End Function

End Class

''' <summary>
''' DwDocumentInfoマクロ
''' </summary>
''' <remarks></remarks>
Public Class MacroMethod_DwDocumentInfo
	Inherits BaseMacroMethodClass
	Private mMacroClass As DwMacroClass

	Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' マクロメソッド
	''' </summary>
	''' <param name="aArg">引数群 [0]:ファイル名 [1]:保持するデータオブジェクト名</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function Method(aArg As List(Of String)) As String
		Dim lInfo As XDW_DOCUMENT_INFO_V10
		Dim lData As DataClass
		Dim lFileName As String = ""
		Dim lDataObjMane As String = ""

		' Exactly two arguments are required: the file name, then the data-object name.
		If aArg.Count <> 2 Then Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
		lFileName = aArg(0)
		' Called outside the Try, so anything it raises is not converted by the catch blocks
		' below.
		mMacroClass.ExistsXdwOpenProc(lFileName)
		Try
			' The document is looked up by the same file-name key that ExistsXdwOpenProc was
			' given.
			lInfo = mMacroClass.AppMacro.DataManager.GetDocuWorks.Documents(lFileName).Info
			lDataObjMane = aArg(1)
			' Creates the named thread under user data; each field below is stored as its .Ja text
			' under a fixed child name that macros read back.
			lData = mMacroClass.AppMacro.UserData.CreateThread(lDataObjMane)
			With lInfo
				lData.AddData(.Pages.Ja, "Pages")
				lData.AddData(.Version.Ja, "Version")
				lData.AddData(.OriginalData.Ja, "OriginalData")
				lData.AddData(.DocType.Ja, "DocType")
				lData.AddData(.Permission.Ja, "Permission")
				lData.AddData(.ShowAnnotations.Ja, "ShowAnnotations")
				lData.AddData(.Documents.Ja, "Documents")
				lData.AddData(.BinderColor.Ja, "BinderColor")
				lData.AddData(.BinderSize.Ja, "BinderSize")
			End With

			Return ""
		Catch ex As DocuWorksException
			' The DocuWorks error is delegated to the owner class and the macro yields "".
			' Non-DocuWorks errors go to the next Catch instead.
			mMacroClass.DocuWorksExceptionProc(ex, "")
			Return ""
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
		End Try
	End Function

End Class

''' <summary>
''' DwDocumentInfoInBinderマクロ
''' </summary>
''' <remarks></remarks>
Public Class MacroMethod_DwDocumentInfoInBinder
	Inherits BaseMacroMethodClass
	Private mMacroClass As DwMacroClass

	Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' マクロメソッド
	''' </summary>
	''' <param name="aArg">引数群 [0]:ファイル名 [1]:保持するデータオブジェクト名</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function Method(aArg As List(Of String)) As String
		Dim lInfo As DocuWorksDocumentInfoInBinderCollection
		Dim lData As DataClass
		Dim lDataName As String = ""
		Dim lFileName As String = ""
		Dim lDataNo As Integer
		Dim lItemData As DataClass
		Dim lSerialPageData As DataClass
		Dim lNo As Integer

		' Same two-argument contract as DwDocumentInfo: the file name, then the data-object name.
		If aArg.Count <> 2 Then Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
		lFileName = aArg(0)
		' Runs before the Try, like in DwDocumentInfo, so its failures bypass the wrapping below.
		mMacroClass.ExistsXdwOpenProc(lFileName)
		lDataName = aArg(1)
		Try
			lInfo = mMacroClass.AppMacro.DataManager.GetDocuWorks.Documents(lFileName).InfosInBinder

			lData = mMacroClass.AppMacro.UserData.CreateThread(lDataName)
			' The binder collection is indexed from 1. Each entry becomes a child thread named by
			' its number, so three documents give "1", "2" and "3". An empty binder leaves the
			' thread with no children.
			For lDataNo = 1 To lInfo.Count
				With lInfo(lDataNo)
					lItemData = lData.CreateThread(CStr(lDataNo))
					lItemData.AddData(.Name, "DocumentName")
					lItemData.AddData(.Pages.Ja, "Pages")
					lItemData.AddData(.Version.Ja, "Version")
					lItemData.AddData(.OriginalData.Ja, "OriginalData")
					lItemData.AddData(.DocType.Ja, "DocType")
					lItemData.AddData(.Permission.Ja, "Permission")
					lItemData.AddData(.ShowAnnotations.Ja, "ShowAnnotations")
					lItemData.AddData(.Documents.Ja, "Documents")
					lItemData.AddData(.BinderColor.Ja, "BinderColor")
					lItemData.AddData(.BinderSize.Ja, "BinderSize")
					' Serial page numbers go into a "SerialPageNumber" sub-thread keyed "1".."n"
					' in collection order.
					lSerialPageData = lItemData.CreateThread("SerialPageNumber")
					For lNo = 1 To .SerialPageNos.Count
						lSerialPageData.AddData(.SerialPageNos(lNo).ToString, lNo.ToString)
					Next
					lSerialPageData = Nothing
				End With
			Next

			Return ""
		Catch ex As DocuWorksException
			mMacroClass.DocuWorksExceptionProc(ex, "")
			Return ""
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
		End Try
	End Function

End Class

''' <summary>
''' DwPageInfoマクロ
''' </summary>
''' <remarks></remarks>
Public Class MacroMethod_DwPageInfo
	Inherits BaseMacroMethodClass
	Private mMacroClass As DwMacroClass

	Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' マクロメソッド
	''' </summary>
	''' <param name="aArg">引数群 [0]:第一フォーマット名[1]:第二フォーマット名 ...</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function Method(aArg As List(Of String)) As String
		Dim lInfo As XDW_PAGE_INFO_EX
		Dim lData As DataClass

		Dim lFileName As String = ""
		Dim lPageIndex As Integer = 0
		Dim lDataObjMane As String = ""
		Dim lIndex As Integer

		Dim lDwPage As DocuWorksPage = Nothing
		' PageCommon resolves the target page into lDwPage and sets lIndex, which is used below as
		' the position of the data-object name. It runs before the count check, so it sees
		' unvalidated arguments.
		mMacroClass.PageCommon(aArg, lFileName, lPageIndex, lDwPage, lIndex, 2)
		' The comparison is lower-cased, so "#Page" and "#PAGE" match too. With #page, four
		' arguments are required; without it, two are required.
		If aArg(0).ToLower = "#page" Then
			If aArg.Count <> 4 Then Throw New AppException(String.Format("#Pageを指定した場合は{0}マクロの引数は4個指定してください。", mMacroName))
		Else
			If aArg.Count <> 2 Then Throw New AppException(String.Format("#Pageを省略した場合は{0}マクロの引数は2個指定してください。", mMacroName))
		End If
		lDataObjMane = aArg(lIndex)
		Try
			' Info is read inside the Try so DocuWorks failures reach DocuWorksExceptionProc.
			lInfo = lDwPage.Info
			lData = mMacroClass.AppMacro.UserData.CreateThread(lDataObjMane)
			With lInfo
				lData.AddData(.Width.Ja, "Width")
				lData.AddData(.Height.Ja, "Height")
				lData.AddData(.PageType.Ja, "PageType")
				lData.AddData(.HorRes.Ja, "HorRes")
				lData.AddData(.VerRes.Ja, "VerRes")
				lData.AddData(.CompressType.Ja, "CompressType")
				lData.AddData(.Annotations.Ja, "Annotations")
				lData.AddData(.Degree.Ja, "Degree")
				lData.AddData(.OrgWidth.Ja, "OrgWidth")
				lData.AddData(.OrgHeight.Ja, "OrgHeight")
				lData.AddData(.OrgHorRes.Ja, "OrgHorRes")
				lData.AddData(.OrgVerRes.Ja, "OrgVerRes")
				lData.AddData(.ImageWidth.Ja, "ImageWidth")
				lData.AddData(.ImageHeight.Ja, "ImageHeight")
			End With

			Return ""
		Catch ex As DocuWorksException
			mMacroClass.DocuWorksExceptionProc(ex, "")
			Return ""
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
		End Try
	End Function

End Class

''' <summary>
''' DwPageColorInfoマクロ
''' </summary>
''' <remarks></remarks>
Public Class MacroMethod_DwPageColorInfo
	Inherits BaseMacroMethodClass
	Private mMacroClass As DwMacroClass

	Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' マクロメソッド
	''' </summary>
	''' <param name="aArg">引数群 [0]:第一フォーマット名[1]:第二フォーマット名 ...</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function Method(aArg As List(Of String)) As String
		Dim lInfo As XDW_PAGE_COLOR_INFO
		Dim lData As DataClass

		Dim lFileName As String = ""
		Dim lPageIndex As Integer = 0
		Dim lDataObjMane As String = ""
		Dim lIndex As Integer

		Dim lDwPage As DocuWorksPage = Nothing
		' Same page resolution and argument-count rules as DwPageInfo.
		mMacroClass.PageCommon(aArg, lFileName, lPageIndex, lDwPage, lIndex, 2)
		If aArg(0).ToLower = "#page" Then
			If aArg.Count <> 4 Then Throw New AppException(String.Format("#Pageを指定した場合は{0}マクロの引数は4個指定してください。", mMacroName))
		Else
			If aArg.Count <> 2 Then Throw New AppException(String.Format("#Pageを省略した場合は{0}マクロの引数は2個指定してください。", mMacroName))
		End If
		lDataObjMane = aArg(lIndex)
		Try
			' Only Color and ImageDepth are copied from the color information.
			lInfo = lDwPage.ColorInfo
			lData = mMacroClass.AppMacro.UserData.CreateThread(lDataObjMane)
			With lInfo
				lData.AddData(.Color.Ja, "Color")
				lData.AddData(.ImageDepth.Ja, "ImageDepth")
			End With

			Return ""
		Catch ex As DocuWorksException
			mMacroClass.DocuWorksExceptionProc(ex, "")
			Return ""
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
		End Try
	End Function

End Class

''' <summary>
''' DwBrightnessRatioマクロ
''' ページ画像の輝度領域比率を算出するマクロ
''' </summary>
''' <remarks></remarks>
Public Class MacroMethod_DwBrightnessRatio
	Inherits BaseMacroMethodClass
	Private mMacroClass As DwMacroClass

	Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' マクロメソッド
	''' </summary>
	''' <param name="aArg">引数</param>
	''' <returns>輝度領域比率(0.0～1.0)を返す</returns>
	''' <remarks></remarks>
	Public Overrides Function Method(aArg As List(Of String)) As String
		Dim lFileName As String = ""
		Dim lPageIndex As Integer = 0
		Dim lDwPage As DocuWorksPage = Nothing
		Dim lIndex As Integer

		' No count check is done here. Up to five optional arguments are read positionally,
		' starting at lIndex.
		mMacroClass.PageCommon(aArg, lFileName, lPageIndex, lDwPage, lIndex, 2)

		' オプション引数のデフォルト値
		Dim lDpi As Integer = 72
		' A grid size of 0 selects the whole-image ratio, and any value from 1 selects grid-block
		' counting.
		Dim lGridSize As Integer = 0
		Dim lBlockThreshold As Double = 0.95
		Dim lMinBrightness As Integer = 230
		Dim lMaxBrightness As Integer = 255

		' 引数パース
		ParseOptionalArg(aArg, lIndex, lDpi, "DPI", 1, 2400)
		' The positions are lIndex for DPI, then grid size, block threshold, minimum and maximum
		' brightness. A missing or blank argument keeps its default, so an empty slot skips one
		' value.
		ParseOptionalArg(aArg, lIndex + 1, lGridSize, "分割数", 0, 100)
		ParseOptionalArgDouble(aArg, lIndex + 2, lBlockThreshold, "ブロック閾値", 0.0, 1.0)
		ParseOptionalArg(aArg, lIndex + 3, lMinBrightness, "最小輝度", 0, 255)
		ParseOptionalArg(aArg, lIndex + 4, lMaxBrightness, "最大輝度", 0, 255)

		' Checked only after both bounds are parsed. Equal bounds are allowed and count a single
		' gray level.
		If lMinBrightness > lMaxBrightness Then
			Throw New AppException(String.Format("{0}マクロの最小輝度は最大輝度以下で指定してください。 最小輝度={1} 最大輝度={2}", mMacroName, lMinBrightness, lMaxBrightness))
		End If

		Try
			' 画像変換処理
			Dim lRatio As Double = CalculateBrightnessRatio(lDwPage, lDpi, lGridSize, lBlockThreshold, lMinBrightness, lMaxBrightness)
			' "F4" rounds to four decimals, so 0.87654 becomes "0.8765". The decimal separator
			' follows the current culture.
			Return lRatio.ToString("F4")
		Catch ex As DocuWorksException
			mMacroClass.DocuWorksExceptionProc(ex, "")
			Return ""
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
		End Try
	End Function

	''' <summary>
	''' オプション引数のパースヘルパー（整数）
	''' </summary>
	Private Sub ParseOptionalArg(aArg As List(Of String), aIndex As Integer, ByRef aValue As Integer, aName As String, aMin As Integer, aMax As Integer)
		' Past the end or blank leaves the caller's default untouched. Bounds are inclusive, so a
		' DPI of 2400 passes and 3000 raises an error.
		If aIndex >= aArg.Count Then Return
		If String.IsNullOrEmpty(aArg(aIndex).Trim()) Then Return
		If Not Integer.TryParse(aArg(aIndex).Trim(), aValue) Then
			Throw New AppException(String.Format("{0}マクロの{1}は数字を指定してください。", mMacroName, aName))
		End If
		If aValue < aMin OrElse aValue > aMax Then
			Throw New AppException(String.Format("{0}マクロの{1}は{2}～{3}の範囲で指定してください。 {1}={4}", mMacroName, aName, aMin, aMax, aValue))
		End If
	End Sub

	''' <summary>
	''' オプション引数のパースヘルパー（実数）
	''' </summary>
	Private Sub ParseOptionalArgDouble(aArg As List(Of String), aIndex As Integer, ByRef aValue As Double, aName As String, aMin As Double, aMax As Double)
		If aIndex >= aArg.Count Then Return
		If String.IsNullOrEmpty(aArg(aIndex).Trim()) Then Return
		' Double.TryParse reads the text with the current culture's number format. The range check
		' keeps the threshold within 0.0 to 1.0 inclusive.
		If Not Double.TryParse(aArg(aIndex).Trim(), aValue) Then
			Throw New AppException(String.Format("{0}マクロの{1}は数値を指定してください。", mMacroName, aName))
		End If
		If aValue < aMin OrElse aValue > aMax Then
			Throw New AppException(String.Format("{0}マクロの{1}は{2}～{3}の範囲で指定してください。 {1}={4}", mMacroName, aName, aMin, aMax, aValue))
		End If
	End Sub

	''' <summary>
	''' ページ画像の輝度領域比率を算出
	''' </summary>
	Private Function CalculateBrightnessRatio(aDwPage As DocuWorksPage, aDpi As Integer, aGridSize As Integer, aBlockThreshold As Double, aMinBrightness As Integer, aMaxBrightness As Integer) As Double
		' Renders the page as RGB at the requested DPI. The Using block disposes the bitmap after
		' the ratio is computed.
		Dim lOption As New XDW_IMAGE_OPTION()
		lOption.Dpi.Value = aDpi
		lOption.Color.Value = XDW_IMAGE_COLOR.RGB

		Using lBitmap As System.Drawing.Bitmap = aDwPage.ConvertToBitmap(lOption)
			Dim lWidth As Integer = lBitmap.Width
			Dim lHeight As Integer = lBitmap.Height

			' A zero-area image returns 0.0 before any division. The product is taken in Long so
			' large dimensions cannot overflow.
			If CLng(lWidth) * CLng(lHeight) = 0 Then Return 0.0

			' ロックしてピクセルデータを一括取得
			Dim lRect As New System.Drawing.Rectangle(0, 0, lWidth, lHeight)
			' Locked in the bitmap's own format. Pixels are read below as blue, green and red at
			' byte offsets 0, 1 and 2.
			Dim lBmpData As System.Drawing.Imaging.BitmapData = lBitmap.LockBits(lRect, System.Drawing.Imaging.ImageLockMode.[ReadOnly], lBitmap.PixelFormat)
			Try
				Dim lStride As Integer = lBmpData.Stride
				Dim lBytesPerPixel As Integer
				Select Case lBitmap.PixelFormat
					Case System.Drawing.Imaging.PixelFormat.Format24bppRgb
						lBytesPerPixel = 3
					Case System.Drawing.Imaging.PixelFormat.Format32bppRgb, System.Drawing.Imaging.PixelFormat.Format32bppArgb
						lBytesPerPixel = 4
					Case Else
						lBytesPerPixel = 3
				End Select

				' The row stride can include padding beyond width times bytes per pixel (a
				' 101-pixel 24bpp row is 303 bytes but padded to 304). Row starts therefore use
				' the stride, and the copy covers the full padded height.
				Dim lByteCount As Integer = Math.Abs(lStride) * lHeight
				Dim lPixelData(lByteCount - 1) As Byte
				System.Runtime.InteropServices.Marshal.Copy(lBmpData.Scan0, lPixelData, 0, lByteCount)

				' Both branches work on the copied array, so unlocking in Finally cannot affect
				' the result.
				If aGridSize <= 0 Then
					' =0: 画像全体の輝度領域比率
					Return CalculateWholeRatio(lPixelData, lWidth, lHeight, lStride, lBytesPerPixel, aMinBrightness, aMaxBrightness)
				Else
					' >=1: グリッド分割判定
					Return CalculateGridRatio(lPixelData, lWidth, lHeight, lStride, lBytesPerPixel, aGridSize, aBlockThreshold, aMinBrightness, aMaxBrightness)
				End If
			Finally
				' Runs even if a ratio calculation throws, releasing the lock before Using
				' disposes the bitmap.
				lBitmap.UnlockBits(lBmpData)
			End Try
		End Using
	End Function

	''' <summary>
	''' 画像全体の輝度領域比率を算出
	''' </summary>
	Private Function CalculateWholeRatio(aPixelData() As Byte, aWidth As Integer, aHeight As Integer, aStride As Integer, aBytesPerPixel As Integer, aMinBrightness As Integer, aMaxBrightness As Integer) As Double
		' The denominator is every pixel, width times height, which is nonzero because the caller
		' rejects zero-area images.
		Dim lTotalPixels As Long = CLng(aWidth) * CLng(aHeight)
		Dim lBrightCount As Long = 0
		Dim lAbsStride As Integer = Math.Abs(aStride)

		For lY As Integer = 0 To aHeight - 1
			Dim lRowStart As Integer = lY * lAbsStride
			For lX As Integer = 0 To aWidth - 1
				Dim lOffset As Integer = lRowStart + lX * aBytesPerPixel
				Dim lB As Integer = aPixelData(lOffset)
				Dim lG As Integer = aPixelData(lOffset + 1)
				Dim lR As Integer = aPixelData(lOffset + 2)
				' Weighted gray rounded by CInt: R=G=B=240 gives 240, which counts under the
				' default 230 to 255 range. Pure yellow gives about 225.93, rounds to 226 and does
				' not count.
				Dim lGray As Integer = CInt(0.299 * CDbl(lR) + 0.587 * CDbl(lG) + 0.114 * CDbl(lB))

				If lGray >= aMinBrightness AndAlso lGray <= aMaxBrightness Then
					lBrightCount += 1
				End If
			Next
		Next

		' For example, 7,500 counted pixels out of 10,000 give 0.75.
		Return CDbl(lBrightCount) / CDbl(lTotalPixels)
	End Function

	''' <summary>
	''' グリッド分割判定による輝度領域比率を算出
	''' </summary>
	Private Function CalculateGridRatio(aPixelData() As Byte, aWidth As Integer, aHeight As Integer, aStride As Integer, aBytesPerPixel As Integer, aGridSize As Integer, aBlockThreshold As Double, aMinBrightness As Integer, aMaxBrightness As Integer) As Double
		Dim lAbsStride As Integer = Math.Abs(aStride)
		' Every one of the grid-squared blocks is in the denominator, including blocks too small
		' to hold pixels.
		Dim lTotalBlocks As Integer = aGridSize * aGridSize
		Dim lBrightBlocks As Integer = 0

		For lGridY As Integer = 0 To aGridSize - 1
			For lGridX As Integer = 0 To aGridSize - 1
				' グリッドブロックの画素範囲を計算
				Dim lStartX As Integer = lGridX * aWidth \ aGridSize
				Dim lEndX As Integer = (lGridX + 1) * aWidth \ aGridSize - 1
				Dim lStartY As Integer = lGridY * aHeight \ aGridSize
				Dim lEndY As Integer = (lGridY + 1) * aHeight \ aGridSize - 1

				' ブロック内の輝度領域比率を計算
				Dim lBlockTotal As Long = 0
				Dim lBlockBright As Long = 0

				For lY As Integer = lStartY To lEndY
					Dim lRowStart As Integer = lY * lAbsStride
					For lX As Integer = lStartX To lEndX
						Dim lOffset As Integer = lRowStart + lX * aBytesPerPixel
						Dim lB As Integer = aPixelData(lOffset)
						Dim lG As Integer = aPixelData(lOffset + 1)
						Dim lR As Integer = aPixelData(lOffset + 2)
						Dim lGray As Integer = CInt(0.299 * CDbl(lR) + 0.587 * CDbl(lG) + 0.114 * CDbl(lB))

						If lGray >= aMinBrightness AndAlso lGray <= aMaxBrightness Then
							lBlockBright += 1
						End If
						lBlockTotal += 1
					Next
				Next

				' ブロックの輝度領域比率がブロック閾値以上なら白ブロック
				If lBlockTotal > 0 AndAlso CDbl(lBlockBright) / CDbl(lBlockTotal) >= aBlockThreshold Then
					lBrightBlocks += 1
				End If
			Next
		Next

		' The fraction of blocks at or above the threshold. With grid 4, 12 bright blocks out of
		' 16 give 0.75.
		Return CDbl(lBrightBlocks) / CDbl(lTotalBlocks)
	End Function

End Class
