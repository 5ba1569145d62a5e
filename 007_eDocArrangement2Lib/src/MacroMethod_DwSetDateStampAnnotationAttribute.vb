' Implements the macro that applies user-data attributes to an existing date-stamp annotation.
' Method accepts two or four arguments, and the parent DwMacroClass resolves the annotation and
' returns the user-data name in propertyVal. After confirming the annotation type is a date stamp,
' it delegates the attribute work to the parent's date-stamp setter. DocuWorks errors go to the
' parent's handler and give an empty result; others become AppException with the macro name.
Option Strict On
Imports BelvoRo.DocuWorksAPI
Imports BelvoRo

''' <summary>
''' 引数利用するマクロメソッド
''' </summary>
Public Class MacroMethod_DwSetDateStampAnnotationAttribute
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

    'コメント記載方法
    'xml documentのsummaryをオーバーライドメソッドに設定

    ''' <summary>
    ''' マクロメソッド実行
    ''' </summary>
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

            'アノテーションの種類が日付印かを確認する
            If dwa.Info.AnnotationType.Value <> XDW_ANNOTATION_TYPE.XDW_AT_DATESTAMP Then
                Throw New AppException("アノテーションの種類が日付印ではありません。")
            End If

            ' The parent setter reads the user data named by propertyVal. False is passed here, as
            ' in the other attribute macros, while the paste macro passes True.
            mMacroClass.SetDateStampAnnotationAttribute(propertyVal, dwa, False)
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
