' Implements the macro that clears every custom attribute from one annotation. Method accepts one
' or three arguments and hands them to the parent DwMacroClass, which resolves the annotation. It
' then clears the annotation's CustomAttributes and reports through the parent's message output.
' DocuWorks errors go to the parent's handler and the macro returns an empty string; other errors
' are rethrown as AppException carrying the macro name.
Option Strict On
Imports BelvoRo.DocuWorksAPI
Imports BelvoRo

''' <summary>
''' 引数利用するマクロメソッド
''' </summary>
Public Class MacroMethod_DwDeleteAllAnnotationAttribute
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Parent macro object that provides annotation lookup, message output and DocuWorks error
    ''' handling; it is set only in the constructor.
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


    ''' <summary>
    ''' マクロメソッド実行
    ''' </summary>
    ''' <remarks>
    ''' 全てのアノテーション属性を削除します。
    ''' </remarks>
    Public Overrides Function Method(ByVal aArg As System.Collections.Generic.List(Of String)) As String
        'マクロ引数を数えます。
        If aArg.Count <> 1 And aArg.Count <> 3 Then
            '一応エラーを出す
            Throw New AppException(String.Format("{0}マクロの引数は1個又は3個指定してください。", mMacroName))
        End If

        Try
            Dim dwa As DocuWorksAnnotation

            dwa = mMacroClass.GetAnnotationFromAnnotationCustomAttributeMacro(aArg)

            ' Every entry is removed at once, so no attribute name is taken from the arguments.
            dwa.CustomAttributes.Clear()

            mMacroClass.OutputMessage(String.Format("全てのアノテーション属性を削除しました。"))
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
