' Pastes a rectangle annotation onto a chosen page of an open DocuWorks document, using settings
' in the current step's parameter tree. Exec resolves the page, then builds the rectangle's
' initial data in a fixed order: coordinates through SetPosition, then width and height through
' SetInitialData. After the annotation is added at the selected base point, SetAttribute applies
' hold, fill, border and fit-on-page settings to the created object. The outcome is recorded in
' the shared data manager under this step's name, and every exception goes to
' PasteAnnotationException.
Imports BelvoRo
Imports BelvoRo.Data
Imports BelvoRo.Drawing
Imports System.Windows.Forms
''' <summary>
''' One instance handles one rectangle-paste step, using helpers not defined in this class for macro
''' expansion, validation and DocuWorks access.
''' </summary>
Public Class AppPasteRectAnnotationClass
    Inherits AppBaseXdwFunctionClass

    '定数定義
    Private Const PROC_TYPE As String = "矩形貼り付け"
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
    '*  機能：処理を実行（矩形アノテーションの貼り付け）
    '*  引数：なし
    '*  戻値：なし
    '****************************************************************************
    Public Overrides Sub Exec()

        '変数定義
        Dim openReference As String 'オープンするDocuWorksファイルのファイルパス
        Dim pageNo As String        'オープンするページのページ番号(1からの連番号)
        Dim intPageNo As Integer    '指定されたページ番号を整数に変換
        Dim dwPage As DocuWorksPage
        ' Stays unassigned until Add returns, and is passed to PasteAnnotationException whichever
        ' way the Try ends.
        Dim dwAnnotation As DocuWorksAnnotation
        '矩形アノテーション初期値を格納する構造体
        Dim initialData As DocuWorksAPI.XDW_AA_RECT_INITIAL_DATA = _
                                     New DocuWorksAPI.XDW_AA_RECT_INITIAL_DATA

        Try
            ' Registers an empty annotation entry for this step first; only the success path
            ' registers the created annotation under the same name.
            mData.AddObjectByName(mProcName, Nothing, AppDataManagerClass _
                                             .enumObjectTypeByName.DwAnnotation)
            openReference = ParseMacro(mCurrent.Thread("cboPasteAnnoRectOpenReference") _
                                               .DataValue("SelectedValue"))
            pageNo = ParseMacro(mCurrent.Thread("txtPasteAnnoRectPage") _
                                        .DataValue("Text"))
            ' A page text that is not an integer raises the given message through CheckInteger and
            ' ends the step in Catch.
            intPageNo = CheckInteger(pageNo, "ページには整数を指定してください。")

            ' The expanded open-reference value both selects the DocuWorks object and keys its
            ' Documents collection.
            dwPage = GetDocuWorks(openReference).Documents(openReference).Pages(intPageNo)

            '座標
            SetPosition(dwPage, initialData)

            '幅・高さ
            SetInitialData(dwPage, initialData)

            ' The initial data must already hold the position, width and height when Add is
            ' called; the base-point combo value becomes the origin through GetOriginForFitOnPage.
            dwAnnotation = dwPage.Annotations() _
                                 .Add(initialData, _
                                      GetOriginForFitOnPage(mCurrent.Thread("cboPasteAnnoRectBasePoint").DataValue("SelectedValue")))

            ' Fill, border and fit-on-page are set on the created object, so this runs only after
            ' Add has succeeded.
            SetAttribute(dwPage, dwAnnotation)

            mMsg.MessageOut(FormatMessage("矩形を貼り付けました。"), _
                            "正常")
            mData.AddObjectByName(mProcName, dwAnnotation, AppDataManagerClass _
                                                           .enumObjectTypeByName.DwAnnotation)
            ' The True result is recorded only on the success path; a failure jumps to Catch
            ' first.
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)

        Catch ex As Exception
            ' Unlike the QR step, nothing is created on disk, so there is no Finally cleanup.
            PasteAnnotationException(ex, dwAnnotation)
        End Try

    End Sub
    '****************************************************************************
    '*  機能：アノテーション座標の設定
    '*  引数：aInitialData As DocuWorksAPI.XDW_AA_RECT_INITIAL_DATA     :[In] アノテーション作成時のデータ
    '*  戻値：なし
    '*  機能説明：幅、高さを設定する
    '****************************************************************************
    Private Sub SetInitialData(aDwPage As DocuWorksPage, _
                               aInitialData As DocuWorksAPI.XDW_AA_RECT_INITIAL_DATA)
        ' Both dimensions are required. An empty expanded value raises AppException, and non-empty
        ' text goes to the Ja property unchanged, with no numeric check in this method.
        With mCurrent
            Dim width As String = ParseMacro(mCurrent.Thread("txtPasteAnnoRectWidth").DataValue("Text"))
            ' Example: a width of "120" is stored as is, while an empty width throws before the
            ' height field is even read.
            If width <> "" Then
                aInitialData.Width.Ja = width
            Else
                Throw New AppException("幅には実数を指定してください。") _
                    With {.DetailMessage = "指定された値 [" & width & "]"}
            End If

            ' The height is read only after the width has been stored, so an empty height fails
            ' with the width already placed in the initial data.
            Dim height As String = ParseMacro(mCurrent.Thread("txtPasteAnnoRectHeight").DataValue("Text"))
            If height <> "" Then
                aInitialData.Height.Ja = height
            Else
                Throw New AppException("高さには実数を指定してください。") _
                    With {.DetailMessage = "指定された値 [" & height & "]"}
            End If
        End With
    End Sub
    '****************************************************************************
    '*  機能：アノテーション属性の設定
    '*  引数：aDwPage As DocuWorksPage                  :[In] 貼り付け先のページオブジェクト
    '*      aDwAnnotation As DocuWorksAnnotation     :[In] 生成したアノテーションオブジェクト
    '*  戻値：なし
    '*  機能説明：塗りつぶし、枠線
    '****************************************************************************
    Private Sub SetAttribute(aDwPage As DocuWorksPage, _
                             aDwAnnotation As DocuWorksAnnotation)
        ' Common settings use the hold check box and are applied before the fill and border
        ' properties.
        SetCommonAttribute(aDwPage, aDwAnnotation, "chkPasteAnnoRectHold")
        '塗りつぶし
        With mCurrent
            ' Colour and transparency are written only when fill is checked; with fill off, only
            ' FillStyle is switched off and the other fill properties keep the values the
            ' annotation was created with.
            If .Thread("chkPasteAnnoRectFill").DataValue("Checked") = "True" Then
                aDwAnnotation.Attributes.FillStyle.Value = DocuWorksAPI.XDW_TOGGLE.XDW_TOGGLE_ON
                aDwAnnotation.Attributes.FillColor.Value = .Thread("cboPasteAnnoRectFillColor").DataValue("SelectedValue")
                ' FillTransparent receives the check box's Checked string directly through its Ja
                ' property.
                aDwAnnotation.Attributes.FillTransparent.Ja = .Thread("chkPasteAnnoRectFillTransparent").DataValue("Checked")
            Else
                aDwAnnotation.Attributes.FillStyle.Value = DocuWorksAPI.XDW_TOGGLE.XDW_TOGGLE_OFF
            End If
            '枠線
            If .Thread("chkPasteAnnoRectBorder").DataValue("Checked") = "True" Then
                ' The border colour comes straight from the combo value, while the border width is
                ' macro-expanded; neither is written when the border is unchecked.
                aDwAnnotation.Attributes.BorderStyle.Value = DocuWorksAPI.XDW_TOGGLE.XDW_TOGGLE_ON
                aDwAnnotation.Attributes.BorderColor.Value = .Thread("cboPasteAnnoRectBorderColor").DataValue("SelectedValue")
                aDwAnnotation.Attributes.BorderWidth.Ja = ParseMacro(mCurrent.Thread("txtPasteAnnoRectBorderWidth").DataValue("Text"))
            Else
                ' With the border unchecked, only BorderStyle is changed.
                aDwAnnotation.Attributes.BorderStyle.Value = DocuWorksAPI.XDW_TOGGLE.XDW_TOGGLE_OFF
            End If
        End With
        '中にはめ込む
        aDwAnnotation.FitOnPage = (mCurrent.Thread("chkPasteAnnoRectInside").DataValue("Checked") = "True")

    End Sub
    '****************************************************************************
    '*  機能：アノテーション座標の設定
    '*  引数：aDwPage As DocuWorksPage                                   :[In] 貼り付け先のページオブジェクト
    '*      aInitialData As DocuWorksAPI.XDW_AA_RECT_INITIAL_DATA      :[In] アノテーション作成時のデータ
    '****************************************************************************
    Private Overloads Sub SetPosition(aDwPage As DocuWorksPage, _
                                      aInitialData As DocuWorksAPI.XDW_AA_RECT_INITIAL_DATA)
        ' Reads X and Y as macro-expanded text and forwards them with the page and initial data to
        ' the four-argument SetPosition overload.
        Dim x As String
        Dim y As String

        With mCurrent
            x = ParseMacro(.Thread("txtPasteAnnoRectX").DataValue("Text"))
            y = ParseMacro(.Thread("txtPasteAnnoRectY").DataValue("Text"))
        End With

        ' The strings are passed on without any numeric check in this class.
        SetPosition(aDwPage, aInitialData, x, y)

    End Sub

End Class
