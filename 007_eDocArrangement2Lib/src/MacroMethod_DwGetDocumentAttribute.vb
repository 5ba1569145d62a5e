' Reads one document attribute from a DocuWorks document for a macro call and returns its value as
' text. The arguments are the document's full path, the attribute name and an optional mode for a
' missing attribute. The mode is either "エラー" (the default), which throws, or "空文字返却", which
' returns an empty string. ExistsXdwOpenProc is called on the path before the attribute lookup.
Imports BelvoRo
Imports BelvoRo.DocuWorksAPI
''' <summary>
''' DwGetDocumentAttributeマクロメソッドの処理
''' </summary>
Public Class MacroMethod_DwGetDocumentAttribute
    Inherits BaseMacroMethodClass
    Dim mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    '''-------------------------------------------------------------------------
    '''<summary>マクロの処理をする。</summary>
    '''<param name="aArg">マクロの引数</param>
    '''<remarks></remarks>
    '''-------------------------------------------------------------------------
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        '引数の個数チェック
        If Not (2 <= aArg.Count AndAlso aArg.Count <= 3) Then
            Throw New AppException(String.Format("{0}マクロの引数は2～3個指定してください。", mMacroName))
        End If

        '文書属性名
        Const strDefaultCommand As String = "エラー"


        Dim strSrcDocNameFullPath As String = aArg(0)
        Dim strAttributeName As String = aArg(1)
        ' With only two arguments, the mode falls back to "エラー", so a missing attribute throws by
        ' default.
        Dim strDefault As String = If(2 < aArg.Count, aArg(2), strDefaultCommand)

        ' Any other mode text is rejected here, before the document is touched.
        If strDefault <> "エラー" AndAlso strDefault <> "空文字返却" Then
            Throw New System.Exception(String.Format("未定義時の処理に指定できない値です。 {0}", strDefault))
        End If


        'DocuWorksファイルのオープンチェック
        mMacroClass.ExistsXdwOpenProc(strSrcDocNameFullPath)

        Try
            Dim documentAttr As DocuWorksDocumentAttribute = mMacroClass.AppMacro.DataManager.GetDocuWorks.Documents(strSrcDocNameFullPath).Attributes
            Dim strRetValue As String = String.Empty
            ' If the attribute is missing in "空文字返却" mode, neither branch runs and the empty
            ' initial value is returned.
            If documentAttr.ContainsKey(strAttributeName) Then
                strRetValue = documentAttr(strAttributeName).Value
            ElseIf strDefault = strDefaultCommand Then
                Throw New AppException(String.Format("{0}マクロで指定された文書属性({1})が見つかりません。", mMacroName, strAttributeName))
            End If
            ' The success message is written even when an empty string is returned for a missing
            ' attribute.
            mMacroClass.OutputMessage(String.Format("文書属性({0})を取得しました。", strAttributeName))
            Return strRetValue
        Catch ex As DocuWorksException
            mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As AppException
            ' AppException is rethrown as it is, so the not-found message is not wrapped again by
            ' the generic handler below.
            Throw ex
        Catch ex As System.Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Function
End Class
