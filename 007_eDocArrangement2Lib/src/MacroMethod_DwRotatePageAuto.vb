' Straightens one DocuWorks page with the page's RotateAuto and logs the page index. The macro has
' no argument of its own, so it takes three arguments with a leading "#page" (any case) and
' exactly one otherwise. PageCommon resolves the page before the Try block, so its failures are
' not wrapped. DocuWorks errors are passed to DocuWorksExceptionProc and the macro returns an
' empty string; other exceptions become an AppException naming the macro.
Imports BelvoRo
Imports BelvoRo.DocuWorksAPI
''' <summary>
''' DwRotatePageAutoマクロメソッドの処理
''' </summary>
Public Class MacroMethod_DwRotatePageAuto
    Inherits BaseMacroMethodClass
    Dim mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    '''-------------------------------------------------------------------------
    '''<summary>マクラの処理をする。</summary>
    '''<param name="aArg">マクロの引数</param>
    '''<remarks></remarks>
    '''-------------------------------------------------------------------------
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String

        Dim paramOffset, pageIndex As Integer
        Dim pageNoString As String = ""
        Dim dwPage As DocuWorksPage = Nothing

        '引数の個数チェック
        If aArg(0).ToLower = "#page" Then
            'ページ指定有りの場合は3個
            If aArg.Count <> 3 Then
                Throw New AppException(String.Format("#Pageを指定した場合は{0}マクロの引数は3個指定してください。", mMacroName))
            End If
        Else
            'ページ指定無しの場合は1個
            If aArg.Count <> 1 Then
                Throw New AppException(String.Format("#Pageを省略した場合は{0}マクロの引数は1個指定してください。", mMacroName))
            End If
        End If
        ' Page selection happens after the count check, so a wrong count never reaches PageCommon.
        mMacroClass.PageCommon(aArg, pageNoString, pageIndex, dwPage, paramOffset, 2)

        Try
            dwPage.RotateAuto()
            ' The log reports pageIndex as filled by PageCommon, and only after RotateAuto returns
            ' without error.
            mMacroClass.OutputMessage(String.Format("Page:{0} ページを自動正立しました。", pageIndex))
            Return ""
        Catch ex As DocuWorksException
            mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As System.Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

    End Function
End Class
