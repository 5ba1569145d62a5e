' Implements macro commands that a DwMacroClass dispatches. Each class overrides Method to check
' its argument list and verify the target through the shared DwMacroClass. It then acts on a
' document, page, annotation or user data thread reached via AppMacro.DataManager and
' AppMacro.UserData. The return value replaces the macro text: "True"/"False", a file name, a
' folder path, or "" for commands that only act. Argument errors raise AppException before the
' library is touched; where a Try is present, DocuWorksException goes to DocuWorksExceptionProc
' and yields "", while other exceptions are wrapped with the macro name. DwGetAllDocumentAttribute
' writes each attribute as a Name entry plus a Name_Type entry, and DwSetAllDocumentAttribute
' reads that same pairing back.
Option Strict On

Imports BelvoRo
Imports BelvoRo.DocuWorksAPI
Imports BelvoRo.Excel


' 文書属性存在確認（#DwExistsDocumentAttribute(文書ID、属性名)）
Public Class MacroMethod_DwExistsDocumentAttribute
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Shared macro context that gives access to AppMacro (DataManager, UserData) and to the
    ''' existence check, message and exception helpers; the same field pattern repeats in every
    ''' class below.
    ''' </summary>
    Private mMacroClass As DwMacroClass

    ''' <summary>
    ''' The macro name is passed to the base class and later appears in every error message as
    ''' mMacroName.
    ''' </summary>
    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理 #DwExistsDocumentAttribute(文書ID、属性名) 
    ''' </summary>
    ''' <param name="aArg">マクロ引数リスト</param>
    ''' <returns>置換文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' The count is checked before any argument is indexed, so a call with too few arguments
        ' gives a readable AppException instead of an index error.
        If 2 <> aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Dim lDocId As String = aArg.Item(0)
        ' Runs outside the Try, so anything it throws reaches the caller without the "エラーが発生しました"
        ' wrapping used below.
        mMacroClass.ExistsXdwOpenProc(lDocId)

        Try
            ' The result is the literal text "True" or "False" rather than a Boolean, because
            ' Method must return the replacement string.
            Return If(mMacroClass.AppMacro.DataManager.GetDocuWorks().Documents(lDocId).Attributes.ContainsKey(aArg.Item(1)), "True", "False")
        Catch ex As DocuWorksException
            ' A library failure is handed to the shared handler and the macro expands to "", not
            ' to "False".
            mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

    End Function
End Class

' 文書属性削除（#DwDeleteDocumentAttribute(文書ID、属性名)）
Public Class MacroMethod_DwDeleteDocumentAttribute
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理 #DwDeleteDocumentAttribute(文書ID、属性名) 
    ''' </summary>
    ''' <param name="aArg">マクロ引数リスト</param>
    ''' <returns>置換文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        If 2 <> aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Dim lDocId As String = aArg.Item(0)
        Dim lSummaryPropertyName As String = aArg.Item(1)
        mMacroClass.ExistsXdwOpenProc(lDocId)

        Try
            With mMacroClass.AppMacro.DataManager.GetDocuWorks().Documents(lDocId).Attributes
                ' A missing attribute is reported as an error instead of being treated as already
                ' deleted.
                If Not .ContainsKey(lSummaryPropertyName) Then
                    Throw New AppException(String.Format("{0}マクロで指定された文書属性({1})が見つかりません。", mMacroName, lSummaryPropertyName))
                End If
                .Remove(lSummaryPropertyName)
            End With
            mMacroClass.OutputMessage(String.Format("文書属性({0})を削除しました。", lSummaryPropertyName))
            Return ""
        Catch ex As DocuWorksException
            mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As AppException
            ' The not-found AppException is rethrown here so the general Exception handler below
            ' does not wrap it in a second message.
            Throw ex
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

    End Function
End Class

' 全文書属性削除（#DwDeleteAllDocumentAttribute(文書ID[、文書属性タイプ]）)
Public Class MacroMethod_DwDeleteAllDocumentAttribute
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理 #DwDeleteAllDocumentAttribute(文書ID[、文書属性タイプ]）)
    ''' </summary>
    ''' <param name="aArg">マクロ引数リスト</param>
    ''' <returns>置換文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' Accepts one or two arguments; Not binds tighter than OrElse, so this reads (count < 1)
        ' OrElse (count > 2).
        If Not 1 <= aArg.Count OrElse 2 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は1個又は2個指定してください。", mMacroName))
        End If

        Dim lDocId As String = aArg.Item(0)
        ' When the type is omitted it becomes "", which selects the user-defined-only branch
        ' further down.
        Dim lType As String = If(2 <= aArg.Count, aArg.Item(1), "")

        ' Only "summary" (in any letter case) or an empty type is allowed; any other value is
        ' rejected before the document is opened for change.
        Select Case lType.ToLower()
            Case "summary", ""
            Case Else
                Throw New AppException(String.Format("{0}マクロの引数の「文書属性タイプ」に使用できない値が指定されています。 {1}", mMacroName, lType))
        End Select

        mMacroClass.ExistsXdwOpenProc(lDocId)

        Try
            With mMacroClass.AppMacro.DataManager.GetDocuWorks().Documents(lDocId).Attributes
                ' "summary" clears every attribute, summary properties included; the empty type
                ' keeps summary properties and removes only the rest.
                If lType.ToLower() = "summary" Then
                    .Clear()
                    mMacroClass.OutputMessage(String.Format("全ての文書属性を削除しました。"))
                Else
                    ' 全属性をチェック
                    For Each lPropertyName As String In New List(Of String)(.Keys)
                        ' 概要プロパティスを除く属性を削除
                        If Not .IsSummaryPropertyName(lPropertyName) Then
                            ' Removing inside the loop works because the loop walks a List copy of
                            ' Keys, not the live key collection that Remove shrinks.
                            .Remove(lPropertyName)
                        End If
                    Next
                    mMacroClass.OutputMessage(String.Format("ユーザー定義の文書属性を削除しました。"))
                End If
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

' 文書属性設定（#DwSetAllDocumentAttribute(文書ID、ユーザーデータ名）)
Public Class MacroMethod_DwSetAllDocumentAttribute
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理 #DwSetAllDocumentAttribute(文書ID、ユーザーデータ名）) 
    ''' </summary>
    ''' <param name="aArg">マクロ引数リスト</param>
    ''' <returns>置換文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        If 2 <> aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Dim lDocId As String = aArg.Item(0)
        mMacroClass.ExistsXdwOpenProc(lDocId)

        If Not mMacroClass.AppMacro.UserData.Exists(aArg.Item(1)) Then
            Throw New AppException(String.Format("{0}マクロの引数(ユーザーデータ名)で指定されたユーザーデータ""{1}""が存在しません。", mMacroName, aArg.Item(1)))
        End If

        Try
            ' The attribute collection is fetched once, before the loop, and written through by
            ' index name for each key.
            Dim lDocAttrs As DocuWorksDocumentAttribute = mMacroClass.AppMacro.DataManager.GetDocuWorks().Documents(lDocId).Attributes
            ' Thread reads an existing user data thread, whose presence was checked above; this is
            ' why the check must come first.
            With mMacroClass.AppMacro.UserData.Thread(aArg.Item(1))
                For Each lPropertyName As String In .Key
                    ' Keys ending in "_type" (any case) carry types, not values, so they are
                    ' skipped as attributes of their own. Example: keys Client and Client_Type
                    ' give one attribute, Client.
                    If Not lPropertyName.ToLower().EndsWith("_type") Then
                        Dim lTypeName As String = lPropertyName & "_Type"
                        ' A type is applied only to non-summary attributes that have a matching
                        ' Name_Type entry. Example: Client with Client_Type = "String" becomes
                        ' Element(value, "String").
                        If Not lDocAttrs.IsSummaryPropertyName(lPropertyName) AndAlso .Exists(lTypeName) Then
                            lDocAttrs(lPropertyName) = New DocuWorksDocumentAttribute.Element( _
                                .DataValue(lPropertyName),
                                .DataValue(lTypeName))
                        Else
                            ' Summary properties, and names without a Name_Type entry, get a
                            ' value-only Element, leaving the type to the Element constructor.
                            lDocAttrs(lPropertyName) = New DocuWorksDocumentAttribute.Element( _
                                .DataValue(lPropertyName))
                        End If
                    End If
                Next
            End With
            mMacroClass.OutputMessage(String.Format("ユーザーデータ({0})にセットされた属性情報を文書属性に設定しました。", aArg.Item(1)))
            Return ""
        Catch ex As DocuWorksException
            mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

    End Function
End Class

'属性取得処理（#DwGetAllDocumentAttribute(文書ID、ユーザーデータ名、文書属性のタイプ)） 
Public Class MacroMethod_DwGetAllDocumentAttribute
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理 #DwGetAllDocumentAttribute(文書ID、ユーザーデータ名、文書属性のタイプ)  
    ''' </summary>
    ''' <param name="aArg">マクロ引数リスト</param>
    ''' <returns>置換文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String

        ' Two arguments copy only user-defined attributes; a third argument chooses whether
        ' summary properties are included.
        If Not (2 = aArg.Count Or 3 = aArg.Count) Then
            Throw New AppException(String.Format("{0}マクロの引数は2個又は3個指定してください。", mMacroName))
        End If

        Dim lDocId As String = aArg.Item(0)
        mMacroClass.ExistsXdwOpenProc(lDocId)

        Try

            Dim lDocAttrs As DocuWorksDocumentAttribute = mMacroClass.AppMacro.DataManager.GetDocuWorks().Documents(lDocId).Attributes
            ' Summary properties are included only when the third argument is "summary" in any
            ' case; any other third value behaves like two arguments.
            Dim lHasType As Boolean = (3 <= aArg.Count AndAlso aArg(2).ToLower = "summary")
            ' CreateThread starts the target thread under the given name. With no attributes the
            ' loop body never runs, so only this creation takes effect.
            With mMacroClass.AppMacro.UserData.CreateThread(aArg(1))
                ' The attribute collection is indexed from 1 to Count here, not from 0.
                For lIdx As Integer = 1 To lDocAttrs.Count
                    Dim lAttr As DocuWorksDocumentAttribute.Element = lDocAttrs(lIdx)
                    If lHasType OrElse Not lDocAttrs.IsSummaryPropertyName(lAttr.Name) Then
                        Dim lType As String = ""
                        ' Maps the library's attribute type to a readable name; any type not
                        ' listed becomes "Other".
                        Select Case lAttr.Type.Value
                            Case XDW_ATYPE.XDW_ATYPE_STRING
                                lType = "String"
                            Case XDW_ATYPE.XDW_ATYPE_INT
                                lType = "Integer"
                            Case XDW_ATYPE.XDW_ATYPE_DATE
                                lType = "Date"
                            Case XDW_ATYPE.XDW_ATYPE_BOOL
                                lType = "Boolean"
                            Case XDW_ATYPE.XDW_ATYPE_OCTS
                                lType = "Octets"
                            Case Else
                                lType = "Other"
                        End Select
                        '文書属性を追記
                        .AddData(lAttr.Value, lAttr.Name)
                        ' The Name & "_Type" key is the same pairing DwSetAllDocumentAttribute
                        ' looks up. Example: attribute Due of date type adds Due and Due_Type =
                        ' "Date".
                        .AddData(lType, lAttr.Name & "_Type")
                    End If
                Next
            End With
            mMacroClass.OutputMessage(String.Format("全ての文書属性をユーザーデータ({0})にセットしました。", aArg.Item(1)))
            Return ""
        Catch ex As DocuWorksException
            mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

    End Function
End Class

' ページ削除（#DwDeletePage(文書ID、ページ）)
Public Class MacroMethod_DwDeletePage
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理 #DwDeletePage(文書ID、ページ）)
    ''' </summary>
    ''' <param name="aArg">マクロ引数リスト</param>
    ''' <returns>置換文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        If 2 <> aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Dim lDocId As String = aArg.Item(0)
        Dim lPage As UInteger
        ' UInteger.TryParse rejects signs, non-digits and empty text, so a negative page never
        ' reaches the library.
        If Not UInteger.TryParse(aArg.Item(1), lPage) Then
            Throw New AppException(String.Format("{0}マクロの引数(ページ)は正の整数を指定してください。", mMacroName))
        End If

        mMacroClass.ExistsXdwOpenProc(lDocId)

        Try
            ' A parsed value above Integer.MaxValue makes CInt throw OverflowException, which the
            ' general handler turns into an AppException.
            mMacroClass.AppMacro.DataManager.GetDocuWorks().Documents(lDocId).Pages.Remove(CInt(lPage))
            mMacroClass.OutputMessage(String.Format("Page {0}を削除しました。", lPage))
            Return ""
        Catch ex As DocuWorksException
            mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

    End Function
End Class

' ドキュメントの任意ページへの挿入（#DwInsertDocument(文書ID、ページ,挿入文書パス）)
Public Class MacroMethod_DwInsertDocument
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理 #DwInsertDocument(文書ID、ページ,挿入文書パス）)
    ''' </summary>
    ''' <param name="aArg">マクロ引数リスト</param>
    ''' <returns>置換文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        If 3 <> aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は3個指定してください。", mMacroName))
        End If

        Dim lDocId As String = aArg.Item(0)
        Dim lPage As UInteger
        ' "BOTTOM" must match exactly in upper case; otherwise the page must parse as UInteger.
        ' The document is not yet read, because the page count is only needed inside the Try.
        If "BOTTOM" <> aArg.Item(1) AndAlso Not UInteger.TryParse(aArg.Item(1), lPage) Then
            Throw New AppException(String.Format("{0}マクロの引数(ページ)は正の整数を指定してください。", mMacroName))
        End If

        mMacroClass.ExistsXdwOpenProc(lDocId)

        Try
            With mMacroClass.AppMacro.DataManager.GetDocuWorks()
                ' "BOTTOM" means one past the current page count. Example: a 5-page document gets
                ' the inserted file at page 6, after the last page.
                If "BOTTOM" = aArg.Item(1) Then lPage = CType(.Documents(lDocId).Info.Pages.Value + 1, UInteger)
                ' The page is converted with CInt because Pages.Insert takes an Integer; aArg(2)
                ' is the path of the file to insert.
                .Documents(lDocId).Pages.Insert(CInt(lPage), aArg.Item(2))
            End With
            mMacroClass.OutputMessage(String.Format("Page {0}に{1}を挿入しました。", lPage, aArg.Item(2)))
            Return ""
        Catch ex As DocuWorksException
            mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

    End Function
End Class

' 一括展開したTempフォルダー（#DwGetTempFolderForExtraction(文書ID））
Public Class MacroMethod_DwGetTempFolderForExtraction
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理 #DwGetTempFolderForExtraction(文書ID）)
    ''' </summary>
    ''' <param name="aArg">マクロ引数リスト</param>
    ''' <returns>置換文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        If 1 <> aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
        End If

        Dim lDocId As String = aArg.Item(0)
        mMacroClass.ExistsXdwOpenProc(lDocId)

        ' Returns the extraction work folder path from DataManager directly; with no Try, any
        ' error from that call reaches the caller unchanged.
        Return mMacroClass.AppMacro.DataManager.GetDwExtractWorkFolderByName(lDocId)
    End Function
End Class

' Tempファイル名から展開ファイル名（#DwGetFilenameOfTempFilename(文書ID, Tempファイル名)）
Public Class MacroMethod_DwGetFilenameOfTempFilename
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理 #DwGetFilenameOfTempFilename(文書ID, Tempファイル名)
    ''' </summary>
    ''' <param name="aArg">マクロ引数リスト</param>
    ''' <returns>置換文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        If 2 <> aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Dim lDocId As String = aArg.Item(0)
        Dim lTempFileName As String = aArg.Item(1)
        mMacroClass.ExistsXdwOpenProc(lDocId)

        Try
            With mMacroClass.AppMacro.DataManager.GetDocuWorks().Documents(lDocId)
                ' The document type decides which extraction collection maps the temp name:
                ' binders use ExtractDocumentFile, while documents and containers use
                ' ExtractOriginalDataFile.
                Select Case .Info.DocType.Value
                    Case BelvoRo.DocuWorksAPI.XDW_DT.XDW_DT_BINDER
                        Return .ExtractDocumentFile.OriginalFileNameOfExtractFileName(lTempFileName)
                    Case BelvoRo.DocuWorksAPI.XDW_DT.XDW_DT_DOCUMENT _
                            , BelvoRo.DocuWorksAPI.XDW_DT.XDW_DT_CONTAINER
                        Return .ExtractOriginalDataFile.OriginalFileNameOfExtractFileName(lTempFileName)
                    Case Else
                End Select
            End With
        Catch ex As DocuWorksException
            ' Unlike most of the macros here, a library error is not passed to
            ' DocuWorksExceptionProc; its ErrorMessageSituation text becomes part of an
            ' AppException.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.ErrorMessageSituation))
        End Try

        ' Reached only when no Case returned, that is, for document types that have no extraction
        ' collection.
        Throw New AppException(String.Format("{0}マクロでエラーが発生しました。オープン中のドキュメントは、文書内ファイルが展開できるファイル形式ではありません。", mMacroName))
    End Function
End Class

' N番目の文書内ファイルのTempファイル名（#DwGetTempFilenameByNumber(文書ID, 文書番号)）
Public Class MacroMethod_DwGetTempFilenameByNumber
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理 #DwGetTempFilenameByNumber(文書ID, 文書番号)
    ''' </summary>
    ''' <param name="aArg">マクロ引数リスト</param>
    ''' <returns>置換文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        If 2 <> aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Dim lDocId As String = aArg.Item(0)
        Dim lFileNo As UInteger
        If Not UInteger.TryParse(aArg.Item(1), lFileNo) Then
            Throw New AppException(String.Format("{0}マクロの引数(文書番号)は正の整数を指定してください。", mMacroName))
        End If

        mMacroClass.ExistsXdwOpenProc(lDocId)

        ' No Try surrounds this block, so library errors, including an out-of-range file number,
        ' reach the caller unwrapped.
        With mMacroClass.AppMacro.DataManager.GetDocuWorks().Documents(lDocId)
            Select Case .Info.DocType.Value
                Case BelvoRo.DocuWorksAPI.XDW_DT.XDW_DT_BINDER
                    ' The number is passed through CInt to FileNames as it stands; the result is
                    ' the extracted temp file name, not the original name.
                    Return .ExtractDocumentFile.FileNames(CInt(lFileNo)).ExtractFileName
                Case BelvoRo.DocuWorksAPI.XDW_DT.XDW_DT_DOCUMENT _
                        , BelvoRo.DocuWorksAPI.XDW_DT.XDW_DT_CONTAINER
                    Return .ExtractOriginalDataFile.FileNames(CInt(lFileNo)).ExtractFileName
            End Select
        End With

        ' Reached only for document types other than binder, document or container.
        Throw New AppException("オープン中のドキュメントは、文書内ファイルが展開できるファイル形式ではありません。")
    End Function
End Class

' N番目の文書内ファイル名（#DwGetFilenameInsideByNumber(文書ID, 文書番号)）
Public Class MacroMethod_DwGetFilenameInsideByNumber
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理 #DwGetFilenameInsideByNumber(文書ID, 文書番号)
    ''' </summary>
    ''' <param name="aArg">マクロ引数リスト</param>
    ''' <returns>置換文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        If 2 <> aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Dim lDocId As String = aArg.Item(0)
        Dim lFileNo As UInteger
        If Not UInteger.TryParse(aArg.Item(1), lFileNo) Then
            Throw New AppException(String.Format("{0}マクロの引数(文書番号)は正の整数を指定してください。", mMacroName))
        End If

        mMacroClass.ExistsXdwOpenProc(lDocId)

        ' Same type dispatch as DwGetTempFilenameByNumber, but returns OriginalFileName, the name
        ' the file had inside the document.
        With mMacroClass.AppMacro.DataManager.GetDocuWorks().Documents(lDocId)
            Select Case .Info.DocType.Value
                Case BelvoRo.DocuWorksAPI.XDW_DT.XDW_DT_BINDER
                    Return .ExtractDocumentFile.FileNames(CInt(lFileNo)).OriginalFileName
                Case BelvoRo.DocuWorksAPI.XDW_DT.XDW_DT_DOCUMENT _
                        , BelvoRo.DocuWorksAPI.XDW_DT.XDW_DT_CONTAINER
                    Return .ExtractOriginalDataFile.FileNames(CInt(lFileNo)).OriginalFileName
            End Select
        End With

        Throw New AppException("オープン中のドキュメントは、文書内ファイルが展開できるファイル形式ではありません。")
    End Function
End Class


' サムネイルイメージ保存（#DwThumbnailImage( #page=ページ番号（省略可）, 保存先図面フルパス）)
Public Class MacroMethod_DwThumbnailImage
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロ処理 #DwThumbnailImage( #page=ページ番号（省略可）, 保存先図面フルパス）)
    ''' </summary>
    ''' <param name="aArg">マクロ引数リスト</param>
    ''' <returns>置換文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        Dim lImgFullPathFromDwToImage As String = ""
        Dim lDocId As String = ""
        Dim lvalidPageNumber As Integer = 0
        Dim lMacroPage As DocuWorksPage = Nothing
        Dim lFlg As Integer

        ' ページ番号（省略可）を取得
        mMacroClass.PageCommon(aArg, lDocId, lvalidPageNumber, lMacroPage, lFlg, 2)

        ' The allowed count depends on whether the first argument is "#page" (any case): four with
        ' it, two without. lMacroPage and lFlg are read after the PageCommon call, so that call
        ' must set them; lFlg gives the index of the output path argument.
        If aArg(0).ToLower() = "#page" Then
            If 4 <> aArg.Count Then
                Throw New AppException(String.Format("#Pageを指定した場合は{0}マクロの引数は4個指定してください。", mMacroName))
            End If
        Else
            If 2 <> aArg.Count Then
                Throw New AppException(String.Format("#Pageを省略した場合は{0}マクロの引数は2個指定してください。", mMacroName))
            End If
        End If

        ' 保存先図面フルパス
        lImgFullPathFromDwToImage = aArg.Item(lFlg).ToString()

        Try
            ' Writes the page thumbnail to the path taken from aArg(lFlg); the macro itself
            ' expands to "".
            lMacroPage.ToThumbnailImageFile(lImgFullPathFromDwToImage)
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
''' Copies four properties of a named annotation into a new user data thread: the annotation name in
''' the first argument, the thread name in the second.
''' </summary>
Public Class MacroMethod_DwGetAnnotationInfo
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        If aArg.Count <> 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        ' Uses ExistsXdwProc, not ExistsXdwOpenProc, because the first argument names a stored
        ' annotation rather than an open document.
        mMacroClass.ExistsXdwProc(aArg(0))

        Try
            ' The annotation is looked up by name in DataManager, not through an open document.
            Dim lDwAnotation As DocuWorksAnnotation = mMacroClass.AppMacro.DataManager.GetDwAnotationByName(aArg(0))
            With mMacroClass.AppMacro.UserData.CreateThread(aArg(1))
                ' Each value is stored in its Ja form under a fixed key, so later macros can read
                ' AnnotationType, Width, Height and ChildAnnotations by these names.
                .AddData(lDwAnotation.Info.AnnotationType.Ja, "AnnotationType")
                .AddData(lDwAnotation.Info.Width.Ja, "Width")
                .AddData(lDwAnotation.Info.Height.Ja, "Height")
                .AddData(lDwAnotation.Info.ChildAnnotations.Ja, "ChildAnnotations")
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
''' Removes one annotation, chosen by index, from a stored annotation search result, then reports
''' the removed annotation's position and type.
''' </summary>
Public Class MacroMethod_DwRemoveAnnotation
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        If aArg.Count <> 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        mMacroClass.ExistsXdwProc(aArg(0))

        Dim lAnnotationIndex As Integer
        ' Integer.TryParse accepts negative numbers; a negative or out-of-range index then fails
        ' in .Item and is wrapped by the general handler.
        If Not Integer.TryParse(aArg(1), lAnnotationIndex) Then
            Throw New AppException(String.Format("{0}マクロの引数(アノテーション番号)は数字を指定してください。", mMacroName))
        End If

        Try
            ' The name must refer to a DwAnnotationSearchResultCollection. A plain Exception is
            ' thrown so the handler below adds the macro name as an AppException.
            If Not mMacroClass.AppMacro.DataManager.ExistsTypeByName(aArg(0), AppDataManagerClass.enumObjectTypeByName.DwAnnotationSearchResultCollection) Then
                Throw New Exception(String.Format("引数の処理名は「DWアノテーション取得処理名」を指定してください。指定された処理名: {0}", aArg(0)))
            End If

            With mMacroClass.AppMacro.DataManager.GetDwAnotationSearchResultCollectionByName(aArg(0))
                ' Position and type are read before Remove, because after removal this index no
                ' longer refers to the same annotation.
                Dim lInfo As XDW_ANNOTATION_INFO = .Item(lAnnotationIndex).Info
                Dim lMsg As String = String.Format("座標({0},{1})の{2}アノテーションを削除しました。", lInfo.HorPos.Ja, lInfo.VerPos.Ja, lInfo.AnnotationType.Ja)
                ' Removal goes through the search result collection at the same index that was
                ' just read.
                .Remove(lAnnotationIndex)
                mMacroClass.OutputMessage(lMsg)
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
''' Switches annotation visibility of an open document by the given flag, then reports the state the
''' document actually reached.
''' </summary>
Public Class MacroMethod_DwShowOrHideAnnotation
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        If aArg.Count <> 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Dim lDocId As String = aArg(0)
        Dim lFlag As String = aArg(1)

        mMacroClass.ExistsXdwOpenProc(lDocId)

        Try
            With mMacroClass.AppMacro.DataManager.GetDocuWorks.Documents(lDocId)
                ' The flag text is handed to the document as it stands; reading and checking it
                ' happens inside ShowOrHideAnnotation.
                .ShowOrHideAnnotation(lFlag)
                ' The message follows the state read back from Info.ShowAnnotations, not the
                ' requested flag; a state other than hidden or shown writes no message.
                Select Case .Info.ShowAnnotations.Value
                    Case XDW_SA.XDW_SA_HIDDEN
                        mMacroClass.OutputMessage(String.Format("アノテーションを非表示にしました。", lFlag))
                    Case XDW_SA.XDW_SA_SHOWN
                        mMacroClass.OutputMessage(String.Format("アノテーションを表示するようにしました。", lFlag))
                End Select
            End With
            Return ""

        Catch ex As DocuWorksException
            mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As AppException
            ' AppException from ShowOrHideAnnotation is rethrown as is, so the general handler
            ' does not wrap it again.
            Throw ex
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Function
End Class
