' Implements the macro that removes one named custom attribute from an annotation. Method accepts
' two or four arguments and lets the parent DwMacroClass resolve the annotation. It picks the
' attribute name from the argument list, checks that the name exists, removes it and reports the
' result. DocuWorks errors go to the parent's handler and yield an empty string; other errors
' become AppException with the macro name.
Option Strict On
Imports BelvoRo.DocuWorksAPI
Imports BelvoRo

''' <summary>
''' 引数利用するマクロメソッド
''' </summary>
Public Class MacroMethod_DwDeleteAnnotationAttribute
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Parent macro object used for annotation lookup, output and error handling; it is set only in
    ''' the constructor.
    ''' </summary>
    Private mMacroClass As DwMacroClass

    ''' <summary>
    ''' 引数をとるメソッドのコンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">親</param>
    ''' <param name="aMacroName">マクロメソッド名</param>
    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    'コメント記載方法
    'xml documentのsummaryをオーバーライドメソッドに設定

    ''' <summary>
    ''' マクロメソッド実行
    ''' </summary>
    ''' <remarks>
    ''' 引数が指定したカスタム属性を削除します。
    ''' </remarks>
    Public Overrides Function Method(ByVal aArg As System.Collections.Generic.List(Of String)) As String
        'マクロ引数を数えます。
        If aArg.Count <> 2 And aArg.Count <> 4 Then
            '一応エラーを出す
            Throw New AppException(String.Format("{0}マクロの引数は2個又は4個指定してください。", mMacroName))
        End If

        Try
            Dim dwa As DocuWorksAnnotation
            Dim attributeName As String

            dwa = mMacroClass.GetAnnotationFromAnnotationCustomAttributeMacro(aArg)

            ' In the four-argument form the first argument is #AnnoNo or #AnnoKey and the name
            ' comes fourth; otherwise the name follows the process name. For example, (#AnnoKey,
            ' S1, K1, Memo) and (P1, Memo) both give Memo.
            If aArg.Item(0) = "#AnnoNo" Or aArg.Item(0) = "#AnnoKey" Then
                attributeName = aArg.Item(3)
            Else

                attributeName = aArg.Item(1)
            End If

            ' This exception is thrown inside the Try, so unless it is a DocuWorksException the
            ' general handler below wraps it again with the macro name.
            If Not dwa.CustomAttributes.ContainsKey(attributeName) Then
                Throw New AppException(String.Format("{0}マクロで指定された文書属性({1})が見つかりません。", mMacroName, attributeName))
            End If

            dwa.CustomAttributes.Remove(attributeName)

            mMacroClass.OutputMessage(String.Format("アノテーション属性({0})を削除しました。", attributeName))
        Catch ex As DocuWorksException
            'マクロ実行は全て続行
            mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

        Return ""
    End Function

End Class
