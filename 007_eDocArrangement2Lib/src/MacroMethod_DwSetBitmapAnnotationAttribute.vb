' Implements the macro that sets the position and size of an existing bitmap annotation from user
' data. Method accepts two or four arguments and lets the parent DwMacroClass resolve the
' annotation and the user-data name. It rejects annotations that are not bitmaps, then calls
' SetBitmapAnnotationAttribute in this class rather than a parent setter. DocuWorks errors go to
' the parent's handler and give an empty result; others are rethrown as AppException carrying the
' macro name.
Option Strict On
Imports BelvoRo.DocuWorksAPI
Imports BelvoRo

''' <summary>
''' 引数利用するマクロメソッド
''' </summary>
Public Class MacroMethod_DwSetBitmapAnnotationAttribute
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Parent macro object giving annotation lookup, access to AppMacro user data and error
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
    Public Overrides Function Method(ByVal aArg As System.Collections.Generic.List(Of String)) As String

        'マクロ引数を数えます。2個又は4個以外エラーとする。
        If aArg.Count <> 2 And aArg.Count <> 4 Then
            '一応エラーを出す
            Throw New AppException(String.Format("{0}マクロの引数は2個又は4個指定してください。", mMacroName))
        End If

        Dim propertyVal = ""
        Dim dwa As DocuWorksAnnotation
        Try
            ' propertyVal receives the user-data name that SetBitmapAnnotationAttribute reads
            ' below.
            dwa = mMacroClass.GetAnnotationFromSetAnnotationAttributeMacro(aArg, propertyVal)

            'アノテーションの種類がビットマップか
            If dwa.Info.AnnotationType.Value <> XDW_ANNOTATION_TYPE.XDW_AT_BITMAP Then
                Throw New AppException("アノテーションの種類がビットマップではありません。")
            End If

            SetBitmapAnnotationAttribute(propertyVal, dwa, mMacroName)
        Catch ex As DocuWorksException
            'マクロ実行は全て続行
            mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' ビットマップアノテーション属性設定
    ''' </summary>
    ''' <param name="aUserDataName">属性格納用ユーザーデータ名称</param>
    ''' <param name="aDwAnnotation">処理名称に対応するDWアノテーション</param>
    ''' <param name="aMacroName">マクロ名称</param>
    Private Sub SetBitmapAnnotationAttribute(ByVal aUserDataName As String, ByVal aDwAnnotation As DocuWorksAnnotation,
                                             ByVal aMacroName As String)

        'ユーザーデータからの設定
        If Not mMacroClass.AppMacro.UserData.Exists(aUserDataName) Then
            ' Throws AppException before any attribute changes when the named user data does not
            ' exist.
            Throw New AppException(String.Format("{0}マクロの引数(属性格納用ユーザーデータ名)で指定されたユーザーデータ""{1}""が存在しません。", mMacroName, aUserDataName))
        End If

        ' Copies up to four entries onto the annotation as Ja values: JAH to HorPos, JAV to
        ' VerPos, JAW to Width and JAL to Height. A key missing from the user data leaves that
        ' attribute untouched, so user data holding only JAW changes the width alone.
        Dim userData As DataClass = mMacroClass.AppMacro.UserData.Thread(aUserDataName)

        If userData.Exists(XDW_ATN.JAH.ToString()) Then
            CType(aDwAnnotation.Attributes.HorPos, DocuWorksAnnotationAttribute.PropertyAnnotationInfoInt).Ja = userData.DataValue(XDW_ATN.JAH.ToString())
        End If

        If userData.Exists(XDW_ATN.JAV.ToString()) Then
            CType(aDwAnnotation.Attributes.VerPos, DocuWorksAnnotationAttribute.PropertyAnnotationInfoInt).Ja = userData.DataValue(XDW_ATN.JAV.ToString())
        End If

        If userData.Exists(XDW_ATN.JAW.ToString()) Then
            CType(aDwAnnotation.Attributes.Width, DocuWorksAnnotationAttribute.PropertyAnnotationInfoInt).Ja = userData.DataValue(XDW_ATN.JAW.ToString())
        End If

        If userData.Exists(XDW_ATN.JAL.ToString()) Then
            CType(aDwAnnotation.Attributes.Height, DocuWorksAnnotationAttribute.PropertyAnnotationInfoInt).Ja = userData.DataValue(XDW_ATN.JAL.ToString())
        End If

        userData = Nothing

    End Sub

End Class
