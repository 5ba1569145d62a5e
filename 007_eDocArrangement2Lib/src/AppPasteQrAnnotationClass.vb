' Generates a QR code bitmap from settings in the current step's parameter tree and pastes it as a
' bitmap annotation onto a chosen page of an open DocuWorks document. Exec runs the sequence. It
' resolves the target page, validates the QR options and fills in defaults, then encodes the image
' into a temporary folder. It then fills the bitmap initial data through SetPosition and the image
' path, adds the annotation at the selected base point, and applies attributes through
' SetAttribute. Results are written to the shared data manager under this step's name. The
' temporary bitmap and folder are removed in Finally, whether or not the paste succeeded.
Imports eDocQrUty2
Imports BelvoRo
Imports BelvoRo.Data
Imports BelvoRo.File.FileApi
Imports BelvoRo.QrUtility
Imports BelvoRo.Drawing
Imports BelvoRo.Text
Imports BelvoRo.Text.Utility
Imports System.Windows.Forms
Imports System.IO
''' <summary>
''' One instance handles one paste step. It calls helpers not defined in this class, such as
''' ParseMacro, CheckInteger, CheckRange, GetDocuWorks and SetCommonAttribute.
''' </summary>
Public Class AppPasteQrAnnotationClass
    Inherits AppBaseXdwFunctionClass

    'QRコード作成ライセンスキー
    Private mLKey As String = "YOUR_QR_LICENSE_KEY"

    '定数定義
    Private Const PROC_TYPE As String = "QRコード貼り付け"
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
        ' All arguments are forwarded unchanged, and mProcType is assigned only after the base
        ' constructor has run, so this class's label is the one that remains.
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub
    '****************************************************************************
    '*  機能：処理を実行（QRコードの貼り付け）
    '*  引数：なし
    '*  戻値：なし
    '****************************************************************************
    Public Overrides Sub Exec()

        '変数定義
        Dim openReference As String 'オープンするDocuWorksファイルのファイルパス
        Dim pageNo As String        'オープンするページのページ番号(1からの連番号)
        Dim intPageNo As Integer    '指定されたページ番号を整数に変換
        Dim dwPage As DocuWorksPage
        Dim dwAnnotation As DocuWorksAnnotation
        ' This structure receives its coordinates through SetPosition and its image path after
        ' encoding, and only then is it handed to Annotations().Add.
        Dim initialData As DocuWorksAPI.XDW_AA_BITMAP_INITIAL_DATA = _
                                     New DocuWorksAPI.XDW_AA_BITMAP_INITIAL_DATA
        ' imagePath and tmpFolder start empty so that Finally can tell whether anything was
        ' created; if a failure happens before creation, they stay empty and cleanup is skipped.
        Dim imagePath As String = ""
        Dim tmpFolder As String = ""
        Dim text As String          'QRコードのテキスト
        Dim cellSize As String      'セルサイズ
        Dim intCellSize As Integer
        Dim level As QrUtilityAPI.QR_LEVEL
        Dim marginStr As String     '余白
        ' margin and dpi keep the defaults 3 and 96 when their text fields expand to an empty
        ' string.
        Dim margin As Integer = 3
        Dim dpiStr As String        'イメージファイルのdpi
        Dim dpi As Integer = 96

        Try
            ' Registers an empty annotation entry for this step before any work; only the success
            ' path registers the same name again with the created annotation.
            mData.AddObjectByName(mProcName, Nothing, AppDataManagerClass _
                                             .enumObjectTypeByName.DwAnnotation)

            ' The expanded open-reference value is used twice: to obtain the DocuWorks object and
            ' as the key into its Documents collection.
            openReference = ParseMacro(mCurrent.Thread("cboPasteAnnoQrOpenReference") _
                                               .DataValue("SelectedValue"))
            pageNo = ParseMacro(mCurrent.Thread("txtPasteAnnoQrPage") _
                                        .DataValue("Text"))
            ' CheckInteger converts the page text and raises the given message when the text is
            ' not an integer.
            intPageNo = CheckInteger(pageNo, "ページには整数を指定してください。")

            dwPage = GetDocuWorks(openReference).Documents(openReference).Pages(intPageNo)

            'テンポラリディレクトリを作る
            tmpFolder = AppCommonClass.CreateTempFolder(AppCommonClass.TempFolderName.bmp)

            With mCurrent

                text = ParseMacro(.Thread("txtPasteAnnoQrText").DataValue("Text"))
                ' Empty text after macro expansion is rejected, and the detail message shows the
                ' raw field value before expansion, so the user can see which macro produced
                ' nothing.
                If text = "" Then
                    Throw New AppException("QRコードのテキストが空文字です。") _
                        With {.TitleMessage = "DW " & PROC_TYPE & "処理でエラー", _
                              .DetailMessage = "マクロ置換前の値 [" _
                                                 & mCurrent.Thread("txtPasteAnnoQrText").DataValue("Text") _
                                                 & "]"}
                End If

                cellSize = ParseMacro(.Thread("txtPasteAnnoQrCellSize").DataValue("Text"))
                ' With a blank cell size, intCellSize keeps its initial 0, and that 0 is what
                ' EncodeBitmap receives.
                If cellSize <> "" Then
                    intCellSize = CheckInteger(cellSize, "セルサイズには整数を指定してください。")
                End If

                ' The level is taken straight from the combo's selected value without macro
                ' expansion, so it must be a QR_LEVEL member name or numeric value; otherwise
                ' Enum.Parse throws and the Catch handles it.
                level = System.Enum.Parse(GetType(QrUtilityAPI.QR_LEVEL), _
                                          .Thread("cboPasteAnnoQrLevel").DataValue("SelectedValue"))

                marginStr = ParseMacro(.Thread("txtPasteAnnoQrMargin").DataValue("Text"))
                If marginStr <> "" Then
                    margin = CheckInteger(marginStr, "余白には整数を指定してください。(既定値:3)")
                    ' Example: "5" passes both checks, while "150" converts as an integer but lies
                    ' outside 0 to 100 and is rejected by CheckRange.
                    CheckRange(margin, 0, 100, "余白には0～100の整数を指定してください。(既定値:3)")
                End If

                dpiStr = ParseMacro(.Thread("txtPasteAnnoQrDpi").DataValue("Text"))
                If dpiStr <> "" Then
                    dpi = CheckInteger(dpiStr, "dpiには整数を指定してください。(既定値:96)")
                    ' Example: "300" is accepted, while "0" converts as an integer but is below
                    ' the lower bound of 1.
                    CheckRange(dpi, 1, 1200, "dpiには1～1200の整数を指定してください。(既定値:96)")
                End If

            End With

            ' The name is derived from tmpFolder plus "qr.bmp", and the returned path is used both
            ' for encoding and for deletion in Finally.
            imagePath = FileSystemClass.CreateFileName(Path.Combine(tmpFolder, "qr.bmp"))
            ' A new QrUtility is built for each run with the licence key; EncodeBitmap writes the
            ' bitmap to imagePath using the validated text, cell size, level, margin and dpi.
            With New QrUtility(mLKey)
                .EncodeBitmap(imagePath, text, intCellSize, level, 1, True, margin, dpi)
            End With

            'イメージファイル座標の設定
            SetPosition(dwPage, initialData)

            ' Assigned only after encoding, so the initial data points at the bitmap that was just
            ' written.
            initialData.ImagePath.Value = imagePath

            ' GetOriginForFitOnPage converts the base-point combo value into the origin argument
            ' that Add expects.
            dwAnnotation = dwPage.Annotations() _
                                 .Add(initialData, _
                                      GetOriginForFitOnPage(mCurrent.Thread("cboPasteAnnoQrBasePoint").DataValue("SelectedValue")))

            ' Attributes are applied to the object returned by Add, so this must come after the
            ' annotation exists.
            SetAttribute(dwPage, dwAnnotation)

            mMsg.MessageOut(FormatMessage("QRコードを貼り付けました。"), "正常")
            mData.AddObjectByName(mProcName, dwAnnotation, AppDataManagerClass _
                                                           .enumObjectTypeByName.DwAnnotation)
            ' The True result is recorded only when every earlier step succeeded; a failure jumps
            ' to Catch before this line.
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)

        Catch ex As Exception
            ' Every failure in the Try, including validation and Enum.Parse errors, goes to
            ' PasteAnnotationException together with the annotation variable.
            PasteAnnotationException(ex, dwAnnotation)
        Finally
            If imagePath <> "" Then
                ' The bitmap is deleted before the folder that holds it; both helpers receive the
                ' same second argument.
                FileSystemClass.DeleteFile(imagePath, 5)
            End If
            If tmpFolder <> "" Then
                FileSystemClass.DeleteFolder(tmpFolder, 5)
            End If
        End Try

    End Sub
    '****************************************************************************
    '*  機能：アノテーション属性の設定
    '*  引数：aDwPage As DocuWorksPage                  :[In] 貼り付け先のページオブジェクト
    '*      aDwAnnotation As DocuWorksAnnotation     :[In] 生成したアノテーションオブジェクト
    '*  戻値：なし
    '****************************************************************************
    Private Sub SetAttribute(aDwPage As DocuWorksPage, _
                             aDwAnnotation As DocuWorksAnnotation)
        ' Common settings use the hold check box. FitOnPage becomes true only when the Checked
        ' value equals the string "True" exactly.
        SetCommonAttribute(aDwPage, aDwAnnotation, "chkPasteAnnoQrHold")
        '中にはめ込む
        aDwAnnotation.FitOnPage = (mCurrent.Thread("chkPasteAnnoQrInside").DataValue("Checked") = "True")

    End Sub
    '****************************************************************************
    '*  機能：アノテーション座標の設定
    '*  引数：aDwPage As DocuWorksPage                                    :[In] 貼り付け先のページオブジェクト
    '*      aInitialData As DocuWorksAPI.XDW_AA_BITMAP_INITIAL_DATA     :[In] アノテーション作成時のデータ
    '*  戻値：なし
    '****************************************************************************
    Private Overloads Sub SetPosition(aDwPage As DocuWorksPage, _
                                      aInitialData As DocuWorksAPI.XDW_AA_BITMAP_INITIAL_DATA)
        ' Reads X and Y as macro-expanded text and passes them, with the page and initial data, to
        ' the four-argument SetPosition overload.
        Dim x As String
        Dim y As String

        With mCurrent
            x = ParseMacro(.Thread("txtPasteAnnoQrX").DataValue("Text"))
            y = ParseMacro(.Thread("txtPasteAnnoQrY").DataValue("Text"))
        End With

        ' The four-argument overload receives the strings without any numeric check in this class.
        SetPosition(aDwPage, aInitialData, x, y)

    End Sub

End Class
