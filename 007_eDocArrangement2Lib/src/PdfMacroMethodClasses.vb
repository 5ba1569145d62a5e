' Defines macro commands that read, check and delete PDF document attributes, delete, split and
' merge pages or files, and build HTML helpers from text positions, plus a class that opens a
' delimited text file for later steps. Each macro copies its argument list, checks the count, and
' when "#Key" is absent inserts two empty strings at the front so that index 2 onward lines up
' with the keyed form. It then gets the PDF object through the data manager and calls one
' operation on it. The returned data's resultCode, message and ex entries become exceptions or a
' return string. Any exception other than AppException is wrapped in an AppException that names
' the macro.
Imports System.IO
Imports System.Text
Imports BelvoRo.Pdf

''' <summary>
''' PDFファイルの文書属性を取得するマクロ
''' </summary>
Public Class MacroMethod_PdfGetDocumentAttribute
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Supplies the default PdfKey used when "#Key" is omitted, the route to the data manager's PDF
    ''' object, and OutputMessage for the log line written on success.
    ''' </summary>
    Private mMacroClass As PdfMacroClass
    Public Sub New(aMacroClass As PdfMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' PDFファイルの文書属性を取得するマクロ
    ''' </summary>
    ''' <param name="aArg">マクロ引数 #Keyを省略した場合、
    ''' 1.属性の名称
    ''' 2.未定義時の処理（エラー／空文字返却）
    ''' を指定し、#Keyを指定した場合は先頭に#Keyと
    ''' マクロを実行するPDFのキー
    ''' を指定します。
    ''' 熟考された結果、初期値はエラーとすることにしました。
    ''' </param>
    ''' <returns>マクロ実行結果 文書属性が存在しないあるいは空欄だった場合、"空文字返却"が指定されていれば空欄を返します。その場合、「条件分岐」でその空欄を判定可能となります。またトラブルが発生した場合、エラーが発生します。</returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Works on a copy, so InsertRange below never changes the caller's list.
        Dim arg As List(Of String) = New List(Of String)(aArg)
        ' The keyed form is "#Key", PDF key, attribute name and an optional undefined-value
        ' option, which makes 3 or 4 items.
        If 0 < arg.Count AndAlso arg(0) = "#Key" Then
            If 3 > arg.Count OrElse arg.Count > 4 Then
                Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は3～4個指定してください。", mMacroName))
            End If
        Else
            If 1 <= arg.Count AndAlso arg.Count <= 2 Then
                ' Pads the list so arg(2) is the attribute name and arg(3) the option. For
                ' example, {"Title"} becomes {"", "", "Title"}, which has 3 items, so the option
                ' falls back to エラー.
                arg.InsertRange(0, {"", ""})
            Else
                Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は1～2個指定してください。", mMacroName))
            End If
        End If

        Dim retStr As String = String.Empty
        Dim resultCode As Integer = 0
        Try
            ' After padding, arg(0) is "", so the macro class's current PdfKey is used.
            Dim pdfKey As String = If(arg(0) = "#Key", arg(1), mMacroClass.PdfKey)
            Dim attributeParameterKey As String = arg(2)
            ' Only エラー and 空文字返却 pass the check on the next line. Any other text is rejected
            ' before the PDF is touched.
            Dim notExistOption As String = If(3 < arg.Count, arg(3), "エラー")
            If notExistOption <> "エラー" AndAlso notExistOption <> "空文字返却" Then Throw New Exception(String.Format("未定義時の処理に指定できない値です。 {0}", notExistOption))

            Dim pdfIf As BelvoRo.Pdf.Object
            Dim dsl As New DataSaveLoadClass
            Dim tndsl As New DataSaveLoadClass

            pdfIf = mMacroClass.AppMacro.DataManager.GetPdf
            Dim result As New BelvoRo.Data.DataClass
            ' The New instance above is replaced by the returned data.
            result = pdfIf.GetDocumentProperties(pdfKey)

            ' A missing resultCode gives an empty string, and TryParse then fails, so an
            ' incomplete result is reported as an error instead of being taken as success.
            Dim resultCodeStr As String = If(result.Exists("resultCode"), result.DataValue("resultCode"), String.Empty)
            If Not Integer.TryParse(resultCodeStr, resultCode) Then Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", resultCodeStr))
            Dim message As String = If(result.Exists("message"), result.DataValue("message"), String.Empty)
            Dim ex As String = If(result.Exists("ex"), result.DataValue("ex"), String.Empty)
            ' Normalizes the spelling in messages from the PDF module before they reach the user.
            message = message.Replace("フォルダー", "フォルダ")

            ' A code of 0 means success. A positive code throws only the message, and a negative
            ' code also appends the ex detail on a new line.
            If 0 < resultCode Then
                Throw New Exception(message)
            ElseIf resultCode < 0 Then
                Throw New Exception(String.Format("{0}{1}{2}", message, vbCrLf, ex))
            End If

            ' documentProperties must be a Thread subtree, and the attribute must be a Data leaf.
            ' If the attribute is missing and the option is 空文字返却, no branch runs and retStr stays
            ' empty.
            If result.Exists("documentProperties") AndAlso result.DataType("documentProperties") = BelvoRo.Data.DataClass.eDataType.Thread Then
                Dim attributes As BelvoRo.Data.DataClass = result.Thread("documentProperties")
                If attributes.Exists(attributeParameterKey) AndAlso attributes.DataType(attributeParameterKey) = BelvoRo.Data.DataClass.eDataType.Data Then
                    retStr = attributes.DataValue(attributeParameterKey)
                ElseIf notExistOption = "エラー" Then
                    Throw New AppException(String.Format("{0}マクロで指定された文書属性({1})が見つかりません。", mMacroName, attributeParameterKey))
                End If
            Else
                Throw New Exception("内部モジュールの結果データにテキスト抽出のキーが存在しません。")
            End If

            mMacroClass.OutputMessage(String.Format("文書属性を取得しました。 PDFファイル識別子: {0}  キー: {1}", pdfKey, attributeParameterKey))

        Catch ex As Exception When Not TypeOf ex Is AppException
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))

        End Try

        ' Returns "" both for an attribute whose value is empty and for a missing one under 空文字返却,
        ' so callers cannot tell these apart.
        Return retStr

    End Function

End Class


''' <summary>
''' PDFファイルの文書属性の存在を確認するマクロ
''' </summary>
Public Class MacroMethod_PdfExistsDocumentAttribute
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Same role as in the other macros: default PdfKey, PDF object access and logging.
    ''' </summary>
    Private mMacroClass As PdfMacroClass
    Public Sub New(aMacroClass As PdfMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub


    ''' <summary>
    ''' Takes exactly 1 argument, the attribute name, or 3 arguments with "#Key" and a PDF key. It
    ''' returns a string instead of throwing when the attribute is absent.
    ''' </summary>
    Public Overrides Function Method(aArg As List(Of String)) As String
        Dim arg As List(Of String) = New List(Of String)(aArg)
        If 0 < arg.Count AndAlso arg(0) = "#Key" Then
            If arg.Count <> 3 Then
                Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は3個指定してください。", mMacroName))
            End If
        Else
            If arg.Count = 1 Then
                ' Padding puts the attribute name at arg(2), as in the keyed form.
                arg.InsertRange(0, {"", ""})
            Else
                Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は1個指定してください。", mMacroName))
            End If
        End If

        Dim exists As Boolean = False
        Dim resultCode As Integer = 0
        Try
            Dim pdfKey As String = If(arg(0) = "#Key", arg(1), mMacroClass.PdfKey)
            Dim attributeParameterKey As String = arg(2)

            Dim pdfIf As BelvoRo.Pdf.Object
            Dim dsl As New DataSaveLoadClass
            Dim tndsl As New DataSaveLoadClass

            pdfIf = mMacroClass.AppMacro.DataManager.GetPdf
            Dim result As New BelvoRo.Data.DataClass
            result = pdfIf.GetDocumentProperties(pdfKey)

            Dim resultCodeStr As String = If(result.Exists("resultCode"), result.DataValue("resultCode"), String.Empty)
            If Not Integer.TryParse(resultCodeStr, resultCode) Then Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", resultCodeStr))
            Dim message As String = If(result.Exists("message"), result.DataValue("message"), String.Empty)
            Dim ex As String = If(result.Exists("ex"), result.DataValue("ex"), String.Empty)
            message = message.Replace("フォルダー", "フォルダ")

            If 0 < resultCode Then
                Throw New Exception(message)
            ElseIf resultCode < 0 Then
                Throw New Exception(String.Format("{0}{1}{2}", message, vbCrLf, ex))
            End If

            If result.Exists("documentProperties") AndAlso result.DataType("documentProperties") = BelvoRo.Data.DataClass.eDataType.Thread Then
                Dim attributes As BelvoRo.Data.DataClass = result.Thread("documentProperties")
                ' Counts as existing only when the name is present as a Data leaf. A Thread under
                ' that name gives False.
                exists = attributes.Exists(attributeParameterKey) AndAlso attributes.DataType(attributeParameterKey) = BelvoRo.Data.DataClass.eDataType.Data
            Else
                ' A result with no documentProperties subtree is still an error, not False.
                Throw New Exception("内部モジュールの結果データにテキスト抽出のキーが存在しません。")
            End If

            mMacroClass.OutputMessage(String.Format("文書属性の存在を確認しました。 PDFファイル識別子: {0}  キー: {1}", pdfKey, attributeParameterKey))

        Catch ex As Exception When Not TypeOf ex Is AppException
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))

        End Try

        ' Returns the literal strings "True" or "False" for use by later condition checks.
        Return If(exists, "True", "False")

    End Function

End Class


''' <summary>
''' PDFファイルの文書属性を削除するマクロ
''' </summary>
Public Class MacroMethod_PdfDeleteDocumentAttribute
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Same role as in the other macros: default PdfKey, PDF object access and logging.
    ''' </summary>
    Private mMacroClass As PdfMacroClass
    Public Sub New(aMacroClass As PdfMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' PDFファイルの文書属性を削除するマクロ
    ''' </summary>
    ''' <param name="aArg">マクロ引数 #Keyを省略した場合、
    ''' 1.属性の名称
    ''' を指定し、#Keyを指定した場合は先頭に#Keyと
    ''' マクロを実行するPDFのキー
    ''' を指定します。</param>
    ''' <returns>マクロ実行結果 常に空欄を返します。トラブルが発生した場合、エラーが発生します。</returns>
    Public Overrides Function Method(aArg As List(Of String)) As String
        Dim arg As List(Of String) = New List(Of String)(aArg)
        If 0 < arg.Count AndAlso arg(0) = "#Key" Then
            If arg.Count <> 3 Then
                Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は3個指定してください。", mMacroName))
            End If
        Else
            If arg.Count = 1 Then
                ' Same padding as the other single-argument macros, so arg(2) is always the
                ' attribute name.
                arg.InsertRange(0, {"", ""})
            Else
                Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は1個指定してください。", mMacroName))
            End If
        End If

        Dim resultCode As Integer = 0
        Try
            Dim pdfKey As String = If(arg(0) = "#Key", arg(1), mMacroClass.PdfKey)
            Dim attributeParameterKey As String = arg(2)

            Dim pdfIf As BelvoRo.Pdf.Object
            Dim dsl As New DataSaveLoadClass
            Dim tndsl As New DataSaveLoadClass

            ' Builds a one-entry tree whose key is the attribute name and whose value is empty,
            ' and passes it to RemoveDocumentProperties as the set of names to remove.
            Dim attributes As New BelvoRo.Data.DataClass
            attributes.AddData(attributeParameterKey, "")

            pdfIf = mMacroClass.AppMacro.DataManager.GetPdf
            Dim result As New BelvoRo.Data.DataClass
            result = pdfIf.RemoveDocumentProperties(pdfKey, attributes)

            Dim resultCodeStr As String = If(result.Exists("resultCode"), result.DataValue("resultCode"), String.Empty)
            If Not Integer.TryParse(resultCodeStr, resultCode) Then Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", resultCodeStr))
            Dim message As String = If(result.Exists("message"), result.DataValue("message"), String.Empty)
            Dim ex As String = If(result.Exists("ex"), result.DataValue("ex"), String.Empty)
            message = message.Replace("フォルダー", "フォルダ")

            ' Success is judged only by resultCode. A name that was not present is not checked
            ' here.
            If 0 < resultCode Then
                Throw New Exception(message)
            ElseIf resultCode < 0 Then
                Throw New Exception(String.Format("{0}{1}{2}", message, vbCrLf, ex))
            End If

            mMacroClass.OutputMessage(String.Format("文書属性を削除しました。 PDFファイル識別子: {0}  キー: {1}", pdfKey, attributeParameterKey))

        Catch ex As Exception When Not TypeOf ex Is AppException
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))

        End Try

        ' Always returns an empty string. Failure is signalled only by exceptions.
        Return String.Empty
    End Function
End Class


''' <summary>
''' PDFファイルのページを削除するマクロ
''' </summary>
Public Class MacroMethod_PdfDeletePage
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Same role as in the other macros: default PdfKey, PDF object access and logging.
    ''' </summary>
    Private mMacroClass As PdfMacroClass
    Public Sub New(aMacroClass As PdfMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' PDFファイルのページを削除するマクロ
    ''' </summary>
    ''' <param name="aArg">マクロ引数 #Keyを省略した場合、
    ''' 1.削除するページ
    ''' を指定し、#Keyを指定した場合は先頭に#Keyと
    ''' マクロを実行するPDFのキー
    ''' を指定します。
    ''' </param>
    Public Overrides Function Method(aArg As List(Of String)) As String
        Dim arg As List(Of String) = New List(Of String)(aArg)
        If 0 < arg.Count AndAlso arg(0) = "#Key" Then
            If arg.Count <> 3 Then
                Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は3個指定してください。", mMacroName))
            End If
        Else
            If arg.Count = 1 Then
                arg.InsertRange(0, {"", ""})
            Else
                Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は1個指定してください。", mMacroName))
            End If
        End If

        Dim resultCode As Integer = 0
        Try
            Dim pdfKey As String = If(arg(0) = "#Key", arg(1), mMacroClass.PdfKey)
            ' The page specification is passed through as raw text. Its parsing and range checks
            ' happen inside RemovePages.
            Dim pageNums As String = arg(2)

            Dim pdfIf As BelvoRo.Pdf.Object
            Dim dsl As New DataSaveLoadClass
            Dim tndsl As New DataSaveLoadClass

            pdfIf = mMacroClass.AppMacro.DataManager.GetPdf
            Dim result As New BelvoRo.Data.DataClass
            result = pdfIf.RemovePages(pdfKey, pageNums)


            Dim resultCodeStr As String = If(result.Exists("resultCode"), result.DataValue("resultCode"), String.Empty)
            If Not Integer.TryParse(resultCodeStr, resultCode) Then Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", resultCodeStr))
            Dim message As String = If(result.Exists("message"), result.DataValue("message"), String.Empty)
            Dim ex As String = If(result.Exists("ex"), result.DataValue("ex"), String.Empty)
            message = message.Replace("フォルダー", "フォルダ")

            ' Same result-code rule as the other macros: 0 succeeds, positive throws the message,
            ' negative adds ex.
            If 0 < resultCode Then
                Throw New Exception(message)
            ElseIf resultCode < 0 Then
                Throw New Exception(String.Format("{0}{1}{2}", message, vbCrLf, ex))
            End If

            mMacroClass.OutputMessage(String.Format("ページを削除しました。 PDFファイル識別子: {0}  ページ: {1}", pdfKey, pageNums))


        Catch ex As Exception When Not TypeOf ex Is AppException
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))

        End Try

        Return String.Empty

    End Function

End Class


''' <summary>
''' PDFファイルのページを分割するマクロ
''' </summary>
Public Class MacroMethod_PdfSplitPage
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Same role as in the other macros: default PdfKey, PDF object access and logging.
    ''' </summary>
    Private mMacroClass As PdfMacroClass
    Public Sub New(aMacroClass As PdfMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' PDFファイルのページを分割するマクロ
    ''' </summary>
    ''' <param name="aArg">マクロ引数 #Keyを省略した場合、
    ''' 1.対象となるページリスト
    ''' 2.出力ファイル形式
    ''' を指定し、#Keyを指定した場合は先頭に#Keyと
    ''' マクロを実行するPDFのキー
    ''' を指定します。
    ''' </param>
    Public Overrides Function Method(aArg As List(Of String)) As String
        Dim arg As List(Of String) = New List(Of String)(aArg)
        If 0 < arg.Count AndAlso arg(0) = "#Key" Then
            ' The keyed form needs "#Key", PDF key, page list and output format, exactly 4 items.
            ' The short form needs exactly 2.
            If arg.Count <> 4 Then
                Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は4個指定してください。", mMacroName))
            End If
        Else
            If arg.Count = 2 Then
                arg.InsertRange(0, {"", ""})
            Else
                Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は2個指定してください。", mMacroName))
            End If
        End If

        Dim resultCode As Integer = 0
        Try
            Dim pdfKey As String = If(arg(0) = "#Key", arg(1), mMacroClass.PdfKey)
            Dim pageList As String = arg(2)
            ' Passed to SplitPages unchanged. The log line below labels it as the output file
            ' path.
            Dim format As String = arg(3)

            Dim pdfIf As BelvoRo.Pdf.Object
            Dim dsl As New DataSaveLoadClass
            Dim tndsl As New DataSaveLoadClass

            pdfIf = mMacroClass.AppMacro.DataManager.GetPdf
            Dim result As New BelvoRo.Data.DataClass
            ' "_P{0:0000}" is a composite-format suffix. Formatted with page 12 it gives "_P0012",
            ' and with page 3 it gives "_P0003".
            result = pdfIf.SplitPages(pdfKey, pageList, format, "_P{0:0000}")


            Dim resultCodeStr As String = If(result.Exists("resultCode"), result.DataValue("resultCode"), String.Empty)
            If Not Integer.TryParse(resultCodeStr, resultCode) Then Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", resultCodeStr))
            Dim message As String = If(result.Exists("message"), result.DataValue("message"), String.Empty)
            Dim ex As String = If(result.Exists("ex"), result.DataValue("ex"), String.Empty)
            message = message.Replace("フォルダー", "フォルダ")

            If 0 < resultCode Then
                Throw New Exception(message)
            ElseIf resultCode < 0 Then
                Throw New Exception(String.Format("{0}{1}{2}", message, vbCrLf, ex))
            End If

            ' Runs only after a zero resultCode, so the message confirms a completed split.
            mMacroClass.OutputMessage(String.Format("ページを分割しました。 PDFファイル識別子: {0}  ページ: {1}   出力ファイルパス: {2}", pdfKey, pageList, format))

        Catch ex As Exception When Not TypeOf ex Is AppException
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))

        End Try

        Return String.Empty

    End Function

End Class


''' <summary>
''' PDFファイルを結合するマクロ
''' </summary>
Public Class MacroMethod_PdfMergeFiles
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Same role as in the other macros, except no PdfKey is read here, because this macro names
    ''' its inputs through user data.
    ''' </summary>
    Private mMacroClass As PdfMacroClass
    Public Sub New(aMacroClass As PdfMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' PDFファイルを結合するマクロ
    ''' </summary>
    ''' <param name="aArg">マクロ引数 
    ''' 1.対象となるPDFファイル識別子の格納されているユーザーデータキー
    ''' 2.結合媒体PDFファイルパス
    ''' 3.結合するPDFファイルの結合タイミング
    ''' を指定します。
    ''' </param>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' There is no "#Key" form. arg(0) is a user-data key holding the list of PDF files, arg(1)
        ' is the output file, and arg(2) is an optional merge type.
        Dim arg As List(Of String) = New List(Of String)(aArg)
        If 2 > arg.Count OrElse 3 < arg.Count Then Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))

        Dim resultCode As Integer = 0
        Try
            Dim pdfKey As String = arg(0)
            Dim mergePdfFile As String = arg(1)
            ' When omitted, the merge type is 末尾, which maps to "tail" below.
            Dim mergeType As String = If(2 < arg.Count, arg(2), "末尾")

            Dim dsl As New DataSaveLoadClass
            Dim tndsl As New DataSaveLoadClass

            Dim readData As BelvoRo.Data.DataClass = Nothing
            ' A blank key skips the lookup, and MergeFiles then receives Nothing as the file list.
            If Not String.IsNullOrWhiteSpace(pdfKey) Then
                Dim TreeDB As DataClass = mMacroClass.AppMacro.UserDataMacro.UserData
                ' The key must name a Thread subtree in user data. A Data leaf or a missing key is
                ' reported as not existing.
                If TreeDB.Exists(pdfKey) AndAlso TreeDB.DataType(pdfKey) = DataClass.eDataType.Thread Then
                    readData = New BelvoRo.Data.DataClass
                    ' The application's DataClass tree is saved to a string and loaded into an
                    ' BelvoRo.Data.DataClass, because MergeFiles takes the BelvoRo type.
                    ' Afterwards only the subtree under pdfKey is kept.
                    tndsl.LoadString(readData, dsl.GetSaveString(TreeDB, ""), "")
                    ' Only the subtree under pdfKey is kept. Its keys are then treated as the
                    ' input file names.
                    readData = readData.Thread(pdfKey)
                    ' Each input name is compared to the output path without regard to case, so
                    ' "A.PDF" matches "a.pdf" and the merge is refused.
                    For Each key As String In readData.Key
                        If key.ToLower = mergePdfFile.ToLower Then Throw New Exception(String.Format("対象ファイルリストに出力ファイルが含まれています。対象ファイルリストに出力ファイルを含める事はできません。 {0}", mergePdfFile))
                    Next
                Else
                    Throw New Exception(String.Format("ユーザーデータに指定されたキーが存在しません。 {0}", pdfKey))
                End If
            End If

            ' 新規 means the output file must not exist yet. The check runs before the Japanese type
            ' is converted, while mergeType still holds 新規.
            If mergeType = "新規" AndAlso IO.File.Exists(mergePdfFile) Then Throw New Exception(String.Format("出力ファイルが存在します。マージタイプが「新規」の時は出力ファイルは存在しない状態にしてください。 {0}", mergePdfFile))

            ' Converts the user-facing type into the value MergeFiles takes: 先頭 becomes head, and
            ' both 末尾 and 新規 become tail. Any other text is rejected.
            Select Case mergeType
                Case "先頭"
                    mergeType = "head"
                Case "末尾"
                    mergeType = "tail"
                Case "新規"
                    mergeType = "tail"
                    If IO.File.Exists(mergePdfFile) Then Throw New Exception(String.Format("出力ファイルが存在します。マージタイプが「新規」の時は出力ファイルは存在しない状態にしてください。 {0}", mergePdfFile))
                Case Else
                    Throw New Exception(String.Format("マージタイプに使用できない値です。 {0}", mergeType))
            End Select

            Dim pdfIf As BelvoRo.Pdf.Object = mMacroClass.AppMacro.DataManager.GetPdf
            Dim result As New BelvoRo.Data.DataClass
            ' Called only after the input list, the output path and the merge type have all been
            ' checked.
            result = pdfIf.MergeFiles(readData, mergePdfFile, mergeType)


            Dim resultCodeStr As String = If(result.Exists("resultCode"), result.DataValue("resultCode"), String.Empty)
            If Not Integer.TryParse(resultCodeStr, resultCode) Then Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", resultCodeStr))
            Dim message As String = If(result.Exists("message"), result.DataValue("message"), String.Empty)
            Dim ex As String = If(result.Exists("ex"), result.DataValue("ex"), String.Empty)
            message = message.Replace("フォルダー", "フォルダ")

            If 0 < resultCode Then
                Throw New Exception(message)
            ElseIf resultCode < 0 Then
                Throw New Exception(String.Format("{0}{1}{2}", message, vbCrLf, ex))
            End If

            ' The logged merge type is the converted value, head or tail, not the Japanese text
            ' given.
            mMacroClass.OutputMessage(String.Format("PDFファイルを結合しました。 PDFファイル名リストユーザー名: {0}  結合PDFファイル名: {1}  マージタイプ: {2}", pdfKey, mergePdfFile, mergeType))


        Catch ex As Exception When Not TypeOf ex Is AppException
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))

        End Try

        Return String.Empty

    End Function

End Class


''' <summary>
''' PDFファイル内指定位置のテキスト（座標指定）からHTMLファイルを作成するマクロ
''' </summary>
Public Class MacroMethod_PdfCreateTool
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Same role as in the other macros, used here only for PDF object access and logging.
    ''' </summary>
    Private mMacroClass As PdfMacroClass
    Public Sub New(aMacroClass As PdfMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' PDFファイル内指定位置のテキスト（座標指定）からHTMLファイルを作成するマクロ
    ''' </summary>
    ''' <param name="aArg">マクロ引数 
    ''' 1.対象となるPDFファイルの格納されているユーザーデータキー
    ''' 2.対象となるPDFのページ
    ''' 3.HTMLに矩形を描くテキストを指定するための部分一致の文字列
    ''' を指定します。
    ''' </param>
    Public Overrides Function Method(aArg As List(Of String)) As String
        Dim arg As List(Of String) = New List(Of String)(aArg)
        ' Takes 2 or 3 arguments: PDF key, page, and an optional partial-match text that selects
        ' which text gets a rectangle.
        If 2 > arg.Count OrElse 3 < arg.Count Then Throw New AppException(String.Format("{0}マクロの引数は2～3個指定してください。", mMacroName))

        Dim resultCode As Integer = 0
        Try
            Dim pdfKey As String = arg(0)
            Dim pageNum As String = arg(1)
            ' An omitted match text becomes "", which is passed to CreateRectOnText unchanged.
            Dim partialString As String = If(2 < arg.Count, arg(2), "")


            Dim dsl As New DataSaveLoadClass
            Dim tndsl As New DataSaveLoadClass

            Dim pdfIf As BelvoRo.Pdf.Object = mMacroClass.AppMacro.DataManager.GetPdf
            Dim result As New BelvoRo.Data.DataClass
            ' The suffix pattern matches the split macro's, so the page-number part of the names
            ' is formatted the same way, for example "_P0012" for page 12.
            result = pdfIf.CreateRectOnText(pdfKey, pageNum, partialString, "_P{0:0000}", 144.0)


            Dim resultCodeStr As String = If(result.Exists("resultCode"), result.DataValue("resultCode"), String.Empty)
            If Not Integer.TryParse(resultCodeStr, resultCode) Then Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", resultCodeStr))
            Dim message As String = If(result.Exists("message"), result.DataValue("message"), String.Empty)
            Dim ex As String = If(result.Exists("ex"), result.DataValue("ex"), String.Empty)
            message = message.Replace("フォルダー", "フォルダ")

            If 0 < resultCode Then
                Throw New Exception(message)
            ElseIf resultCode < 0 Then
                Throw New Exception(String.Format("{0}{1}{2}", message, vbCrLf, ex))
            End If

            Dim htmlFileNames As New List(Of String) From {partialString}
            ' Collects the created HTML file names from the createdHtmlFileNames subtree. A result
            ' without that subtree is treated as an error.
            If result.Exists("createdHtmlFileNames") AndAlso result.DataType("createdHtmlFileNames") = BelvoRo.Data.DataClass.eDataType.Thread Then
                Dim textTree As BelvoRo.Data.DataClass = result.Thread("createdHtmlFileNames")
                htmlFileNames.Clear()
                ' Only Data leaves are taken as file names. Nested Thread entries are skipped.
                For Each key As String In textTree.Key
                    If textTree.DataType(key) = BelvoRo.Data.DataClass.eDataType.Data Then
                        htmlFileNames.Add(textTree.DataValue(key))
                    End If
                Next
            Else
                Throw New Exception("内部モジュールの結果データにテキスト抽出のキーが存在しません。")
            End If

            ' The names are joined with ", " for the single log line.
            mMacroClass.OutputMessage(String.Format("PDFテキスト抽出支援ツールを作成しました。 PDFファイル名: {0}  ページ: {1}  htmlファイル名: {2}", pdfKey, pageNum, String.Join(", ", htmlFileNames)))


        Catch ex As Exception When Not TypeOf ex Is AppException
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))

        End Try

        Return String.Empty

    End Function

End Class


''' <summary>
''' テキスト読み込みクラス
''' </summary>
Public Class AppReadTextClass
    Inherits AppBaseFunctionClass

    ''' <summary>
    ''' Used as mProcType, so the wrapped error title names this kind of processing.
    ''' </summary>
    Private Const PROC_TYPE As String = "テキスト読み込み"
    ''' <summary>
    ''' The line count of the input file, set by Exec before the reader is registered and exposed
    ''' through Count.
    ''' </summary>
    Private mCount As Integer
    Public ReadOnly Property Count As Integer
        Get
            Return mCount
        End Get
    End Property

    ''' <summary>
    ''' All arguments go to the base class. The only local step is setting the process type used in
    ''' error titles.
    ''' </summary>
    Public Sub New(vAppExec As AppExecClass, vBatchKey As String, vCurrent As TreeDBClass, vData As AppDataManagerClass, vFileList As AppFileListClass, vMsg As MessageControlClass, vProcLevel As Integer, vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub

    ''' <summary>
    ''' Order matters: the reader, the settings node and this instance are registered before ExcProc
    ''' runs the following steps, so those steps can look them up by name.
    ''' </summary>
    Public Overrides Sub Exec()
        Try
            ' The input path may contain macros, which are expanded before use.
            Dim FilePath As String = ParseMacro(mCurrent.Thread("txtReadTextInputFile").DataValue("Text"))

            Dim Enc As Encoding = Nothing
            ' With no encoding control, the file is read as Shift_JIS. A value that matches none
            ' of the branches leaves Enc as Nothing when the reader is created.
            If mCurrent.Exists("cboReadTextEncoding") Then
                Dim CB As TreeDBClass = mCurrent.Thread("cboReadTextEncoding")
                If CB.DataValue("SelectedValue") = "SJIS" Then
                    Enc = Encoding.GetEncoding("shift_jis")
                ElseIf CB.DataValue("SelectedValue") = "UTF-8" Then
                    Enc = Encoding.GetEncoding("utf-8")
                ElseIf CB.DataValue("SelectedValue") = "UTF-16" Then
                    Enc = Encoding.Unicode
                ElseIf CB.DataValue("SelectedValue") = "UTF-16BE" Then
                    Enc = Encoding.BigEndianUnicode
                ElseIf CB.DataValue("SelectedValue") = "EUC" Then
                    Enc = Encoding.GetEncoding("euc-jp")
                ElseIf CB.DataValue("SelectedValue") = "JIS" Then
                    Enc = Encoding.GetEncoding("iso-2022-jp")
                ElseIf CB.DataValue("SelectedValue") = "自動判別" Then
                    ' Auto-detection examines the file itself. If it detects nothing, the system
                    ' default encoding is used.
                    Enc = BelvoRo.Text.Ude.DetectEncoding(FilePath)
                    If Enc Is Nothing Then
                        Enc = System.Text.Encoding.Default
                    End If
                End If
                CB = Nothing
            Else
                Enc = Encoding.GetEncoding("shift_jis")
            End If

            ' The count is taken from the file before the reader is built. The two fixed arguments
            ' are passed unchanged.
            mCount = BelvoRo.InOut.File.NumberOfLines(FilePath, 4, 4)

            Dim R As New SvReader(FilePath, Enc)

            ' Csv selects a comma and Tab selects a tab. Any other type leaves the delimiter
            ' empty.
            Select Case mCurrent.Thread("cboReadTextFileType").DataValue("SelectedValue")
                Case "Csv"
                    R.Delimiter = ","
                Case "Tab"
                    R.Delimiter = vbTab
                Case Else
                    R.Delimiter = ""
            End Select

            ' Without a delimiter, quote handling is turned off. With one, only None turns it off,
            ' and Full or any unknown value turns it on.
            If R.Delimiter = "" Then
                R.Escape = False
            Else
                Select Case mCurrent.Thread("cboReadTextQuartProcType").DataValue("SelectedValue")
                    Case "Full"
                        R.Escape = True
                    Case "None"
                        R.Escape = False
                    Case Else
                        R.Escape = True
                End Select
            End If

            ' All three objects are registered under the parent node's Text, so that one name
            ' identifies this read for the later steps.
            mData.AddObjectByName(mCurrent.Parent.DataValue("Text"), R, AppDataManagerClass.enumObjectTypeByName.SvReader)
            mData.AddObjectByName(mCurrent.Parent.DataValue("Text"), mCurrent, AppDataManagerClass.enumObjectTypeByName.DataCurrent)
            mData.AddObjectByName(mCurrent.Parent.DataValue("Text"), Me, AppDataManagerClass.enumObjectTypeByName.ReadText)

            mMsg.MessageOut(FormatMessage("オープン(" & FilePath & ")"), "正常", "")
            ' Success is recorded before the following steps run. If any of them throws, a catch
            ' below overwrites the result with False.
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)

            ' Runs the processing under the parent node at the next level, passing this instance
            ' as the caller. This class's Exec returns only when those steps finish.
            mAppExec.ExcProc(mCurrent.Parent, mProcLevel + 1, Me)

        Catch ex As AppException
            ' Records failure, then rethrows the AppException unchanged.
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw ex

        Catch ex As Exception
            ' Other exceptions also record failure and become an AppException whose title gives
            ' the process type and the process name.
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(ex.Message) With {.TitleMessage = String.Format("{0} ({1}) でエラー", mProcType, ProcName)}

        End Try

    End Sub

End Class
