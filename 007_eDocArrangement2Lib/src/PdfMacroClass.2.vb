' Three macro methods wrap the PDF module returned by the data manager: opening a file under a
' newly generated key, closing a file by key, and extracting page text into user data. Each one
' calls the module, parses "resultCode" from the returned data and continues only when it is 0.
' Any other code becomes an exception built from "message", with "ex" appended for negative codes.
' The open macro stores its key in PdfMacroClass.PdfKey, which close and extract use when they are
' given no key. Open and extract wrap failures in an AppException that names the macro, while
' close discards every failure.
Option Explicit On
Option Strict On

Imports BelvoRo.Data
Imports BelvoRo.Pdf

Public Class MacroMethod_PdfOpen
    Inherits BaseMacroMethodClass

    Private mMacroClass As PdfMacroClass

    Public Sub New(aMacroClass As PdfMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        If aArg.Count <> 0 AndAlso aArg.Count <> 1 Then
            Throw New AppException($"{mMacroName}マクロの引数は1個指定してください。")
        End If

        ' Holds the returned key; it stays empty unless the free-key search below assigns it.
        Dim resultCode As Integer = 0
        Dim key As String = String.Empty
        Try
            Dim pdfFileName As String = aArg(0)

            Dim pdf As BelvoRo.Pdf.Object = mMacroClass.AppMacro.DataManager.GetPdf
            Dim retData As New BelvoRo.Data.DataClass
            ' The current info list is fetched first so the new key can avoid every key already
            ' present under "pdfInfos".
            retData = pdf.GetPdfInfos()
            ' A missing resultCode becomes an empty string, which fails TryParse and is reported
            ' as a retrieval failure rather than passing as success.
            Dim sResultCode As String = If(retData.Exists("resultCode"), retData.DataValue("resultCode"), String.Empty)
            If Not Integer.TryParse(sResultCode, resultCode) Then
                Throw New Exception($"内部モジュールの結果コードの取得に失敗しました。 {sResultCode}")
            End If

            Dim sMessage As String = If(retData.Exists("message"), retData.DataValue("message"), String.Empty)
            Dim sEx As String = If(retData.Exists("ex"), retData.DataValue("ex"), String.Empty)
            ' Only a code of exactly 0 lets execution reach the key generation.
            If 0 < resultCode Then
                'データ不足は警告とし例外をスロー
                Throw New Exception(sMessage)

            ElseIf resultCode < 0 Then
                'エラー発生時例外をスロー
                Throw New Exception($"{sMessage}{vbNewLine}{sEx}")
            End If
            If Not retData.Exists("pdfInfos") OrElse retData.DataType("pdfInfos") <> BelvoRo.Data.DataClass.eDataType.Thread Then
                Throw New Exception("PDFファイル情報のキーが見つかりません。")
            End If
            Dim aInfoData As BelvoRo.Data.DataClass = retData.Thread("pdfInfos")
            ' The existing keys are copied into a dictionary so each candidate in the search below
            ' is a constant-time lookup.
            Dim aNameList As New Dictionary(Of String, Boolean)
            For Each nText As String In aInfoData.Key
                aNameList(nText) = True
            Next
            ' Picks the smallest non-negative integer not already used as a key. For example,
            ' existing keys "0", "1" and "3" give "2", and an empty list gives "0". Non-numeric
            ' keys never block a candidate.
            For ii As Integer = 0 To Integer.MaxValue - 1
                Dim aNewName As String = ii.ToString
                If Not aNameList.ContainsKey(aNewName) Then
                    key = aNewName
                    Exit For
                End If
            Next
            ' The key stays empty only if every candidate from 0 to Integer.MaxValue - 1 was
            ' already taken.
            If String.IsNullOrWhiteSpace(key) = True Then
                Throw New Exception("PDFファイル情報のキー生成に失敗しました。")
            End If

            retData = pdf.Open(key, pdfFileName)
            sResultCode = If(retData.Exists("resultCode"), retData.DataValue("resultCode"), String.Empty)
            If Not Integer.TryParse(sResultCode, resultCode) Then
                Throw New Exception($"内部モジュールの結果コードの取得に失敗しました。 {sResultCode}")
            End If
            sMessage = If(retData.Exists("message"), retData.DataValue("message"), String.Empty)
            sEx = If(retData.Exists("ex"), retData.DataValue("ex"), String.Empty)
            ' The long-vowel spelling in the module's message is shortened before the text reaches
            ' the user.
            sMessage = sMessage.Replace("フォルダー", "フォルダ")
            If 0 < resultCode Then
                'データ不足は警告とし例外をスロー
                Throw New Exception(sMessage)

            ElseIf resultCode < 0 Then
                'エラー発生時例外をスロー
                Throw New Exception($"{sMessage}{vbNewLine}{sEx}")
            End If
            mMacroClass.OutputMessage($"PDFファイルをオープンしました。 キー: {key}")
            ' Later close and extract calls made without a key fall back to this value.
            mMacroClass.PdfKey = key
            mMacroClass.AppMacro.DataManager.AddStringByName(mMacroClass.AppMacro.GetProcName, key, AppDataManagerClass.enumObjectTypeByName.PdfOpenKey)

        Catch ex As Exception When Not ex.GetType Is GetType(AppException)
            ' The filter checks the exact type, so an AppException passes through unchanged. Any
            ' other exception, including a failed aArg(0) lookup, is rewrapped with the macro name
            ' prefixed.
            Throw New AppException($"{mMacroName}マクロでエラーが発生しました。{ex.Message}")

        End Try

        ' On success this is the generated key, so the macro result can identify the opened file.
        Return key
    End Function

End Class

Public Class MacroMethod_PdfClose
    Inherits BaseMacroMethodClass

    Private mMacroClass As PdfMacroClass

    Public Sub New(aMacroClass As PdfMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Zero arguments are valid here because the key then defaults to PdfKey.
        If aArg.Count <> 0 AndAlso aArg.Count <> 1 Then
            Throw New AppException($"{mMacroName}マクロの引数は1個指定してください。")
        End If

        Dim resultCode As Integer = 0
        Try
            ' No argument, or a blank or whitespace one, falls back to the key of the last
            ' successful open.
            Dim key As String = If(aArg.Count = 0 OrElse String.IsNullOrWhiteSpace(aArg(0)), mMacroClass.PdfKey, aArg(0))

            Dim pdf As BelvoRo.Pdf.Object = mMacroClass.AppMacro.DataManager.GetPdf
            Dim retData As New BelvoRo.Data.DataClass
            retData = pdf.Close(key, True)
            Dim sResultCode As String = If(retData.Exists("resultCode"), retData.DataValue("resultCode"), String.Empty)
            If Not Integer.TryParse(sResultCode, resultCode) Then
                Throw New Exception($"内部モジュールの結果コードの取得に失敗しました。 {sResultCode}")
            End If

            Dim sMessage As String = If(retData.Exists("message"), retData.DataValue("message"), String.Empty)
            Dim sEx As String = If(retData.Exists("ex"), retData.DataValue("ex"), String.Empty)
            sMessage = sMessage.Replace("フォルダー", "フォルダ")
            ' These throws only skip the success message below, because the catch discards them.
            If 0 < resultCode Then
                'データ不足は警告とし例外をスロー
                Throw New Exception(sMessage)

            ElseIf resultCode < 0 Then
                'エラー発生時例外をスロー
                Throw New Exception($"{sMessage}{vbNewLine}{sEx}")
            End If
            ' Reached only when the module returns code 0.
            mMacroClass.OutputMessage($"PDFファイルをクローズしました。 キー: {key}")

        Catch ex As Exception
            'NOP 失敗しても処理を継続

        End Try

        ' The result is always empty, so the caller cannot tell a failed close from a successful
        ' one.
        Return String.Empty
    End Function

End Class


Public Class MacroMethod_PdfExtractText
    Inherits BaseMacroMethodClass

    Private mMacroClass As PdfMacroClass

    Public Sub New(aMacroClass As PdfMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        ' The arguments are copied so that inserting placeholders does not change the caller's
        ' list.
        Dim arguments As New List(Of String)
        arguments.AddRange(aArg)
        ' Two layouts are accepted. The first is "#Key", key, page, text key and an optional
        ' page-info name, which is 4 to 5 items. The second omits the first two and has 2 to 3
        ' items.
        If arguments.Count > 0 AndAlso arguments(0) = "#Key" Then
            If arguments.Count < 4 OrElse arguments.Count > 5 Then
                Throw New AppException($"#Keyを指定した場合は{mMacroName}マクロの引数は4～5個指定してください。")
            End If
        Else
            If 2 <= arguments.Count AndAlso arguments.Count <= 3 Then
                ' Two empty placeholders shift the short layout into the long one, so indices 2 to
                ' 4 mean the same in both. For example, ("1", "T") becomes ("", "", "1", "T").
                arguments.InsertRange(0, New String() {"", ""})
            Else
                Throw New AppException($"#Keyを省略した場合は{mMacroName}マクロの引数は2～3個指定してください。")
            End If
        End If

        Dim resultCode As Integer = 0
        Try
            ' The key is read from the arguments only in the "#Key" layout; otherwise the last
            ' opened key is used.
            Dim key As String = If(arguments(0) = "#Key", arguments(1), mMacroClass.PdfKey)
            ' The page value is passed to the module as a string without any validation here.
            Dim pageNo As String = arguments(2)
            Dim textKey As String = arguments(3)
            Dim pdfPageInfoKeyName As String = If(arguments.Count > 4, arguments(4), String.Empty)

            Dim saveLoad As New DataSaveLoadClass
            Dim xmlSaveLoad As New DataSaveLoadClass
            Dim romPageInfoData As BelvoRo.Data.DataClass = Nothing
            ' Page info is optional, but a name that is given must refer to an existing thread in
            ' user data, or an exception is raised.
            If Not String.IsNullOrWhiteSpace(pdfPageInfoKeyName) Then
                Dim userData As DataClass = mMacroClass.AppMacro.UserDataMacro.UserData
                If userData.Exists(pdfPageInfoKeyName) AndAlso userData.DataType(pdfPageInfoKeyName) = DataClass.eDataType.Thread Then
                    romPageInfoData = New BelvoRo.Data.DataClass
                    ' The whole user data is serialized and reloaded to turn it into the
                    ' BelvoRo data type the PDF module expects.
                    xmlSaveLoad.LoadString(romPageInfoData, saveLoad.GetSaveString(userData), "")
                    romPageInfoData = romPageInfoData.Thread(pdfPageInfoKeyName)
                    ' A "Page" sub-thread is passed when it exists; otherwise the named thread
                    ' itself is used.
                    If romPageInfoData.Exists("Page") AndAlso romPageInfoData.DataType("Page") = BelvoRo.Data.DataClass.eDataType.Thread Then
                        romPageInfoData = romPageInfoData.Thread("Page")
                    End If
                Else
                    Throw New Exception($"ユーザーデータに指定されたキーが存在しません。 {pdfPageInfoKeyName}")
                End If
            End If

            Dim pdf As BelvoRo.Pdf.Object = mMacroClass.AppMacro.DataManager.GetPdf
            Dim retData As New BelvoRo.Data.DataClass
            ' romPageInfoData is Nothing when no page-info name was given.
            retData = pdf.ExtractText(key, pageNo, romPageInfoData)
            Dim sResultCode As String = If(retData.Exists("resultCode"), retData.DataValue("resultCode"), String.Empty)
            If Not Integer.TryParse(sResultCode, resultCode) Then
                Throw New Exception($"内部モジュールの結果コードの取得に失敗しました。 {sResultCode}")
            End If

            Dim sMessage As String = If(retData.Exists("message"), retData.DataValue("message"), String.Empty)
            Dim sEx As String = If(retData.Exists("ex"), retData.DataValue("ex"), String.Empty)
            sMessage = sMessage.Replace("フォルダー", "フォルダ")
            If 0 < resultCode Then
                'データ不足は警告とし例外をスロー
                Throw New Exception(sMessage)

            ElseIf resultCode < 0 Then
                'エラー発生時例外をスロー
                Throw New Exception($"{sMessage}{vbNewLine}{sEx}")
            End If
            ' A successful code without a "textElements" thread is still treated as an error.
            If retData.Exists("textElements") AndAlso retData.DataType("textElements") = BelvoRo.Data.DataClass.eDataType.Thread Then
                Dim userData As DataClass = mMacroClass.AppMacro.UserDataMacro.UserData
                ' Any existing entry under the text key is removed, so the result replaces it
                ' rather than merging with it.
                If userData.Exists(textKey) Then
                    userData.RemoveData(textKey)
                End If
                ' The result thread holds FileName, PageCount and Pages. The first two are empty
                ' strings when the module omits them or returns them with a non-string type.
                Dim pdfPageInfo As DataClass = userData.CreateThread(textKey)
                Dim pdfFileName As String = String.Empty
                If retData.Exists("pdfFileName") AndAlso retData.DataType("pdfFileName") = BelvoRo.Data.DataClass.eDataType.String Then
                    pdfFileName = retData.DataValue("pdfFileName")
                End If
                pdfPageInfo.AddData(pdfFileName, "FileName")
                Dim pageCount As String = String.Empty
                If retData.Exists("pageCount") AndAlso retData.DataType("pageCount") = BelvoRo.Data.DataClass.eDataType.String Then
                    pageCount = retData.DataValue("pageCount")
                End If
                pdfPageInfo.AddData(pageCount, "PageCount")
                Dim dcData As New DataClass()
                ' The module result is serialized and reloaded into the application's DataClass,
                ' which mirrors the conversion done for the page info above.
                saveLoad.LoadString(dcData, xmlSaveLoad.GetSaveString(retData, ""), "")
                pdfPageInfo.SetThread("Pages", dcData.Thread("textElements"))
            Else
                Throw New Exception("内部モジュールの結果データにテキスト抽出のキーが存在しません。")
            End If
            mMacroClass.OutputMessage($"テキストを抽出しました。 PDFファイル識別子: {key}  ページ: {pageNo}")

        Catch ex As Exception When Not ex.GetType Is GetType(AppException)
            ' As in the open macro, only non-AppException errors are rewrapped with the macro
            ' name.
            Throw New AppException($"{mMacroName}マクロでエラーが発生しました。{ex.Message}")

        End Try

        ' The extracted text is returned only through user data, never in the macro result.
        Return String.Empty
    End Function

End Class
