' Resets the XDW-conversion settings controls on the config form to their defaults. Each combo box
' is filled through an eDocArrangement2Lib.ComboBoxClass wrapper: AddItem pairs a stored key with
' the Japanese text shown to the user, and BindData then selects the default by key. Text boxes
' and check boxes get literal default values. The CheckedChanged handlers run last, so the enabled
' state of dependent controls matches the check values set just before.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Partial Public Class FormConfig
	Inherits System.Windows.Forms.Form

    Private Sub InitializeControlOnConvertXdwType(ByVal vNode As TreeNode)
        Dim objComboBoxClass As eDocArrangement2Lib.ComboBoxClass

        '変換先
        objComboBoxClass = New eDocArrangement2Lib.ComboBoxClass(cboConvertXdwTargetFile)
        ' The first argument is the stored key and the second is the display text, so later code
        ' compares against "GroupFiles" or "FileName", not the label.
        objComboBoxClass.AddItem("GroupFiles", "グループ内ファイル")
        objComboBoxClass.AddItem("FileName", "ファイルを指定する")
        ' SelectType.selectedValue makes BindData pick by key, so this default must be one of the keys
        ' added just above. Change the two together.
        objComboBoxClass.BindData("FileName", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)
        '変換先フィル名
        txtConvertXdwTargetFile.Text = "{%GET(FullPathFileName)}"
        '変換後フォルダ名
        txtConvertXdwToFolder.Text = ""

        '変換後ファイル名(拡張子を除く)
        chkConvertXdwRename.Checked = True
        txtConvertXdwRename.Text = "{%GET(FileNameWithoutExtension)}.xdw"

        'サイズ(異なるイメージの時に後続ファイルをリサイズする)
        chkConvertXdwSizeFile.Checked = False
        txtConvertXdwSizeFile.Text = ""


        '自動回転
        chkConvertXdwAutoRotation.Checked = False

        '圧縮形式
        objComboBoxClass = New eDocArrangement2Lib.ComboBoxClass(cboConvertXdwCompress)
        ' The same wrapper object is reused, so the four JPEG entries here and the three MRC
        ' entries below end up in one seven-item list.
        objComboBoxClass.AddItem("NORMAL", "標準(JPEG)")
        objComboBoxClass.AddItem("LOSSLESS", "劣化無し圧縮")
        objComboBoxClass.AddItem("HIGHQUALITY", "高画質(JPEG)")
        objComboBoxClass.AddItem("HIGHCOMPRESS", "高圧縮(JPEG)")

        'MRCの圧縮形式
        objComboBoxClass.AddItem("MRC_NORMAL", "標準(MRC)")
        objComboBoxClass.AddItem("MRC_HIGHQUALITY", "高画質(MRC)")
        objComboBoxClass.AddItem("MRC_HIGHCOMPRESS", "高圧縮(MRC)")

        ' BindData runs only after all seven AddItem calls, so the key "NORMAL" can be found among
        ' them.
        objComboBoxClass.BindData("NORMAL", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)

        '定型サイズ指定
        objComboBoxClass = New eDocArrangement2Lib.ComboBoxClass(cboConvertXdwSizePattern)
        objComboBoxClass.AddItem("FIT", "イメージと同じ大きさにする")
        objComboBoxClass.AddItem("FITDEF", "イメージが収まる定型サイズにする")
        objComboBoxClass.AddItem("NearSize", "最も近い定型サイズにする (縮小のみ)")
        objComboBoxClass.AddItem("NearSizeFit", "最も近い定型サイズにする (ページにフィット)")
        objComboBoxClass.AddItem("DefinitionSize", "指定のサイズにする (ページにフィット)")
        objComboBoxClass.BindData("FITDEF", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)

        '定型サイズ
        objComboBoxClass = New eDocArrangement2Lib.ComboBoxClass(cboConvertXdwSizeSelect)
        ' Each key here equals its label, so the selected value is the size name itself, including
        ' any 横 or 縦 suffix.
        objComboBoxClass.AddItem("A3", "A3")
        objComboBoxClass.AddItem("A4", "A4")
        objComboBoxClass.AddItem("A5", "A5")
        objComboBoxClass.AddItem("B4", "B4")
        objComboBoxClass.AddItem("B5", "B5")
        objComboBoxClass.AddItem("A3横", "A3横")
        objComboBoxClass.AddItem("A4横", "A4横")
        objComboBoxClass.AddItem("A5横", "A5横")
        objComboBoxClass.AddItem("B4横", "B4横")
        objComboBoxClass.AddItem("B5横", "B5横")
        objComboBoxClass.AddItem("A3縦", "A3縦")
        objComboBoxClass.AddItem("A4縦", "A4縦")
        objComboBoxClass.AddItem("A5縦", "A5縦")
        objComboBoxClass.AddItem("B4縦", "B4縦")
        objComboBoxClass.AddItem("B5縦", "B5縦")
        objComboBoxClass.BindData("A4", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)

        '上書き
        objComboBoxClass = New eDocArrangement2Lib.ComboBoxClass(cboConvertXdwOverlap)
        ' Only two choices exist, so a name clash gives either a sequence number (the default) or
        ' an overwrite.
        objComboBoxClass.AddItem("AddSeqNo", "ファイル名に連番を付与する")
        objComboBoxClass.AddItem("OverWrite", "上書きする")
        objComboBoxClass.BindData("AddSeqNo", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)
        'XDW変換後ファイル名の有効無効
        Call chkConvertXdwRename_CheckedChanged(chkConvertXdwRename, Nothing)
        'サイズ(異なるイメージの時に後続ファイルをリサイズする) の有効無効
        Call chkConvertXdwSizeFile_CheckedChanged(chkConvertXdwSizeFile, Nothing)

        '後工程でファイル名にユーザー定義文字列を設定する
        chkConvertXdwSetFileNameToUserData.Checked = False

        chkConvertXdwBeforePdfToImage.Checked = True   '高精細PDFを画像化してPDFを作成する
        ' The DPI is kept as text, so any numeric check happens wherever this value is read.
        txtConvertXdwBeforePdfToImageDpi.Text = "200"
        chkConvertXdwBeforePdfToImageAntiAliasingText.Checked = False  'アンチエイリアス    (テキスト)
        chkConvertXdwBeforePdfToImageAntiAliasingImage.Checked = False 'アンチエイリアス    (イメージ)
        chkConvertXdwBeforePdfToImageAntiAliasingPath.Checked = False  'アンチエイリアス (ベクトル図形)

        Call chkConvertXdwSizeFile_CheckedChanged(chkConvertXdwSizeFile, Nothing)
    End Sub
End Class
