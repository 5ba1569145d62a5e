' Creates a new XBD binder and can fill it with XDW documents listed in a user-data thread,
' logging each step through the owning DwMacroClass. The binder path and every listed document
' path are checked before any file is written. The binder is built with size and colour taken from
' the arguments, documents are appended and renamed in key order, and the binder is saved once.
' Returns an empty string.
Imports System.IO
Imports BelvoRo

Public Class MacroMethod_DwCreateBinder
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' The owning macro object, which supplies user data, message output and DocuWorks error
    ''' handling.
    ''' </summary>
    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' Takes binder path, size name and colour name, plus an optional user-data thread name whose
    ''' values list the documents to add.
    ''' </summary>
    Public Overrides Function Method(aArg As List(Of String)) As String

        '引数個数チェック
        If (3 > aArg.Count) OrElse (aArg.Count > 4) Then
            Throw New AppException(String.Format("{0}マクロの引数は3～4個指定してください。", mMacroName))
        End If

        Dim lBinderFullName As String = aArg.Item(0)
        Dim lBinderSize As String = aArg.Item(1)
        Dim lBinderColor As String = aArg.Item(2)
        ' Without a fourth argument this stays empty and no documents are added.
        Dim lDataName As String = If(4 <= aArg.Count, aArg.Item(3), "")

        ' Parallel lists: index i of each holds the path and display name of the i-th document to
        ' add.
        Dim lDocuFullNameList As New List(Of String)
        Dim lNameList As New List(Of String)

        'バインダーファイル存在チェック
        Dim lExt As String = Path.GetExtension(lBinderFullName).ToLower
        If lExt <> ".xbd" Then
            Throw New AppException(String.Format("{0}マクロの引数で指定されたファイル ""{1}"" はXBDバインダーファイルではありません。", mMacroName, lBinderFullName))
        End If
        ' The binder must not exist yet, because it is created below rather than opened.
        If File.Exists(lBinderFullName) = True Then
            Throw New AppException(String.Format("{0}マクロの引数で指定されたXBDバインダーファイル ""{1}"" が存在します。", mMacroName, lBinderFullName))
        End If

        If 4 <= aArg.Count Then

            'ユーザーデータ指定
            If mMacroClass.AppMacro.UserData.Exists(lDataName) = False Then
                Throw New AppException(String.Format("{0}マクロの引数(ユーザーデータ名)で指定されたユーザーデータ""{1}""が存在しません。", mMacroName, lDataName))
            End If
            Dim lDataClass As DataClass = mMacroClass.AppMacro.UserData.Thread(lDataName)

            'キー昇順で追加情報を取得
            Dim lKeys As List(Of String) = lDataClass.Key
            For Each lKey In lKeys
                Dim lDataStr As String = lDataClass.DataValue(lKey)
                ' Each value is "path|name"; for example, "a.xdw|Cover" gives path "a.xdw" and
                ' name "Cover", and "b.xdw" gives an empty name, so that document is not renamed.
                Dim lData() As String = lDataStr.Split("|"c)

                If lData.Length <> 0 Then

                    Dim lDocuFullName As String = lData(0)
                    Dim lName As String = If(1 < lData.Length, lData(1), "")

                    lDocuFullNameList.Add(lDocuFullName)
                    lNameList.Add(lName)

                    'XDW文書ファイル存在チェック
                    Dim lDocuExt As String = Path.GetExtension(lDocuFullName).ToLower
                    If lDocuExt <> ".xdw" Then
                        Throw New AppException(String.Format("{0}マクロの引数で指定された追加ファイルリストの ""{1}"" はXDW文書ファイルではありません。", mMacroName, lDocuFullName))
                    End If
                End If
            Next
        End If

        Try

            ' Starts from no-cover and A4 defaults. The next two lines take the argument's size
            ' and colour only when IsDefined accepts them, and otherwise use A4 and NoClip.
            Dim lInitialData As New DocuWorksAPI.XDW_BINDER_INITIAL_DATA_V10(DocuWorksAPI.XDW_BINDER_COLOR.XDW_BNDCOL_NOCOVER, DocuWorksAPI.XDW_SIZE.XDW_SIZE_A4SIZE, 15176234)
            lInitialData.BinderSize.Any = If(lInitialData.BinderSize.IsDefined(lBinderSize), lBinderSize, DocuWorksAPI.XDW_SIZE_JA.A4.ToString)
            lInitialData.BinderColor.Any = If(lInitialData.BinderColor.IsDefined(lBinderColor), lBinderColor, DocuWorksAPI.XDW_BINDER_COLOR_JA.NoClip.ToString)

            Dim lSendCount As Integer
            ' Passing initial data makes the constructor create the binder, and End Using closes
            ' it.
            Using lDocu As New DocuWorksDocument(lBinderFullName, Nothing, lInitialData)

                '成功メッセージ
                mMacroClass.OutputMessage(String.Format("XBDバインダーファイルを作成 ""{0}""", lBinderFullName))

                '引数で文書が指定されていれば追加
                If 0 < lDocuFullNameList.Count Then
                    ' Add appends, so in a fresh binder the n-th added document sits at position
                    ' n. lDocuNo follows that 1-based position so the rename targets it: the
                    ' second entry is at position 2.
                    Dim lDocuNo As Integer = 1
                    For lIndex As Integer = 0 To lDocuFullNameList.Count - 1
                        Dim lFullName As String = lDocuFullNameList(lIndex)
                        Dim lName As String = lNameList(lIndex)

                        lDocu.Documents.Add(lFullName, Nothing)

                        If String.IsNullOrWhiteSpace(lName) Then
                            '成功メッセージ
                            mMacroClass.OutputMessage(String.Format("XDW文書ファイルを追加 ""{0}""", lFullName))
                        Else
                            ' The name is set on the item and then applied with Update for the
                            ' same position.
                            lDocu.Documents.Item(lDocuNo).Name = lName
                            lDocu.Documents.Update(lDocuNo)

                            '成功メッセージ
                            mMacroClass.OutputMessage(String.Format("XDW文書ファイルを追加 ""{0}"" ""{1}""", lFullName, lName))
                        End If
                        lDocuNo += 1
                    Next

                End If

                '保存
                lSendCount = lDocu.Save

                ' Save returns the number of retries, and only a nonzero count is reported.
                If 0 < lSendCount Then
                    '成功メッセージ
                    mMacroClass.OutputMessage(String.Format("XDW文書の保存でリトライが発生しました。 {0}回リトライ", lSendCount))
                End If

            End Using

            '成功メッセージ
            mMacroClass.OutputMessage(String.Format("XBDバインダーファイルをクローズ"))

        Catch lExcept As DocuWorksException
            ' DocuWorks errors go to the shared handler; if it returns, the method still returns
            ' an empty string.
            mMacroClass.DocuWorksExceptionProc(lExcept, "")
        Catch ex As AppException
            ' AppException is rethrown unchanged, while any other exception is wrapped with the
            ' macro name.
            Throw ex
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

        Return ""

    End Function

End Class
