' Adds XDW documents listed in a user-data thread to an XBD binder, at the front or the end,
' creating the binder when the path does not exist. Size and colour are optional and used only
' when the binder is created. Every listed path is extension-checked before the binder is touched.
' Documents are placed so that their order in the binder follows key order, renamed when a name is
' given, and the binder is saved once.
Imports System.IO
Imports BelvoRo

Public Class MacroMethod_DwInsertDocumentToBinder
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String

        '引数個数チェック
        If (aArg.Count <> 3) And (aArg.Count <> 5) Then
            Throw New AppException(String.Format("{0}マクロの引数は3個または5個指定してください。", mMacroName))
        End If

        Dim lBinderFullName As String = aArg.Item(0)
        Dim lDataName As String = aArg.Item(1)
        Dim lPosition As String = aArg.Item(2)
        ' When size and colour are absent they are empty strings and pass through the same
        ' IsDefined fallback below.
        Dim lBinderSize As String = If(5 <= aArg.Count, aArg.Item(3), "")
        Dim lBinderColor As String = If(5 <= aArg.Count, aArg.Item(4), "")
        'バインダーファイル存在チェック
        Dim lExt As String = Path.GetExtension(lBinderFullName).ToLower
        If lExt <> ".xbd" Then
            Throw New AppException(String.Format("{0}マクロの引数で指定されたファイル ""{1}"" はXBDバインダーファイルではありません。", mMacroName, lBinderFullName))
        End If

        'ユーザーデータ指定
        If mMacroClass.AppMacro.UserData.Exists(lDataName) = False Then
            Throw New AppException(String.Format("{0}マクロの引数(ユーザーデータ名)で指定されたユーザーデータ""{1}""が存在しません。", mMacroName, lDataName))
        End If
        Dim lDataClass As DataClass = mMacroClass.AppMacro.UserData.Thread(lDataName)

        Dim lDocuFullNameList As New List(Of String)
        Dim lNameList As New List(Of String)

        'キー昇順で追加情報を取得
        Dim lKeys As List(Of String) = lDataClass.Key
        For Each lKey In lKeys
            Dim lDataStr As String = lDataClass.DataValue(lKey)
            ' Each value is "path|name"; for example, "c.xdw|Appendix" names the document
            ' "Appendix", and "d.xdw" with no separator leaves it unnamed.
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

        ' Any position other than "先頭" becomes "末尾", so an empty or unknown value appends.
        If (lPosition <> "先頭") AndAlso (lPosition <> "末尾") Then
            lPosition = "末尾"
        End If

        Try
            ' Decides between opening the existing binder with no initial data and creating it
            ' with the prepared initial data.
            Dim lIsExists As Boolean = File.Exists(lBinderFullName)

            Dim lInitialData As New DocuWorksAPI.XDW_BINDER_INITIAL_DATA_V10(DocuWorksAPI.XDW_BINDER_COLOR.XDW_BNDCOL_NOCOVER, DocuWorksAPI.XDW_SIZE.XDW_SIZE_A4SIZE, 15176234)
            lInitialData.BinderSize.Any = If(lInitialData.BinderSize.IsDefined(lBinderSize), lBinderSize, DocuWorksAPI.XDW_SIZE_JA.A4.ToString)
            lInitialData.BinderColor.Any = If(lInitialData.BinderColor.IsDefined(lBinderColor), lBinderColor, DocuWorksAPI.XDW_BINDER_COLOR_JA.NoClip.ToString)

            '文書の入れ替え(置き換え)をするXBDバインダーファイルの自動作成または開く
            Using lDocu As New DocuWorksDocument(lBinderFullName, Nothing, If(lIsExists = True, Nothing, lInitialData))

                '成功メッセージ
                mMacroClass.OutputMessage(String.Format("XBDバインダーファイルを{0} ""{1}""", If(lIsExists = True, "オープン", "作成"), lBinderFullName))

                '追加または挿入
                Dim lDocuNo As Integer = If(lPosition = "末尾", lDocu.Info.Documents.Value + 1, 1)

                Dim lCount As Integer
                For lCount = 0 To lDocuFullNameList.Count - 1
                    Dim lFullName As String = lDocuFullNameList(lCount)
                    Dim lName As String = lNameList(lCount)

                    If lPosition = "末尾" Then
                        lDocu.Documents.Add(lFullName, Nothing)
                    Else
                        ' Inserting at a rising position keeps the new documents in list order;
                        ' inserting each one at 1 would reverse them.
                        lDocu.Documents.Insert(lDocuNo, lFullName, Nothing)
                    End If

                    If String.IsNullOrWhiteSpace(lName) Then
                        '成功メッセージ
                        mMacroClass.OutputMessage(String.Format("XDW文書ファイルを追加 ""{0}""", lFullName))
                    Else
                        ' In both modes lDocuNo is the position where the document just landed, so
                        ' the rename applies to it.
                        lDocu.Documents(lDocuNo).Name = lName
                        lDocu.Documents.Update(lDocuNo)

                        '成功メッセージ
                        mMacroClass.OutputMessage(String.Format("XDW文書ファイルを追加 ""{0}"" ""{1}""", lFullName, lName))
                    End If
                    lDocuNo += 1
                Next

                '保存
                Dim lRetryCount As Integer = lDocu.Save

                ' Save returns the retry count, and only a nonzero count is logged.
                If 0 < lRetryCount Then
                    '成功メッセージ
                    mMacroClass.OutputMessage(String.Format("XDW文書の保存でリトライが発生しました。 {0}回リトライ", lRetryCount))
                End If

            End Using

            '成功メッセージ
            mMacroClass.OutputMessage(String.Format("XBDバインダーファイルをクローズ"))

        Catch lExcept As DocuWorksException
            ' If the DocuWorks error handler returns, the method returns an empty string.
            mMacroClass.DocuWorksExceptionProc(lExcept, "")
        Catch ex As AppException
            ' AppException passes through unchanged; other exceptions are wrapped below.
            Throw ex
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

        Return ""

    End Function

End Class
