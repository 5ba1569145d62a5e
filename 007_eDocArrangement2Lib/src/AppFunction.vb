' Reads text from one page of a DocuWorks document, extracts matching parts into user data, and
' opens an XDW document for later steps. Both classes take their settings from child threads of
' mCurrent. Most text settings are expanded with ParseMacro first. On success each class records
' ProcResult True under ProcName; on any caught error it records False and rethrows as an
' AppException. The OCR step gets its text either from the page's stored text or from an OCR run.
' It then applies tag or regex extraction, replaces the user data kept under ProcName, and can
' record a split mark when something matched. The open step opens the file with the chosen mode
' and binder settings and can extract its content. It then runs the child steps under
' mCurrent.Parent.
Imports System.Text.RegularExpressions
Imports BelvoRo
Imports BelvoRo.DocuWorksAPI

Public Class AppOcrClass
    Inherits AppBaseXdwFunctionClass

    ''' <summary>
    ''' Copied into mProcType by the constructor and shown in the title of wrapped error messages.
    ''' </summary>
    Private Const PROC_TYPE As String = "OCR読み取り"

    Public Sub New(vAppExec As AppExecClass,
                   vBatchKey As String,
                   vCurrent As TreeDBClass,
                   vData As AppDataManagerClass,
                   vFileList As AppFileListClass,
                   vMsg As MessageControlClass,
                   vProcLevel As Integer,
                   vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub

    ''' <summary>
    ''' The order of work is: read the text, extract with tags or regex, store the results in user
    ''' data, then add a split mark if anything matched. A run with no match still counts as a
    ''' success.
    ''' </summary>
    Public Overrides Sub Exec()
        Try

            Dim refcboOcrOpenReference As TreeDBClass = mCurrent.Thread("cboOcrOpenReference")
            Dim openReference = ParseMacro(refcboOcrOpenReference.DataValue("SelectedValue"))

            Dim refTxtOcrPage As TreeDBClass = mCurrent.Thread("txtOcrPage")
            Dim strPage = ParseMacro(refTxtOcrPage.DataValue("Text"))
            ' CheckInteger turns the page text into the page index and gets the message to use
            ' when the text is not an integer. strPage is kept for the log line at the end.
            Dim page = CheckInteger(strPage, "ページには整数を指定してください。")


            ' dw and openReference are used again when the split mark is recorded, to get the
            ' document's file name.
            Dim dw = GetDocuWorks(openReference)
            Dim p = dw.Documents(openReference).Pages(page)

            Dim refChkOcrTextExtraction As TreeDBClass = mCurrent.Thread("chkOcrTextExtraction")
            ' The If operator only evaluates the branch it picks, so ApplyOcr runs only when text
            ' extraction is not checked.
            Dim text = If(refChkOcrTextExtraction.DataValue("Checked") = "True", p.Text, ApplyOcr(p))

            Dim hit = False
            Dim refRdoOcrTag As TreeDBClass = mCurrent.Thread("rdoOcrTag")
            If refRdoOcrTag.DataValue("Checked") = "True" Then
                Dim refTxtOcrStartTag As TreeDBClass = mCurrent.Thread("txtOcrStartTag")
                Dim startTag = ParseMacro(refTxtOcrStartTag.DataValue("Text"))

                Dim refTxtOcrEndTag As TreeDBClass = mCurrent.Thread("txtOcrEndTag")
                Dim endTag = ParseMacro(refTxtOcrEndTag.DataValue("Text"))

                ' The pattern is the escaped start tag, a capture, then the escaped end tag. With
                ' an end tag the capture is lazy, so start "[" and end "]" on "a[1]b[2]" gives "1"
                ' and "2". With an empty end tag the capture is greedy and runs to the end of the
                ' text, so "a[1]b[2]" gives the single capture "1]b[2]".
                Dim tagResults = New List(Of String)

                ' タグ指定では、後方参照(Group index 1)だけを取得して結果とします
                For Each m As Match In Regex.Matches(text,
                                                     $"{Regex.Escape(startTag)}([\w\W]*{If(endTag.Length = 0, "", "?")}){Regex.Escape(endTag)}")
                    ' Empty captures such as "[]" are dropped, so they neither count as a hit nor
                    ' take a number in user data.
                    If (m.Success AndAlso 0 < m.Groups(1).Value.Length) Then tagResults.Add(m.Groups(1).Value)
                Next
                If 0 < tagResults.Count Then hit = True

                ' Stored even when the list is empty, which clears the results of an earlier run
                ' under ProcName.
                SetUserData(tagResults.ToArray)
            Else
                Dim refTxtOcrRegexp As TreeDBClass = mCurrent.Thread("txtOcrRegexp")
                Dim regexp = ParseMacro(refTxtOcrRegexp.DataValue("Text"))

                Dim refChkOcrGlobalMatch As TreeDBClass = mCurrent.Thread("chkOcrGlobalMatch")
                ' A global match stores each match under its own numbered child thread. A single
                ' match stores the groups of the first match directly under ProcName.
                If refChkOcrGlobalMatch.DataValue("Checked") = "True" Then
                    Dim regexResult = Regex.Matches(text, regexp)
                    If 0 < regexResult.Count Then hit = True

                    SetUserData(regexResult)
                Else
                    Dim regexResult = Regex.Match(text, regexp)
                    If regexResult.Success Then hit = True

                    SetUserData(regexResult)
                End If
            End If

            ' 分割マーク
            If hit Then

                Dim refChkOcrSplitMark As TreeDBClass = mCurrent.Thread("chkOcrSplitMark")
                If refChkOcrSplitMark.DataValue("Checked") = "True" Then

                    Dim refTxtOcrSplitData As TreeDBClass = mCurrent.Thread("txtOcrSplitData")
                    Dim splitData = ParseMacro(refTxtOcrSplitData.DataValue("Text"))

                    ' The split data is keyed by the document's file name, the page index and the
                    ' step name, so the split mark points to this exact page.
                    mData.AddSplitPageData(dw.Documents(openReference).FileName, page, mProcName, splitData)
                End If

            End If

            ' Logged as normal whether or not anything matched. The hit flag only decides whether
            ' a split mark is added.
            mMsg.MessageOut(FormatMessage($"Page:{strPage}"), "正常")
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)

        Catch ex As DocuWorksException
            ' DocuWorks errors are re-wrapped with their situation text as the message and the API
            ' message in DwApi.
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(ex.ErrorMessageSituation) With {.DwApi = ex.ErrorMessage}
        Catch ex As AppException
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw ex
        Catch ex As Exception
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' Any other exception is wrapped with a title naming the step type and step name.
            Throw New AppException(ex.Message) With {.TitleMessage = $"{mProcType} ({ProcName}) でエラー"}
        End Try

    End Sub

    ''' <summary>
    ''' Collects every OCR option from the settings and passes it to page.ApplyOcr, which returns
    ''' the recognized text. Most combo values are passed exactly as selected. The v9 languages are
    ''' combined into one flag value. The OCR areas come from two sources: the settings list view
    ''' and any user data stored under "{ProcName}_OcrOption".
    ''' </summary>
    Private Function ApplyOcr(page As DocuWorksPage) As String

        ' OCR読み取り言語v9
        Dim languagesV9select As XDW_OCR_MULTIPLE_LANGUAGES_V9 = 0
        ' Each checked language box adds its flag with Or. The value starts at 0, so with no box
        ' checked 0 is passed.
        Dim refChkOcrLanguagesV9Japanese As TreeDBClass = mCurrent.Thread("chkOcrLanguagesV9Japanese")
        If refChkOcrLanguagesV9Japanese.DataValue("Checked") = "True" Then languagesV9select =
            languagesV9select Or XDW_OCR_MULTIPLE_LANGUAGES_V9.XDW_OCRV9_JAPANESE
        Dim refChkOcrLanguagesV9English As TreeDBClass = mCurrent.Thread("chkOcrLanguagesV9English")
        If refChkOcrLanguagesV9English.DataValue("Checked") = "True" Then languagesV9select =
            languagesV9select Or XDW_OCR_MULTIPLE_LANGUAGES_V9.XDW_OCRV9_ENGLISH
        Dim refChkOcrLanguagesV9SimplifiedChinese As TreeDBClass = mCurrent.Thread("chkOcrLanguagesV9SimplifiedChinese")
        If refChkOcrLanguagesV9SimplifiedChinese.DataValue("Checked") = "True" Then languagesV9select =
            languagesV9select Or XDW_OCR_MULTIPLE_LANGUAGES_V9.XDW_OCRV9_SIMPLIFIED_CHINESE
        Dim refChkOcrLanguagesV9TraditionalChinese As TreeDBClass = mCurrent.Thread("chkOcrLanguagesV9TraditionalChinese")
        If refChkOcrLanguagesV9TraditionalChinese.DataValue("Checked") = "True" Then languagesV9select =
            languagesV9select Or XDW_OCR_MULTIPLE_LANGUAGES_V9.XDW_OCRV9_TRADITIONAL_CHINESE
        Dim refChkOcrLanguagesV9Thai As TreeDBClass = mCurrent.Thread("chkOcrLanguagesV9Thai")
        If refChkOcrLanguagesV9Thai.DataValue("Checked") = "True" Then languagesV9select =
            languagesV9select Or XDW_OCR_MULTIPLE_LANGUAGES_V9.XDW_OCRV9_THAI
        Dim refChkOcrLanguagesV9Korean As TreeDBClass = mCurrent.Thread("chkOcrLanguagesV9Korean")
        If refChkOcrLanguagesV9Korean.DataValue("Checked") = "True" Then languagesV9select =
            languagesV9select Or XDW_OCR_MULTIPLE_LANGUAGES_V9.XDW_OCRV9_KOREAN
        Dim refChkOcrLanguagesV9Vietnamese As TreeDBClass = mCurrent.Thread("chkOcrLanguagesV9Vietnamese")
        If refChkOcrLanguagesV9Vietnamese.DataValue("Checked") = "True" Then languagesV9select =
            languagesV9select Or XDW_OCR_MULTIPLE_LANGUAGES_V9.XDW_OCRV9_VIETNAMESE
        Dim refChkOcrLanguagesV9Indonesian As TreeDBClass = mCurrent.Thread("chkOcrLanguagesV9Indonesian")
        If refChkOcrLanguagesV9Indonesian.DataValue("Checked") = "True" Then languagesV9select =
            languagesV9select Or XDW_OCR_MULTIPLE_LANGUAGES_V9.XDW_OCRV9_INDONESIAN
        Dim refChkOcrLanguagesV9Malay As TreeDBClass = mCurrent.Thread("chkOcrLanguagesV9Malay")
        If refChkOcrLanguagesV9Malay.DataValue("Checked") = "True" Then languagesV9select =
            languagesV9select Or XDW_OCR_MULTIPLE_LANGUAGES_V9.XDW_OCRV9_MALAY
        Dim refChkOcrLanguagesV9Tagalog As TreeDBClass = mCurrent.Thread("chkOcrLanguagesV9Tagalog")
        If refChkOcrLanguagesV9Tagalog.DataValue("Checked") = "True" Then languagesV9select =
            languagesV9select Or XDW_OCR_MULTIPLE_LANGUAGES_V9.XDW_OCRV9_TAGALOG

        ' OCR読み取り言語v7
        Dim refCboOcrLanguagesV7 As TreeDBClass = mCurrent.Thread("cboOcrLanguageV7")
        ' The v7 language is a single combo selection, unlike the v9 languages, which are a set of
        ' flags.
        Dim language = refCboOcrLanguagesV7.DataValue("SelectedValue")

        Dim refCboOcrAutoDeskew As TreeDBClass = mCurrent.Thread("cboOcrAutoDeskew")
        Dim autoSkew = refCboOcrAutoDeskew.DataValue("SelectedValue")

        Dim refCboOcrNoiseReduction As TreeDBClass = mCurrent.Thread("cboOcrNoiseReduction")
        Dim noiseReduction = refCboOcrNoiseReduction.DataValue("SelectedValue")

        Dim refCboOcrForm As TreeDBClass = mCurrent.Thread("cboOcrForm")
        Dim form = refCboOcrForm.DataValue("SelectedValue")

        Dim refCboOcrColumn As TreeDBClass = mCurrent.Thread("cboOcrColumn")
        Dim column = refCboOcrColumn.DataValue("SelectedValue")

        Dim refCboOcrPriorityV9 As TreeDBClass = mCurrent.Thread("cboOcrPriorityV9")
        Dim prioritylistV9 = refCboOcrPriorityV9.DataValue("SelectedValue")

        Dim refCboOcrPriorityV7 As TreeDBClass = mCurrent.Thread("cboOcrPriorityV7")
        Dim prioritylistV7 = refCboOcrPriorityV7.DataValue("SelectedValue")

        Dim refCboOcrLanguageMixedRateV7 As TreeDBClass = mCurrent.Thread("cboOcrLanguageMixedRateV7")
        Dim mixedRateList = refCboOcrLanguageMixedRateV7.DataValue("SelectedValue")

        Dim refCboOcrEngineLevel As TreeDBClass = mCurrent.Thread("cboOcrEngineLevel")
        Dim level = refCboOcrEngineLevel.DataValue("SelectedValue")

        Dim refCboOcrInsertSpaceCharacter As TreeDBClass = mCurrent.Thread("cboOcrInsertSpaceCharacter")
        Dim spaceInsertion = refCboOcrInsertSpaceCharacter.DataValue("SelectedValue")

        Dim refCboOcrHalfSizeChar As TreeDBClass = mCurrent.Thread("cboOcrHalfSizeChar")
        Dim halfSizeChar = refCboOcrHalfSizeChar.DataValue("SelectedValue")


        ' If neither area source exists, an empty array is passed to ApplyOcr.
        Dim rList = New List(Of XDW_RECT)

        ' 一括指定の範囲一覧
        If mCurrent.ExistsOfPath("\livOcrAreaRectsList\ListViewItem\") Then
            ' Each list view item supplies one area from the X, Y, Width and Height of its
            ' SubItem. Macros are expanded in each value.
            Dim lvAreaRects = mCurrent.Thread("livOcrAreaRectsList").Thread("ListViewItem")
            Dim keys = lvAreaRects.Keys()

            For Each k In keys
                Dim s As TreeDBClass = lvAreaRects.Thread(k).Thread("SubItem")
                Dim r = New XDW_RECT
                r.Left.JA = ParseMacro(s.DataValue("X"))
                r.Top.JA = ParseMacro(s.DataValue("Y"))
                r.Width.JA = ParseMacro(s.DataValue("Width"))
                r.Height.JA = ParseMacro(s.DataValue("Height"))

                rList.Add(r)
            Next
        End If

        ' ユーザデータに存在するOCR範囲を追加する
        If mUserData.ExistsOfPath($"\{ProcName}_OcrOption\Rectangle\") Then
            ' The expected layout is "{ProcName}_OcrOption\Rectangle\{page}\{any
            ' key}\X|Y|Width|Height". These values are used as stored, without ParseMacro.
            Dim dataPageOcrOption = mUserData.Thread($"{ProcName}_OcrOption").Thread("Rectangle")
            For Each p In dataPageOcrOption.Key
                ' A page key applies when it equals the page number as text or when it is "*". For
                ' page 3, areas under both "3" and "*" are added, after any list view areas.
                If p = CStr(page.No) OrElse p = "*" Then
                    Dim pageOption = dataPageOcrOption.Thread(p)
                    For Each oRect In pageOption.Key
                        Dim oData = pageOption.Thread(oRect)

                        Dim r = New XDW_RECT

                        r.Left.JA = oData.DataValue("X")
                        r.Top.JA = oData.DataValue("Y")
                        r.Width.JA = oData.DataValue("Width")
                        r.Height.JA = oData.DataValue("Height")

                        rList.Add(r)

                        ' Each area taken from user data is logged with its coordinates so the
                        ' areas in use can be traced.
                        mMsg.MessageOut(FormatMessage($"Page:{p} ユーザーデータからOCR領域をセットしました。X:{r.Left.JA} Y:{r.Top.JA} Width:{r.Width.JA} Height:{r.Height.JA}"), "正常")

                    Next
                End If
            Next
        End If

        ' The arguments are positional, so their order must follow the ApplyOcr signature. The
        ' seventh is always False.
        Return page.ApplyOcr(noiseReduction, language, languagesV9select, spaceInsertion, form, column,
                             False, autoSkew, rList.ToArray, prioritylistV7, prioritylistV9,
                             level, mixedRateList, halfSizeChar)

    End Function

    ''' <summary>
    ''' Removes the earlier results and recreates the ProcName thread, then stores each item under a
    ''' key starting at "1". For example, tag results ["A","B"] are stored as "1"=A and "2"=B.
    ''' </summary>
    Private Sub SetUserData(results As String())
        mUserData.RemoveData(ProcName)
        Dim dataRegexResult = mUserData.CreateThread(ProcName)

        For i = 0 To results.Length - 1
            dataRegexResult.AddData(results(i), (i + 1).ToString)
        Next

    End Sub

    ''' <summary>
    ''' If the pattern has capture groups, groups 1 to n are stored under their group numbers.
    ''' Otherwise the whole match is stored as "1". For example, "(\d+)-(\d+)" on "12-34" gives
    ''' "1"=12 and "2"=34. A failed match leaves the ProcName thread empty.
    ''' </summary>
    Private Sub SetUserData(result As Match)
        mUserData.RemoveData(ProcName)
        Dim dataRegexResult = mUserData.CreateThread(ProcName)

        If result.Success Then
            If 1 < result.Groups.Count Then
                For i = 1 To result.Groups.Count - 1
                    dataRegexResult.AddData(result.Groups(i).Value, i.ToString)
                Next
            Else
                dataRegexResult.AddData(result.Groups(0).Value, 1.ToString)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each match gets a child thread "1", "2" and so on, laid out like the single-match overload.
    ''' For example, "\d+" on "a1b22" gives 1\1="1" and 2\1="22".
    ''' </summary>
    Private Sub SetUserData(results As MatchCollection)
        mUserData.RemoveData(ProcName)
        Dim dataRegexResult = mUserData.CreateThread(ProcName)

        For i = 0 To results.Count - 1
            Dim result = results(i)
            With dataRegexResult.CreateThread((i + 1).ToString)
                If 1 < result.Groups.Count Then
                    For j = 1 To result.Groups.Count - 1
                        .AddData(result.Groups(j).Value, j.ToString)
                    Next
                Else
                    .AddData(result.Groups(0).Value, 1.ToString)
                End If
            End With
        Next

    End Sub

End Class

''' <summary>
''' XDW文書オープン
''' </summary>
Public Class AppOpenXdwClass
    Inherits AppBaseXdwFunctionClass

    Private Const PROC_TYPE As String = "XDW文書オープン"

    Public Sub New(vAppExec As AppExecClass,
                   vBatchKey As String,
                   vCurrent As TreeDBClass,
                   vData As AppDataManagerClass,
                   vFileList As AppFileListClass,
                   vMsg As MessageControlClass,
                   vProcLevel As Integer,
                   vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub

    ''' <summary>
    ''' XDW文書オープン実行
    ''' </summary>
    Public Overrides Sub Exec()
        Try

            'オープンするXDW文書を指定する
            Dim refTxtOpenXdwInputFile As TreeDBClass = mCurrent.Thread("txtOpenXdwInputFile")
            ' The path of the XDW file to open, after macro expansion.
            Dim openDw = ParseMacro(refTxtOpenXdwInputFile.DataValue("Text"))

            Dim dw = CreateDocuWorks()

            ' Read-write is the default. It stays in place when the mode combo holds a value other
            ' than "ReadOnly" or "ReadWrite".
            Dim openxdwoption As New XDW_OPEN_MODE_EX(XDW_OPEN.XDW_OPEN_READ_WRITE, XDW_AUTH.XDW_AUTH_DEFAULT)

            Dim RefcboOpenXdwOpenMode As TreeDBClass = mCurrent.Thread("cboOpenXdwOpenMode")

            If RefcboOpenXdwOpenMode.DataValue("SelectedValue") = "ReadOnly" Then
                openxdwoption.Option.Value = XDW_OPEN.XDW_OPEN_READ_ONLY
            ElseIf RefcboOpenXdwOpenMode.DataValue("SelectedValue") = "ReadWrite" Then
                openxdwoption.Option.Value = XDW_OPEN.XDW_OPEN_READ_WRITE
            End If

            openxdwoption.AuthMode.Value = XDW_AUTH.XDW_AUTH_DEFAULT

            'バインダーの作成
            Dim initparam As New XDW_BINDER_INITIAL_DATA_V10(XDW_BINDER_COLOR.XDW_BINDER_COLOR_GREEN_BINDER,
                                                             XDW_SIZE.XDW_SIZE_A4,
                                                             15176234)
            ' The size and color given to the constructor are replaced by the combo selections, so
            ' those constructor arguments only matter if this assignment is removed.
            initparam.BinderSize.JA = mCurrent.Thread("cboOpenXdwOpenBinderSize").DataValue("SelectedValue")
            initparam.BinderColor.JA = mCurrent.Thread("cboOpenXdwOpenBinderColor").DataValue("SelectedValue")

            ' Opens the document using the mode, the binder settings and the Text value of the
            ' parent node.
            Dim d = dw.OpenDocument(openDw, openxdwoption, initparam, mCurrent.Parent.DataValue("Text"))

            Dim path = ""

            ' Extraction runs only when the box is checked. XDW documents extract the document
            ' file, and single-file or OLE storage types extract the original data. Any other type
            ' leaves path empty.
            If mCurrent.Thread("chkOpenXdwExtract").DataValue("Checked") = "True" Then
                Select Case d.Info.DocType.Value
                    Case XDW_DT.XDW_DT_XDW
                        path = d.ExtractDocumentFile.Path
                    Case XDW_DT.XDW_DT_ONEFILE, XDW_DT.XDW_DT_OLE_STORAGE
                        path = d.ExtractOriginalDataFile.Path
                End Select
            End If
            ' Always recorded, as an empty string when nothing was extracted, so later steps find
            ' an entry under this step name.
            mData.AddObjectByName(mProcName, path, AppDataManagerClass.enumObjectTypeByName.DwExtractWorkFolder)

            mMsg.MessageOut(FormatMessage(openDw), "正常")
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' Child steps run inside this Try after ProcResult is set to True. If a child step
            ' throws, the catch blocks below overwrite this step's result with False.
            mAppExec.ExcProc(mCurrent.Parent, mProcLevel + 1, Me)

        Catch ex As DocuWorksException
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(ex.ErrorMessageSituation) With {.DwApi = ex.ErrorMessage}
        Catch ex As AppException
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw ex
        Catch ex As Exception
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(ex.Message) With {.TitleMessage = $"{mProcType} ({ProcName}) でエラー"}
        End Try

    End Sub

End Class
