' Rotates one DocuWorks page by the angle text given as the macro's last argument, then logs the
' page index and angle. When the first argument is "#page" in any case, exactly four arguments are
' required, otherwise two. PageCommon selects the page and sets paramOffset to the angle argument.
' DocuWorks errors go to DocuWorksExceptionProc and yield an empty string; any other error is
' rethrown as an AppException with the macro name.
Imports BelvoRo
Imports BelvoRo.DocuWorksAPI
''' <summary>
''' DwRotatePageマクロメソッドの処理
''' </summary>
Public Class MacroMethod_DwRotatePage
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

        Dim rotate As String
        Dim paramOffset, pageIndex As Integer
        Dim pageNoString As String = ""
        Dim dwPage As DocuWorksPage = Nothing

        '引数の個数チェック
        If aArg(0).ToLower = "#page" Then
            'ページ指定有りの場合は4個
            If aArg.Count <> 4 Then
                Throw New AppException(String.Format("#Pageを指定した場合は{0}マクロの引数は4個指定してください。", mMacroName))
            End If
        Else
            'ページ指定無しの場合は2個
            If aArg.Count <> 2 Then
                Throw New AppException(String.Format("#Pageを省略した場合は{0}マクロの引数は2個指定してください。", mMacroName))
            End If
        End If
        mMacroClass.PageCommon(aArg, pageNoString, pageIndex, dwPage, paramOffset, 2)
        ' The angle is passed to Rotate as the raw argument string, without parsing it here.
        rotate = aArg(paramOffset)

        Try
            dwPage.Rotate(rotate)
            ' The message reports pageIndex as filled by PageCommon, not the page text written in
            ' the arguments.
            mMacroClass.OutputMessage(String.Format("Page:{0} 角度:{1} ページを回転しました。", pageIndex, rotate))
            Return ""
        Catch ex As DocuWorksException
            mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As System.Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

    End Function
End Class
