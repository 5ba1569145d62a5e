' Implements the macro that applies user-data attributes to an existing text annotation. Method
' accepts two or four arguments, and the parent DwMacroClass resolves the annotation and returns
' the user-data name in propertyVal. It rejects annotations that are not text, then calls the same
' parent text setter the paste macro uses, here with False. DocuWorks errors go to the parent's
' handler; others become AppException with the macro name.
Option Strict On
Imports BelvoRo.DocuWorksAPI
Imports BelvoRo

''' <summary>
''' 引数利用するマクロメソッド
''' </summary>
Public Class MacroMethod_DwSetTextAnnotationAttribute
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Parent macro object used for lookup, attribute setting and error handling; it is set only in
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

    ''' <summary>
    ''' マクロメソッド実行
    ''' </summary>
    ''' <remarks>
    ''' 呼び出し例〕DwSetTextAnnotationAttribute 処理名, 属性格納用ユーザーデータ名
    ''' </remarks>
    Public Overrides Function Method(ByVal aArg As System.Collections.Generic.List(Of String)) As String

        'マクロ引数を数えます。2個又は4個以外エラーとする。
        If aArg.Count <> 2 And aArg.Count <> 4 Then
            '一応エラーを出す
            Throw New AppException(String.Format("{0}マクロの引数は2個又は4個指定してください。", mMacroName))
        End If

        Dim dwa As DocuWorksAnnotation
        Dim propertyVal = ""
        Try
            dwa = mMacroClass.GetAnnotationFromSetAnnotationAttributeMacro(aArg, propertyVal)

            'アノテーションの種類がテキストか
            If dwa.Info.AnnotationType.Value <> XDW_ANNOTATION_TYPE.XDW_AT_TEXT Then
                Throw New AppException("アノテーションの種類がテキストではありません。")
            End If

            mMacroClass.SetTextAnnotationAttribute(propertyVal, dwa, False)
        Catch ex As DocuWorksException
            'マクロ実行は全て続行
            mMacroClass.DocuWorksExceptionProc(ex, "")
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

        ' Reached both on success and after a handled DocuWorks error, because that handler does
        ' not return early.
        Return ""
    End Function
End Class
