' Sets one document attribute on a DocuWorks document, given its full path, the attribute name,
' the value and an optional type name. ExistsXdwOpenProc runs on the path first, then the
' document's Attributes entry is assigned a new Element built from the value and type text.
' DocuWorks errors are reported with the name, value and type, and execution continues to the
' empty result. Any other error becomes an AppException that repeats those three details.
Imports BelvoRo
Imports BelvoRo.DocuWorksAPI
''' <summary>
''' DwSetDocumentAttributeマクロメソッドの処理
''' </summary>
Public Class MacroMethod_DwSetDocumentAttribute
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
        If aArg.Count <> 3 And aArg.Count <> 4 Then
            Throw New AppException(String.Format("{0}マクロの引数は3個又は4個指定してください。", mMacroName))
        End If

        '文書属性名
        Dim documentFullPath As String = aArg(0)
        Dim documentAttributeName As String = aArg(1)
        Dim documentAttributeValue As String = aArg(2)
        ' Without a fourth argument, the type is the enum member name XDW_AT_STRING as text, the
        ' same form a caller passes for other types.
        Dim documentAttributeType As String = If(4 <= aArg.Count, aArg.Item(3), XDW_ATYPE.XDW_AT_STRING.ToString)

        'DocuWorksファイルのオープンチェック
        mMacroClass.ExistsXdwOpenProc(documentFullPath)
        Try
            ' The document is looked up by the same full path that was checked just before.
            mMacroClass.AppMacro.DataManager.GetDocuWorks.Documents(documentFullPath). _
                Attributes(documentAttributeName) = New DocuWorksDocumentAttribute.Element(documentAttributeValue, documentAttributeType)
            mMacroClass.OutputMessage(String.Format("文書属性({0})を設定しました。", documentAttributeName))
        Catch ex As DocuWorksException
            ' After a DocuWorks error is handled, control falls through to the final Return, so
            ' the macro still returns an empty string.
            mMacroClass.DocuWorksExceptionProc(ex, String.Format("属性名 [{0}] 値 [{1}] 型 [{2}]", documentAttributeName, documentAttributeValue, documentAttributeType))
        Catch ex As System.Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1} 属性名 [{2}] 値 [{3}] 型 [{4}]", mMacroName, ex.Message, documentAttributeName, documentAttributeValue, documentAttributeType))
        End Try

        ' Every path that returns gives an empty string; the attribute value is not echoed back.
        Return ""
    End Function
End Class
