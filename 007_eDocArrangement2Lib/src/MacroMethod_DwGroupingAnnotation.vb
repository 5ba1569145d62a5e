' Groups annotations on a page into one annotation and returns the new group's key. PageCommon
' resolves the page from the leading arguments, and lStartNo gives the index of the user-data
' name. That thread's values are the keys of the annotations to group, and blanks and duplicates
' are removed before Annotations.Group is called.
Imports BelvoRo

Public Class MacroMethod_DwGroupingAnnotation
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String

        ' Holds the group key; it stays empty when a DocuWorks error is handled and the handler
        ' returns.
        Dim lRet As String = ""
        Dim lDataName As String = ""

        Dim lFullName As String = ""
        Dim lDataType As Integer = 0
        Dim lPage As DocuWorksPage = Nothing
        Dim lStartNo As Integer = 0

        '引数個数チェック
        Call mMacroClass.PageCommon(aArg, lFullName, lDataType, lPage, lStartNo, 2)
        If aArg(0).ToLower = "#page" Then
            '第1引数が#Pageの場合
            If aArg.Count <> 4 Then
                Throw New AppException(String.Format("#Pageを指定した場合は{0}マクロの引数は4個指定してください。", mMacroName))
            End If
        Else
            If aArg.Count <> 2 Then
                Throw New AppException(String.Format("#Pageを省略した場合は{0}マクロの引数は2個指定してください。", mMacroName))
            End If
        End If

        lDataName = aArg.Item(lStartNo)

        Try

            '指定されたユーザーデータが存在するか確認
            Dim lDataClass As DataClass = mMacroClass.AppMacro.UserData
            ' The name must exist and be a thread; any other data type is reported as missing.
            If (lDataClass.Exists(lDataName) = False) OrElse (lDataClass.DataType(lDataName) <> DataClass.eDataType.Thread) Then
                Throw New Exception(String.Format("指定されたユーザーデータが存在しません。 {0}", lDataName))
            End If

            'ユーザーデータ内のキーと値を取得する
            Dim lTempDic As New Dictionary(Of String, Boolean)
            Dim lList As New List(Of String)

            Dim lThreadData As DataClass = lDataClass.Thread(lDataName)
            For Each lKey As String In lThreadData.Key
                Dim lValue As String = lThreadData.DataValue(lKey)
                If Not String.IsNullOrWhiteSpace(lValue) Then
                    lTempDic(lValue) = True
                End If
            Next

            For Each lKey In lTempDic.Keys
                lList.Add(lKey)
            Next

            'アノテーションをグルーピングする
            Dim lGroup As DocuWorksAnnotation = lPage.Annotations.Group(lList)

            'メッセージのログ
            mMacroClass.OutputMessage(String.Format("指定されたアノテーションをグループ化しました。"))

            'グルーピングしたアノテーションのキーを取得する
            lRet = lGroup.Key

        Catch lExcept As DocuWorksException
            ' If the DocuWorks error handler returns, the empty key is returned.
            mMacroClass.DocuWorksExceptionProc(lExcept, "")
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

        Return lRet

    End Function

End Class
