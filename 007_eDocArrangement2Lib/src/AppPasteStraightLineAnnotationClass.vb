' Pastes a straight-line annotation onto a chosen page of an open DocuWorks document from settings
' in the current step's parameter tree. Exec fills the line's initial data with its start point
' through SetPosition and its horizontal and vertical extent through SetInitialData. It then adds
' the annotation at the selected base point, and SetAttribute styles the created line. The start
' coordinates come from the same X and Y fields twice: once for the initial data before Add, and
' again in SetPositionAttribute, which applies them to the annotation after it exists. Results go
' to the shared data manager under this step's name, and failures go to PasteAnnotationException.
Imports BelvoRo
Imports BelvoRo.Data
Imports BelvoRo.Drawing
Imports BelvoRo.Text
Imports BelvoRo.Text.Utility
''' <summary>
''' One instance handles one line-paste step, using helpers not defined in this class for macro
''' expansion, validation, positioning and DocuWorks access.
''' </summary>
Public Class AppPasteStraightLineAnnotationClass
    Inherits AppBaseXdwFunctionClass

    '定数定義
    Private Const PROC_TYPE As String = "直線貼り付け"
    '****************************************************************************
    '*  機能：コンストラクタ
    '*  引数： vAppExec As AppExecClass            :[In] 本アプリケーションクラス
    '*         vBatchKey As String                 :[In] バッチ処理キーワード
    '*         vCurrent As TreeDBClass             :[In] 一連の処理の引数の集まり
    '*         vData As AppDataManagerClass        :[In] 処理対象データ
    '*         vFileList As AppFileListClass       :[In] 処理対象ファイルリスト
    '*         vMsg As MessageControlClass         :[In] メッセージ出力クラス
    '*      vProcLevel As Integer               :[In] 処理のネストレベル
    '*  戻値：なし
    '****************************************************************************
    Public Sub New(vAppExec As AppExecClass, _
               vBatchKey As String, _
               vCurrent As TreeDBClass, _
               vData As AppDataManagerClass, _
               vFileList As AppFileListClass, _
               vMsg As MessageControlClass, _
               vProcLevel As Integer, _
               ByVal vParent As Object)
        ' Arguments are forwarded unchanged; mProcType is set afterwards, so this class's label is
        ' the one kept.
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub
    '****************************************************************************
    '*  機能：処理を実行（直線アノテーションの貼り付け）
    '*  引数：なし
    '*  戻値：なし
    '****************************************************************************
    Public Overrides Sub Exec()

        '変数定義
        Dim openReference As String 'オープンするDocuWorksファイルのファイルパス
        Dim pageNo As String        'オープンするページのページ番号(1からの連番号)
        Dim intPageNo As Integer    '指定されたページ番号を整数に変換
        Dim dwPage As DocuWorksPage
        ' Assigned only when Add returns; the same variable is passed to PasteAnnotationException
        ' on any failure.
        Dim dwAnnotation As DocuWorksAnnotation
        '直線アノテーション初期値を格納する構造体
        Dim initialData As DocuWorksAPI.XDW_AA_STRAIGHTLINE_INITIAL_DATA = _
                                     New DocuWorksAPI.XDW_AA_STRAIGHTLINE_INITIAL_DATA

        Try
            ' Registers an empty annotation entry first; only the success path registers the
            ' created line under the same name.
            mData.AddObjectByName(mProcName, Nothing, AppDataManagerClass _
                                             .enumObjectTypeByName.DwAnnotation)
            openReference = ParseMacro(mCurrent.Thread("cboPasteAnnoStraightLineOpenReference") _
                                               .DataValue("SelectedValue"))
            pageNo = ParseMacro(mCurrent.Thread("txtPasteAnnoStraightLinePage") _
                                        .DataValue("Text"))
            intPageNo = CheckInteger(pageNo, "ページには整数を指定してください。")

            ' The expanded open-reference value both selects the DocuWorks object and keys its
            ' Documents collection, and the page is picked by the integer from CheckInteger.
            dwPage = GetDocuWorks(openReference).Documents(openReference).Pages(intPageNo)

            '座標
            SetPosition(dwPage, initialData)

            '水平・垂直移動量
            SetInitialData(dwPage, initialData)

            ' The initial data already holds the start point and the two extents when Add runs;
            ' the base-point combo value becomes the origin through GetOriginForFitOnPage.
            dwAnnotation = dwPage.Annotations() _
                                 .Add(initialData, _
                                      GetOriginForFitOnPage(mCurrent.Thread("cboPasteAnnoStraightLineBasePoint").DataValue("SelectedValue")))

            ' Styling and the second application of the coordinates happen on the created object,
            ' so this must follow Add.
            SetAttribute(dwPage, dwAnnotation)

            mMsg.MessageOut(FormatMessage("直線を貼り付けました。"), _
                            "正常")

            mData.AddObjectByName(mProcName, dwAnnotation, AppDataManagerClass _
                                                           .enumObjectTypeByName.DwAnnotation)
            ' The True result is reached only if every step above succeeded.
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)

        Catch ex As Exception
            ' Any failure, including a missing extent from SetInitialData, ends here.
            PasteAnnotationException(ex, dwAnnotation)
        End Try

    End Sub
    '****************************************************************************
    '*  機能：アノテーション初期値の設定
    '*  引数：aInitialData As DocuWorksAPI.XDW_AA_STRAIGHTLINE_INITIAL_DATA     :[In] アノテーション作成時のデータ
    '*  戻値：なし
    '****************************************************************************
    Private Sub SetInitialData(aDwPage As DocuWorksPage, _
                               aInitialData As DocuWorksAPI.XDW_AA_STRAIGHTLINE_INITIAL_DATA)
        ' Both extents are required. An empty expanded value raises AppException, and non-empty
        ' text is stored through the Ja property without a numeric check in this method.
        With mCurrent
            Dim horVec As String = ParseMacro(mCurrent.Thread("txtPasteAnnoStraightLineHorVec").DataValue("Text"))
            If horVec <> "" Then
                aInitialData.HorVec.Ja = horVec
            Else
                ' Example: a horizontal value of "50" with a vertical value of "" stores 50 and
                ' then throws on the vertical field, so Add is never reached.
                Throw New AppException("水平移動量には実数を指定してください。") _
                    With {.DetailMessage = "指定された値 [" & horVec & "]"}
            End If

            Dim verVec As String = ParseMacro(mCurrent.Thread("txtPasteAnnoStraightLineVerVec").DataValue("Text"))
            If verVec <> "" Then
                aInitialData.VerVec.Ja = verVec
            Else
                Throw New AppException("垂直移動量には実数を指定してください。") _
                    With {.DetailMessage = "指定された値 [" & verVec & "]"}
            End If
        End With
    End Sub
    '****************************************************************************
    '*  機能：アノテーション属性の設定
    '*  引数：aDwPage As DocuWorksPage                  :[In] 貼り付け先のページオブジェクト
    '*      aDwAnnotation As DocuWorksAnnotation     :[In] 生成したアノテーションオブジェクト
    '****************************************************************************
    Private Sub SetAttribute(aDwPage As DocuWorksPage, _
                             aDwAnnotation As DocuWorksAnnotation)
        ' Common settings use the hold check box. All border and arrowhead properties are then set
        ' every time; only the border width is macro-expanded, and the others take the raw control
        ' values.
        SetCommonAttribute(aDwPage, aDwAnnotation, "chkPasteAnnoStraightLineHold")
        With mCurrent
            aDwAnnotation.Attributes.BorderWidth.Ja = ParseMacro(mCurrent.Thread("txtPasteAnnoStraightLineBorderWidth").DataValue("Text"))
            aDwAnnotation.Attributes.BorderColor.Value = .Thread("cboPasteAnnoStraightLineBorderColor").DataValue("SelectedValue")
            ' BorderTransparent receives the check box's Checked string directly through its Ja
            ' property.
            aDwAnnotation.Attributes.BorderTransparent.Ja = .Thread("chkPasteAnnoStraightLineBorderTransparent").DataValue("Checked")
            aDwAnnotation.Attributes.BorderType.Ja = .Thread("cboPasteAnnoStraightLineBorderType").DataValue("SelectedValue")
            aDwAnnotation.Attributes.ArrowheadType.Ja = .Thread("cboPasteAnnoStraightLineArrowheadType").DataValue("SelectedValue")
            aDwAnnotation.Attributes.ArrowheadStyle.Ja = .Thread("cboPasteAnnoStraightLineArrowheadStyle").DataValue("SelectedValue")
            ' Runs after the style properties and before FitOnPage, and re-reads the X and Y
            ' fields used for the initial data, so both placements use the same coordinates.
            SetPositionAttribute(aDwPage, aDwAnnotation)
        End With
        '中にはめ込む
        aDwAnnotation.FitOnPage = (mCurrent.Thread("chkPasteAnnoStraightLineInside").DataValue("Checked") = "True")

    End Sub
    '****************************************************************************
    '*  機能：アノテーション座標の設定
    '*  引数：aDwPage As DocuWorksPage                                          :[In] 貼り付け先のページオブジェクト
    '*      aInitialData As DocuWorksAPI.XDW_AA_STRAIGHTLINE_INITIAL_DATA     :[In] アノテーション作成時のデータ
    '****************************************************************************
    Private Overloads Sub SetPosition(aDwPage As DocuWorksPage, _
                                      aInitialData As DocuWorksAPI.XDW_AA_STRAIGHTLINE_INITIAL_DATA)
        ' Reads X and Y as macro-expanded text for the initial data and forwards them to the
        ' four-argument SetPosition overload.
        Dim x As String
        Dim y As String

        With mCurrent
            x = ParseMacro(.Thread("txtPasteAnnoStraightLineX").DataValue("Text"))
            y = ParseMacro(.Thread("txtPasteAnnoStraightLineY").DataValue("Text"))
        End With

        ' The strings are passed on without any numeric check in this class.
        SetPosition(aDwPage, aInitialData, x, y)

    End Sub
    '****************************************************************************
    '*  機能：アノテーション座標の設定（FARE_LEFT、ORIGIN＿LEFTなどの値設定）
    '*  引数：aDwPage As DocuWorksPage                          :[In] 貼り付け先のページオブジェクト
    '*      aAnnotation As DocuWorksAnnotation              :[In] アノテーションオブジェクト
    '****************************************************************************
    Private Overloads Sub SetPositionAttribute(aDwPage As DocuWorksPage, _
                                               aAnnotation As DocuWorksAnnotation)
        ' Reads the same X and Y fields again instead of receiving them from Exec, so each field
        ' is macro-expanded a second time.
        Dim x As String
        Dim y As String

        With mCurrent
            x = ParseMacro(.Thread("txtPasteAnnoStraightLineX").DataValue("Text"))
            y = ParseMacro(.Thread("txtPasteAnnoStraightLineY").DataValue("Text"))
        End With

        ' Forwards the page, annotation and both strings to the four-argument SetPositionAttribute
        ' overload.
        SetPositionAttribute(aDwPage, aAnnotation, x, y)

    End Sub


End Class
