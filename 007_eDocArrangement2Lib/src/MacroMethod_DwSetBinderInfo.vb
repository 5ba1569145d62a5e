' Changes only the size and colour of an existing XBD binder, leaving its documents alone, either
' in place or by writing the result to a new binder file. Arguments are source path, size, colour
' and an optional output path. The source must exist, and a given output path must end in .xbd and
' not exist yet. DocuWorks.SetBinderInfo does the work, and messages are logged before and after.
Imports System.IO
Imports BelvoRo

Public Class MacroMethod_DwSetBinderInfo
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String

        '引数個数チェック
        If (3 > aArg.Count) OrElse (aArg.Count > 4) Then
            Throw New AppException(String.Format("{0}マクロの引数は3個、または、4個指定してください。", mMacroName))
        End If

        Dim lFullName As String = aArg.Item(0)
        ' Size comes before colour in the arguments, but SetBinderInfo below takes colour before
        ' size.
        Dim lBinderSize As String = aArg.Item(1)
        Dim lBinderColor As String = aArg.Item(2)

        '出力先XBDバインダーファイル
        Dim lSaveFullName As String = If(4 <= aArg.Count, aArg.Item(3), "")

        'XBDバインダーファイル存在チェック
        Dim lExt As String = Path.GetExtension(lFullName).ToLower
        If lExt <> ".xbd" Then
            Throw New AppException(String.Format("{0}マクロの引数で指定されたファイル ""{1}"" はXBDバインダーファイルではありません。", mMacroName, lFullName))
        End If
        If File.Exists(lFullName) = False Then
            Throw New AppException(String.Format("{0}マクロの引数で指定されたXBDバインダーファイル ""{1}"" が存在しません。", mMacroName, lFullName))
        End If

        '出力先XBDバインダーファイル存在チェック
        If Not String.IsNullOrWhiteSpace(lSaveFullName) Then
            Dim lSaveExt As String = Path.GetExtension(lSaveFullName).ToLower
            If lSaveExt <> ".xbd" Then
                Throw New AppException(String.Format("{0}マクロの引数で指定されたファイル ""{1}"" はXBDバインダーファイルではありません。", mMacroName, lSaveFullName))
            End If
            If File.Exists(lSaveFullName) = True Then
                ' Refusing an existing output path means an earlier file is never overwritten.
                Throw New AppException(String.Format("{0}マクロの引数で指定されたファイル ""{1}"" は存在します。", mMacroName, lSaveFullName))
            End If
        End If

        Try
            'XBDバインダーファイル内の文書は操作せず、バインダー情報(色・サイズ)の設定のみを行う

            '成功メッセージ
            mMacroClass.OutputMessage(String.Format("XBDバインダーファイルをオープン ""{0}""", lFullName))


            If String.IsNullOrWhiteSpace(lSaveFullName) Then
                ' In-place overload: the source path, then colour and size.
                DocuWorks.SetBinderInfo(lFullName, lBinderColor, lBinderSize, Nothing)
            Else
                ' This overload takes the output path as its second argument, after the source
                ' path.
                DocuWorks.SetBinderInfo(lFullName, lSaveFullName, lBinderColor, lBinderSize, Nothing)
            End If

            '成功メッセージ
            mMacroClass.OutputMessage(String.Format("XBDバインダー情報を設定"))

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
