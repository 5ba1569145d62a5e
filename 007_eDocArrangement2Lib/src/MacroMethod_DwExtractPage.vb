' Copies one page of a DocuWorks document into another XDW file and returns that file's path. The
' page is first written to a temporary XDW in a work folder. Depending on the existing-file mode,
' it is then merged into the existing output, or prepared and copied to the output path, possibly
' under a numbered name. A shared lambda copies the source document's non-summary attributes onto
' whichever document receives the page. Arguments are validated before the page is resolved
' through DwMacroClass.PageCommon.
Imports System.IO
Imports BelvoRo
Imports BelvoRo.DocuWorks
Imports BelvoRo.DocuWorksIO

''' <summary>
''' 指定されたページを抽出したXDW文書を作成します。
''' </summary>
Public Class MacroMethod_DwExtractPage
	Inherits BaseMacroMethodClass

	Private mMacroClass As DwMacroClass

	''' <summary>
	''' インスタンスの生成
	''' </summary>
	''' <param name="aMacroClass">マクロクラス</param>
	''' <param name="aMacroName">マクロクラスに登録されたマクロ名</param>
	Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' マクロメソッド
	''' </summary>
	''' <param name="aArg">引数</param>
	''' <returns>関数結果</returns>
	Public Overrides Function Method(aArg As List(Of String)) As String
		Dim lOutFileName As String
		Dim lDocX As String = ""
		Dim lPageX As Integer = 0
		Dim lSourcePage As DocuWorksPage = Nothing
		Dim lDocumentX As Integer
		Dim lOutputDocumentFileName As String = ""
		Dim lBehaviorWhenFileExists As String = ""
		Dim lCopyAttributes As String = ""
		Dim lTargetDocumentFiles As New Dictionary(Of String, Integer)

		'引数の数をチェック
		If aArg(0).ToLower = "#page" Then
			If aArg.Count < 4 OrElse aArg.Count > 6 Then
				Throw New AppException($"#Pageを指定した場合は{mMacroName}マクロの引数は4～6個指定してください。")
			End If
			lTargetDocumentFiles("outputDocumentFileName") = 3
			lTargetDocumentFiles("behaviorWhenFileExists") = 4
			lTargetDocumentFiles("copyAttributes") = 5
		Else
			If aArg.Count < 2 OrElse aArg.Count > 4 Then
				Throw New AppException($"#Pageを省略した場合は{mMacroName}マクロの引数は2～4個指定してください。")
			End If
			lTargetDocumentFiles("outputDocumentFileName") = 1
			lTargetDocumentFiles("behaviorWhenFileExists") = 2
			lTargetDocumentFiles("copyAttributes") = 3
		End If

		lOutputDocumentFileName = aArg(lTargetDocumentFiles("outputDocumentFileName"))
		' Optional trailing arguments default to "MergeBottom" and "CopyAttribute". For example, a
		' 2-argument call without "#page" uses both defaults.
		lBehaviorWhenFileExists = If(lTargetDocumentFiles("behaviorWhenFileExists") < aArg.Count, aArg(lTargetDocumentFiles("behaviorWhenFileExists")), "MergeBottom")
		lCopyAttributes = If(lTargetDocumentFiles("copyAttributes") < aArg.Count, aArg(lTargetDocumentFiles("copyAttributes")), "CopyAttribute")

		' Both option values are compared without regard to case, here and in every later test.
		Select Case lBehaviorWhenFileExists.ToLower
			Case "mergebottom", "mergetop", "seqno", "overwrite"
			Case Else
				Throw New AppException($"{mMacroName}マクロの引数の「出力ファイル既存時の挙動」に使用できない値が指定されています。 {lBehaviorWhenFileExists}")
		End Select

		Select Case lCopyAttributes.ToLower
			Case "copyattribute", "nothing"
			Case Else
				Throw New AppException($"{mMacroName}マクロの引数の「属性のコピー」に使用できない値が指定されています。 {lCopyAttributes}")
		End Select

		' Runs after option validation, so a bad option fails before any page is looked up.
		mMacroClass.PageCommon(aArg, lDocX, lPageX, lSourcePage, lDocumentX, 2)

		Try
			Using lWorkFolder As New SafeWorkFolder(DocuWorks.WorkFolder, "extractPage")

				' The temporary file is named after the page index, so page 3 becomes 3.xdw inside
				' the work folder.
				Dim lOutputDocumentFileNameTemp As String = $"{lWorkFolder.Path}\{lPageX}.xdw"
				Dim mergeTask = False
				lSourcePage.ToDocumentFile(lOutputDocumentFileNameTemp)

				' Copies attributes onto a target document only in "copyattribute" mode; with
				' "nothing" it does nothing.
				Dim lSetAttribute As Action(Of DocuWorksDocument) =
					Sub(targetDocument As DocuWorksDocument)

						'属性のコピーがある場合
						If lCopyAttributes.ToLower = "copyattribute" Then
							Dim lSourceDocumentAttribute As DocuWorksDocumentAttribute = lSourcePage.ParentPages.ParentDocument.Attributes

							For Each key As String In lSourceDocumentAttribute.Keys
								Dim sourceAttribute As DocuWorksDocumentAttribute.Element = lSourceDocumentAttribute(key)
								'予約済み以外の属性をセット可能
								If Not lSourceDocumentAttribute.IsSummaryPropertyName(sourceAttribute.Name) Then
									targetDocument.Attributes(sourceAttribute.Name) = sourceAttribute
								End If
							Next

						End If
					End Sub

				Select Case lBehaviorWhenFileExists.ToLower
					Case "mergebottom", "mergetop"
						' Merge modes need an existing output file. When it is absent, the mode
						' falls back to Overwrite so that the temporary file is copied as a new
						' file.
						If File.Exists(lOutputDocumentFileName) Then
							' すでに存在する場合、一度開く
							Using lExistTargetDocument As New DocuWorksDocument(lOutputDocumentFileName, Nothing, Nothing)
								If lBehaviorWhenFileExists.ToLower() = "mergetop" Then
									' Insert at 1 puts the page first for MergeTop, and Add
									' appends it for MergeBottom.
									lExistTargetDocument.Pages.Insert(1, lOutputDocumentFileNameTemp)
								Else
									lExistTargetDocument.Pages.Add(lOutputDocumentFileNameTemp)
								End If
								'開いた方にページ属性等もコピーセットする
								lSetAttribute(lExistTargetDocument)
								' Save returns a retry count; a positive count is only reported
								' and is not treated as a failure.
								Dim lRetryCount = lExistTargetDocument.Save()
								If 0 < lRetryCount Then
									mMacroClass.OutputMessage($"XDW文書の保存でリトライが発生しました。 {lRetryCount}回リトライ")
								End If
							End Using
						Else
							lBehaviorWhenFileExists = "Overwrite"
						End If
					Case "seqno"
						Dim lDir As String = Path.GetDirectoryName(lOutputDocumentFileName)
						Dim lFileNameBase As String = Path.GetFileNameWithoutExtension(lOutputDocumentFileName)
						Dim lExt As String = Path.GetExtension(lOutputDocumentFileName)
						Dim lSeqFileName As String = ""
						' GetDirectoryName gives an empty string for a bare file name, and then
						' the base stays without a folder.
						If 0 < lDir.Length Then
							lFileNameBase = $"{lDir}\{lFileNameBase}"
						End If
						Dim k As Integer = 0
						' Tries the name itself, then base_0001, base_0002 and so on. If out.xdw
						' and out_0001.xdw exist, out_0002.xdw is chosen.
						Do
							lSeqFileName = If(0 < k, $"{lFileNameBase}_{k:D4}{lExt}", lOutputDocumentFileName)
							If Not File.Exists(lSeqFileName) Then
								Exit Do
							End If
							k += 1
						Loop
						lOutputDocumentFileName = lSeqFileName
						lBehaviorWhenFileExists = "Overwrite"
					Case "overwrite"
						' Only the explicit Overwrite mode lets File.Copy replace an existing
						' file. The fallback and numbered paths copy with overwrite off.
						mergeTask = True
				End Select

				If lBehaviorWhenFileExists.ToLower = "overwrite" Then
					'新規ページの属性設定と既存ページ属性クリア
					Using lNewPageDocment As New DocuWorksDocument(lOutputDocumentFileNameTemp, Nothing, Nothing)
						lNewPageDocment.Attributes.Clear()
						'新規ページにページ属性等もコピーセットする
						lSetAttribute(lNewPageDocment)
						Dim lRetryCount = lNewPageDocment.Save()
						If 0 < lRetryCount Then
							mMacroClass.OutputMessage($"XDW文書の保存でリトライが発生しました。 {lRetryCount}回リトライ")
						End If
					End Using


					Dim lDestDir As String = Path.GetDirectoryName(lOutputDocumentFileName)
					' An output path with no folder part skips folder creation.
					If Not String.IsNullOrEmpty(lDestDir) Then
						Try
							Directory.CreateDirectory(lDestDir)
						Catch
							Throw New AppException($"{mMacroName}マクロに指定された出力ファイルのフォルダー作成に失敗しました。 {lDestDir}")
						End Try
					End If

					' ファイルのコピーリトライ
					If Not CommonLibClass.Retry(
							Function()
								' Any copy exception makes this attempt return False. If Retry
								' reports that no attempt succeeded, an AppException naming the
								' output file is thrown.
								Try
									' コピー
									File.Copy(lOutputDocumentFileNameTemp, lOutputDocumentFileName, mergeTask)
								Catch
									'失敗
									Return False
								End Try
								' 成功
								Return True
							End Function) Then
						Throw New AppException($"{mMacroName}マクロに指定されたファイルのコピーリトライに失敗しました。 {lOutputDocumentFileName}")
					End If
				End If

			End Using
			' Returns the final path, which in seqno mode can differ from the argument, or ""
			' after a handled DocuWorks error.
			lOutFileName = lOutputDocumentFileName
		Catch ex As DocuWorksException
			mMacroClass.DocuWorksExceptionProc(ex, "")
			lOutFileName = ""
		Catch ex As Exception
			Throw New AppException($"{mMacroName}マクロでエラーが発生しました。 {ex.Message}")
		End Try

		Return lOutFileName
	End Function

End Class
