' Implements the macro that moves an existing annotation by writing new horizontal and vertical
' values. Method resolves the annotation in one of three ways, chosen by the argument count and
' the first argument. It then writes the two values to the Any field of the annotation's HorPos
' and VerPos attributes. Every lookup goes through the AppMacro data manager, and the method
' returns an empty string when it completes.
Option Strict On
Imports BelvoRo.DocuWorksAPI
Imports BelvoRo

''' <summary>
''' 引数利用するマクロメソッド
''' </summary>
Public Class MacroMethod_DwSetAnnotationPosition
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Parent macro object giving access to AppMacro and DocuWorks error handling; it is set only
    ''' in the constructor.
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
    ''' 第一引数にアノテーション処理名を取り、指定したアノテーションの位置を変更する
    ''' </remarks>
    Public Overrides Function Method(ByVal aArg As System.Collections.Generic.List(Of String)) As String
        If aArg.Count <> 3 And aArg.Count <> 5 Then
            '一応エラーを出す
            Throw New AppException(String.Format("{0}マクロの引数は3個又は5個指定してください。", mMacroName))
        End If
        Try
            Dim dwa As DocuWorksAnnotation
            Dim prNo As String
            Dim prKey As String
            Dim appMacro As AppMacroClass = mMacroClass.AppMacro

            ' Five arguments are a selector (#AnnoNo or #AnnoKey), a parent name, an index or key,
            ' and then the horizontal and vertical values. prNo and prKey hold those two values
            ' despite their names.
            If aArg.Count = 5 Then
                prNo = aArg.Item(3)
                prKey = aArg.Item(4)
                If aArg.Item(0) = "#AnnoNo" Then
                    Dim parentName As String = aArg.Item(1)
                    Dim annoNoStr As String = aArg.Item(2)
                    If Not appMacro.DataManager.ExistsTypeByName(parentName, AppDataManagerClass.enumObjectTypeByName.DwAnnotationSearchResultCollection) Then
                        Throw New AppException(String.Format("引数の処理名は「DWアノテーション取得処理名」を指定してください。指定された処理名: {0}", aArg.Item(1)))
                    End If
                    Dim dwsra = appMacro.DataManager.GetDwAnotationSearchResultCollectionByName(parentName)
                    Dim annoNo As Integer
                    ' The index must parse as an integer: "2" selects item 2 of the search result
                    ' collection, while "2a" is rejected.
                    If Not Integer.TryParse(annoNoStr, annoNo) Then
                        Throw New AppException("アノテーション番号は整数を指定してください。")
                    End If
                    dwa = dwsra.Item(annoNo)
                ElseIf aArg.Item(0) = "#AnnoKey" Then
                    Dim parentName As String = aArg.Item(1)
                    Dim parentKey As String = aArg.Item(2)
                    ' With #AnnoKey the parent may be either a search result collection or an open
                    ' document. For a document, only page 1 is searched for the key.
                    If appMacro.DataManager.ExistsTypeByName(parentName, AppDataManagerClass.enumObjectTypeByName.DwAnnotationSearchResultCollection) Then
                        dwa = appMacro.DataManager.GetDwAnotationSearchResultCollectionByName(parentName).Item(parentKey)
                    Else
                        Dim dw As DocuWorks = appMacro.DataManager.GetDocuWorks()
                        If Not dw.Documents.ContainsKey(parentName) Then
                            Throw New AppException(String.Format("引数の処理名は「DWアノテーション取得処理名」または「XDW文章オープン処理名」を指定してください。指定された処理名: {0}", parentName))
                        Else
                            dwa = dw.Documents.Item(parentName).Pages(1).Annotations.Item(parentKey)
                        End If
                    End If
                Else
                    ' This plain Exception, like any other exception that is not a
                    ' DocuWorksException, is rewrapped as AppException with the macro name by the
                    ' handler below.
                    Throw New Exception("マクロの引数が5つの場合は、1つめの引数には #AnnoNo または #AnnoKey を指定する必要があります。")
                End If
            Else
                ' Three arguments are a process name, a horizontal value and a vertical value,
                ' e.g. (Anno1, 1000, 2000). A DocuWorks object must exist in the data manager and
                ' the process name must be registered.
                Dim prName = aArg.Item(0)
                prNo = aArg.Item(1)
                prKey = aArg.Item(2)

                If appMacro.DataManager.ExistsTypeByName("", AppDataManagerClass.enumObjectTypeByName.DocuWorks) Then
                    If Not appMacro.DataManager.ExistsProcName(prName) Then
                        Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""", mMacroName, prName))
                    End If
                Else
                    Throw New AppException(String.Format("{0}マクロを使用する場合はXDW文書オープンが必要です。", mMacroName))
                End If
                dwa = appMacro.DataManager.GetDwAnotationByName(prName)
            End If

            ' The raw argument strings are assigned to Any; this method makes no numeric check on
            ' them.
            CType(dwa.Attributes.HorPos, DocuWorksAnnotationAttribute.PropertyAnnotationInfoInt).Any = prNo
            CType(dwa.Attributes.VerPos, DocuWorksAnnotationAttribute.PropertyAnnotationInfoInt).Any = prKey
        Catch ex As DocuWorksException
            'マクロ実行は全て続行
            mMacroClass.DocuWorksExceptionProc(ex, "")
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

        Return ""

    End Function

End Class
