' Returns the key of the annotation found by name through the macro's data manager, or an empty
' string when none matches. Its one argument, the annotation name, is passed to ExistsXdwProc
' before the lookup.
Imports BelvoRo

Public Class MacroMethod_DwGetAnnotationKeyForProcess
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String

        '引数個数チェック
        If (aArg.Count <> 1) Then
            Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
        End If

        'アノテーション名
        Dim lName As String = aArg.Item(0)

        'オープンされている文書か確認
        mMacroClass.ExistsXdwProc(lName)

        '指定された名前のアノテーションのキーを取得する
        Dim lKey As String = String.Empty

        Try
            Dim lAnnotation As DocuWorksAnnotation = mMacroClass.AppMacro.DataManager.GetDwAnotationByName(lName)

            ' A Nothing result leaves the key empty instead of raising an error.
            If lAnnotation IsNot Nothing Then
                lKey = lAnnotation.Key
            End If

        Catch lExcept As DocuWorksException
            mMacroClass.DocuWorksExceptionProc(lExcept, "")
        Catch ex As AppException
            Throw ex
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

        Return lKey

    End Function

End Class
