' Pastes a text annotation onto a chosen page of an open DocuWorks document from settings in the
' current step's parameter tree. Exec positions the annotation through SetPosition and adds it at
' the selected base point. SetAttribute then applies font, colour, wrapping, orientation, spacing
' and margins, and sets the text last. When the expanded text is empty, SetAttribute deletes the
' just-added annotation and returns a skip message; otherwise it returns an empty string, and Exec
' branches on that value. Both outcomes record the step as successful, but only a real paste
' registers the annotation object.
Imports System.Windows.Forms
Imports BelvoRo
Imports BelvoRo.Data
Imports BelvoRo.Drawing
Imports BelvoRo.Text
Imports BelvoRo.Text.Utility
''' <summary>
''' One instance handles one text-paste step, using helpers not defined in this class for macro
''' expansion, validation, positioning and annotation deletion.
''' </summary>
Public Class AppPasteTextAnnotationClass
    Inherits AppBaseXdwFunctionClass

    '定数定義
    Private Const PROC_TYPE As String = "テキスト貼り付け"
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
    '*  機能：処理を実行（テキストアノテーションの貼り付け）
    '*  引数：なし
    '*  戻値：なし
    '****************************************************************************
    Public Overrides Sub Exec()

        '変数定義
        Dim openReference As String 'オープンするDocuWorksファイルのファイルパス
        Dim pageNo As String        'オープンするページのページ番号(1からの連番号)
        Dim intPageNo As Integer    '指定されたページ番号を整数に変換
        Dim dwPage As DocuWorksPage
        ' Assigned when Add returns. After a skip, it still refers to the annotation that
        ' SetAttribute deleted, but it is not registered.
        Dim dwAnnotation As DocuWorksAnnotation
        'テキストアノテーション初期値を格納する構造体
        Dim initialData As DocuWorksAPI.XDW_AA_TEXT_INITIAL_DATA = _
                                     New DocuWorksAPI.XDW_AA_TEXT_INITIAL_DATA

        Try
            ' Registers an empty annotation entry first; a skipped paste leaves that entry empty.
            mData.AddObjectByName(mProcName, Nothing, AppDataManagerClass _
                                             .enumObjectTypeByName.DwAnnotation)
            openReference = ParseMacro(mCurrent.Thread("cboPasteAnnoTextOpenReference") _
                                               .DataValue("SelectedValue"))
            pageNo = ParseMacro(mCurrent.Thread("txtPasteAnnoTextPage") _
                                        .DataValue("Text"))
            intPageNo = CheckInteger(pageNo, "ページには整数を指定してください。")

            ' The expanded open-reference value both selects the DocuWorks object and keys its
            ' Documents collection.
            dwPage = GetDocuWorks(openReference).Documents(openReference).Pages(intPageNo)

            '座標
            SetPosition(dwPage, initialData)

            ' The annotation is created before the text is examined, so an empty text is
            ' discovered only afterwards and is handled by deletion inside SetAttribute.
            dwAnnotation = dwPage.Annotations() _
                                 .Add(initialData, _
                                      GetOriginForFitOnPage(mCurrent.Thread("cboPasteAnnoTextBasePoint").DataValue("SelectedValue")))

            ' An empty return value means the text was set; any other value is the skip message to
            ' report.
            Dim msgChange As String = SetAttribute(dwPage, dwAnnotation)
            If msgChange = String.Empty Then
                mMsg.MessageOut(FormatMessage("テキストを貼り付けました。"), _
                                "正常")
                ' Only a pasted annotation replaces the empty entry registered at the start of the
                ' step.
                mData.AddObjectByName(mProcName, dwAnnotation, AppDataManagerClass _
                                                               .enumObjectTypeByName.DwAnnotation)
            Else
                ' The skip message is reported with the same normal status as a successful paste.
                mMsg.MessageOut(FormatMessage(msgChange), "正常")
            End If
            ' True is recorded for both the pasted and the skipped case; only an exception avoids
            ' it.
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)

        Catch ex As Exception
            ' Failures from positioning, Add or any attribute setter end here.
            PasteAnnotationException(ex, dwAnnotation)
        End Try

    End Sub
    '****************************************************************************
    '*  機能：アノテーション属性の設定
    '*  引数：aDwPage As DocuWorksPage                  :[In] 貼り付け先のページオブジェクト
    '*      aDwAnnotation As DocuWorksAnnotation     :[In] 生成したアノテーションオブジェクト
    '*  戻値：スキップした場合のメッセージ（貼り付けた場合は空文字列）
    '****************************************************************************
    Private Function SetAttribute(aDwPage As DocuWorksPage, _
                                  aDwAnnotation As DocuWorksAnnotation) As String
        ' Applies every style setting to the already-added annotation, then the common settings,
        ' and finally the text, whose emptiness decides between keeping and deleting the
        ' annotation.
        With mCurrent
            'フォント設定
            If .Thread("livPasteAnnoTextFont").Exists("ListViewItem") = True Then
                With .Thread("livPasteAnnoTextFont").Thread("ListViewItem")
                    If .Exists("フォントサイズ") Then
                        aDwAnnotation.Attributes.FontSize.Ja = .Thread("フォントサイズ").Thread("SubItem").DataValue("Value")
                        aDwAnnotation.Attributes.FontName.Value = .Thread("フォント名").Thread("SubItem").DataValue("Value")
                        ' The style toggles are only ever switched on, never off, so a style not
                        ' marked "True" keeps the value the new annotation was created with.
                        If .Thread("下線").Thread("SubItem").DataValue("Value") = "True" Then
                            aDwAnnotation.Attributes.FontStyleUnderline.Value = DocuWorksAPI.XDW_TOGGLE.XDW_TOGGLE_ON
                        End If
                        If .Thread("斜体").Thread("SubItem").DataValue("Value") = "True" Then
                            aDwAnnotation.Attributes.FontStyleItalic.Value = DocuWorksAPI.XDW_TOGGLE.XDW_TOGGLE_ON
                        End If
                        If .Thread("取り消し線").Thread("SubItem").DataValue("Value") = "True" Then
                            aDwAnnotation.Attributes.FontStyleStrikeOut.Value = DocuWorksAPI.XDW_TOGGLE.XDW_TOGGLE_ON
                        End If
                        If .Thread("太字").Thread("SubItem").DataValue("Value") = "True" Then
                            aDwAnnotation.Attributes.FontStyleBold.Value = DocuWorksAPI.XDW_TOGGLE.XDW_TOGGLE_ON
                        End If
                        aDwAnnotation.Attributes.FontCharSet.Value = .Thread("文字セット").Thread("SubItem").DataValue("Value")
                    End If
                End With
            End If
            '文字色
            aDwAnnotation.Attributes.ForeColor.Value = .Thread("cboPasteAnnoTextForeColor").DataValue("SelectedValue")
            '文字の背景色
            aDwAnnotation.Attributes.BackColor.Value = .Thread("cboPasteAnnoTextBackColor").DataValue("SelectedValue")

            '反転表示 対応外

            '指定幅で折り返し
            If .Thread("chkPasteAnnoTextWordWrap").DataValue("Checked") = "True" Then
                ' Inside the wrap block, the current orientation is saved, forced to 0 while the
                ' width and height are written, and then put back.
                aDwAnnotation.Attributes.WordWrap.Value = DocuWorksAPI.XDW_WW.XDW_WW_AUTO
                Dim ori As Integer = aDwAnnotation.Attributes.TextOrientation.Value
                If ori <> 0 Then
                    aDwAnnotation.Attributes.TextOrientation.Value = 0
                End If
                aDwAnnotation.Attributes.Width.Ja = ParseMacro(mCurrent.Thread("txtPasteAnnoTextWordWrapWidth").DataValue("Text"))
                Dim heightStr As String = ParseMacro(mCurrent.Thread("txtPasteAnnoTextWordWrapHeight").DataValue("Text"))
                ' The auto-height setting is written from the Checked string and read back as a
                ' toggle. Height is written only when it ends up off; for example, unchecked with
                ' a height of "30" stores 30, while checked ignores the height field.
                aDwAnnotation.Attributes.TextAutoResizeHeight.Ja = .Thread("chkPasteAnnoTextWordWrapAutoHeight").DataValue("Checked")
                If (aDwAnnotation.Attributes.TextAutoResizeHeight.Value = DocuWorksAPI.XDW_TOGGLE.XDW_TOGGLE_OFF) Then
                    aDwAnnotation.Attributes.Height.Ja = heightStr
                End If
                ' Even after this restore, the orientation field applied just below sets the
                ' orientation again, whether or not wrapping was on.
                If ori <> 0 Then
                    aDwAnnotation.Attributes.TextOrientation.Value = ori
                End If
            End If
            'テキストの向き
            aDwAnnotation.Attributes.TextOrientation.Ja = ParseMacro(mCurrent.Thread("txtPasteAnnoTextOrientation").DataValue("Text"))
            '文字方向
            aDwAnnotation.Attributes.TextDirection.Value = .Thread("cboPasteAnnoTextDirection").DataValue("SelectedValue")
            '文字間隔
            aDwAnnotation.Attributes.TextSpacing.Ja = ParseMacro(mCurrent.Thread("txtPasteAnnoTextSpacing").DataValue("Text"))
            '行間隔
            aDwAnnotation.Attributes.LineSpace.Ja = ParseMacro(mCurrent.Thread("txtPasteAnnoTextLineSpace").DataValue("Text"))
            '上余白
            aDwAnnotation.Attributes.TextTopMargin.Ja = ParseMacro(mCurrent.Thread("txtPasteAnnoTextTopMargin").DataValue("Text"))
            '右余白
            aDwAnnotation.Attributes.TextRightMargin.Ja = ParseMacro(mCurrent.Thread("txtPasteAnnoTextRightMargin").DataValue("Text"))
            '下余白
            aDwAnnotation.Attributes.TextBottomMargin.Ja = ParseMacro(mCurrent.Thread("txtPasteAnnoTextBottomMargin").DataValue("Text"))
            '左余白
            aDwAnnotation.Attributes.TextLeftMargin.Ja = ParseMacro(mCurrent.Thread("txtPasteAnnoTextLeftMargin").DataValue("Text"))
        End With
        ' Common settings are applied after the style properties but before the text check, so
        ' they are set even on an annotation that is then deleted.
        SetCommonAttribute(aDwPage, aDwAnnotation, "chkPasteAnnoTextHold")
        'テキスト
        Dim text As String = ParseMacro(mCurrent.Thread("txtPasteAnnoTextFormat").DataValue("Text"))
        ' Empty expanded text deletes the annotation through DeleteAnnotation and returns the skip
        ' message, so in that case neither the text nor FitOnPage is set.
        If text = "" Then
            DeleteAnnotation(aDwAnnotation)
            Return "テキストが空文字列の為、テキストアノテーションの貼り付けをスキップしました。"
        Else
            aDwAnnotation.Attributes.Text.Value = text
            '中にはめ込む
            aDwAnnotation.FitOnPage = (mCurrent.Thread("chkPasteAnnoTextInside").DataValue("Checked") = "True")
            ' The empty return tells Exec that the annotation was kept and should be registered.
            Return String.Empty
        End If

    End Function
    '****************************************************************************
    '*  機能：アノテーション座標の設定
    '*  引数：aDwPage As DocuWorksPage                                   :[In] 貼り付け先のページオブジェクト
    '*      aInitialData As DocuWorksAPI.XDW_AA_TEXT_INITIAL_DATA      :[In] アノテーション作成時のデータ
    '****************************************************************************
    Private Overloads Sub SetPosition(aDwPage As DocuWorksPage, _
                                      aInitialData As DocuWorksAPI.XDW_AA_TEXT_INITIAL_DATA)
        ' Reads X and Y as macro-expanded text and forwards them, with the page and initial data,
        ' to the four-argument SetPosition overload.
        Dim x As String
        Dim y As String

        With mCurrent
            x = ParseMacro(.Thread("txtPasteAnnoTextX").DataValue("Text"))
            y = ParseMacro(.Thread("txtPasteAnnoTextY").DataValue("Text"))
        End With

        ' The strings are passed on without any numeric check in this class.
        SetPosition(aDwPage, aInitialData, x, y)

    End Sub

End Class
