' Signs an XDW document or XBD binder on disk with a stamp-type signature and returns the integer
' result of DocuWorks.SignDocument as text. Arguments are file path, page number, horizontal
' position and vertical position.
Imports System.IO
Imports BelvoRo

Public Class MacroMethod_DwSignDocumentWithStamp
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String

        '引数個数チェック
        If aArg.Count <> 4 Then
            Throw New AppException(String.Format("{0}マクロの引数は4個指定してください。", mMacroName))
        End If

        Dim lDocuFullName As String = aArg.Item(0)
        Dim lPageNo As String = aArg.Item(1)
        Dim lHPosition As String = aArg.Item(2)
        Dim lVPosition As String = aArg.Item(3)


        '文書ファイル存在チェック
        Dim lExt As String = Path.GetExtension(lDocuFullName).ToLower
        ' Both .xdw and .xbd extensions are accepted, compared in lower case.
        If (lExt <> ".xdw") AndAlso (lExt <> ".xbd") Then
            Throw New AppException(String.Format("{0}マクロの引数で指定されたファイル ""{1}"" はXDW文書ファイルではありません。", mMacroName, lDocuFullName))
        End If
        If File.Exists(lDocuFullName) = False Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された文書ファイル ""{1}"" が存在しません。", mMacroName, lDocuFullName))
        End If

        Try

            ' Only the signature type is fixed in code. Page and positions are assigned through
            ' the Any setters from the raw argument strings, with no parsing here.
            Dim lOptions As New DocuWorksAPI.XDW_SIGNATURE_OPTION_V5

            lOptions.SignatureType.Value = DocuWorksAPI.XDW_SIGNATURE.XDW_SIGNATURE_STAMP
            lOptions.Page.Any = lPageNo
            lOptions.HorPos.Any = lHPosition
            lOptions.VerPos.Any = lVPosition

            Dim lResult As Integer = DocuWorks.SignDocument(lDocuFullName, lOptions, Nothing)

            '成功メッセージ
            mMacroClass.OutputMessage(String.Format("XDW文書ファイルに電子印鑑による署名を行いました。"))

            ' This is the normal return. The empty string at the end is reached only when a
            ' DocuWorks error is handled without throwing.
            Return lResult.ToString
        Catch lExcept As DocuWorksException
            mMacroClass.DocuWorksExceptionProc(lExcept, "")
        Catch ex As AppException
            Throw ex
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

        Return ""

    End Function

End Class
