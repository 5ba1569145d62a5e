' Removes documents from an existing XBD binder by 1-based position, reading the positions from a
' user-data thread's values. All checks and the position set are completed before the binder is
' opened. Positions are then removed from last to first, and the binder is saved once. Returns an
' empty string.
Imports System.IO
Imports BelvoRo

Public Class MacroMethod_DwDeleteDocumentInBinder
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String

        '引数個数チェック
        If aArg.Count <> 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Dim lBinderFullName As String = aArg.Item(0)
        Dim lDataName As String = aArg.Item(1)

        'バインダーファイル存在チェック
        Dim lExt As String = Path.GetExtension(lBinderFullName).ToLower
        If lExt <> ".xbd" Then
            Throw New AppException(String.Format("{0}マクロの引数で指定されたファイル ""{1}"" はXBDバインダーファイルではありません。", mMacroName, lBinderFullName))
        End If
        If File.Exists(lBinderFullName) = False Then
            Throw New AppException(String.Format("{0}マクロの引数で指定されたXBDバインダーファイル ""{1}"" が存在しません。", mMacroName, lBinderFullName))
        End If

        'ユーザーデータ指定
        If mMacroClass.AppMacro.UserData.Exists(lDataName) = False Then
            Throw New AppException(String.Format("{0}マクロの引数(ユーザーデータ名)で指定されたユーザーデータ""{1}""が存在しません。", mMacroName, lDataName))
        End If
        Dim lDataClass As DataClass = mMacroClass.AppMacro.UserData.Thread(lDataName)

        ' Used as a set of positions, so duplicate values in the user data collapse into one
        ' entry.
        Dim lDocuNoList As New Dictionary(Of Integer, Boolean)

        'キー昇順で削除する文書番号を取得
        Dim lKeys As List(Of String) = lDataClass.Key
        For Each lKey In lKeys
            Dim lDataStr As String = lDataClass.DataValue(lKey)
            Dim lNo As Integer = 0
            ' Non-integer, zero and negative values are skipped silently; for example, "3", "x",
            ' "-1", "3" yields only position 3.
            If (Integer.TryParse(lDataStr, lNo) = True) AndAlso (0 < lNo) Then
                lDocuNoList(lNo) = True
            End If
        Next

        Try
            ' Passing Nothing as initial data opens the existing binder instead of creating one.
            Using lDocu As New DocuWorksDocument(lBinderFullName, Nothing, Nothing)

                '成功メッセージ
                mMacroClass.OutputMessage(String.Format("XBDバインダーファイルをオープン ""{0}""", lBinderFullName))

                'リストの文書を削除
                For lCount As Integer = lDocu.Info.Documents.Value To 1 Step -1
                    If lDocuNoList.ContainsKey(lCount) = True Then
                        lDocu.Documents.Remove(lCount)
                        '成功メッセージ
                        mMacroClass.OutputMessage(String.Format("XDW文書ファイルを削除 文書番号 ""{0}""", lCount))
                    End If
                Next

                ' Save returns the retry count, and only a nonzero count is logged.
                Dim lRetryCount As Integer = lDocu.Save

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
            Throw ex
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

        Return ""

    End Function

End Class
