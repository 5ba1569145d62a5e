' Macro commands that act on DocuWorks documents: every class keeps a DwMacroClass reference, and
' its Method takes the macro argument list, calls the DocuWorks wrapper and returns a string
' result. The paste macros resolve the target page through PageCommon and an optional parent
' annotation through CheckAnnotationKeyFormPasteAnnotationMacro. They then add the new annotation
' either to the page or as a child of that parent. Link and barcode settings come from a named
' user data thread; the barcode macro first renders a bitmap into a work folder and writes its
' path back into that thread, then reads it again. In the paste and copy macros, a
' DocuWorksException goes to DocuWorksExceptionProc and yields an empty result, while other
' failures are wrapped in AppException carrying the macro name.
Imports System.Text.RegularExpressions
Imports BelvoRo.DocuWorksAPI
''' <summary>DW_PASTE_LINK_ANNOTATION   文書にリンクアノテーションを貼り付ける。</summary>
Public Class MacroMethod_DwPasteLinkAnnotation
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Owner macro instance that supplies page resolution, user data access, message output and
    ''' DocuWorks error handling to Method.
    ''' </summary>
    Private mMacroClass As DwMacroClass


    '''<param name="aMacroClass">マクロクラスのインスタンスへの参照</param>
    '''<param name="aMacroName">マクロ名</param>
    Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub


    '''<param name="aArg">引数</param>
    '''<returns>成功 = 追加したアノテーションのキー, 失敗 = 空文字列</returns>
    '''<exception cref="AppException">処理失敗</exception>
    Public Overrides Function Method(aArg As List(Of String)) As String

        ' Filled from user data by SetLinkAnnotationInitialData before it is passed to
        ' Annotations.Add.
        Dim mLinkInfo As XDW_AA_LINK_INITIAL_DATA = New XDW_AA_LINK_INITIAL_DATA
        Dim mStartArgIndex As Integer '   属性値の含まれる引数のスタートインデックス 
        Dim mText As String = ""
        Dim workText As String = ""
        Dim workNo As Integer = 0
        Dim fromPage As BelvoRo.DocuWorksPage = Nothing
        ' The code below relies on this call leaving fromPage set to the target page and
        ' mStartArgIndex set to the position of the user data name in aArg.
        mMacroClass.PageCommon(aArg, workText, workNo, fromPage, mStartArgIndex, 2)
        Dim dwAnno As BelvoRo.DocuWorksAnnotation
        Dim isNest As Boolean
        Dim parentAnnoIndex As Integer
        ' Sets isNest and parentAnnoIndex; when isNest is True, aArg(parentAnnoIndex) is the key
        ' of the annotation that receives the new link as a child.
        mMacroClass.CheckAnnotationKeyFormPasteAnnotationMacro(aArg, isNest, parentAnnoIndex)
        ' The argument at mStartArgIndex names the user data thread that holds the link
        ' attributes.
        mText = aArg(mStartArgIndex)
        Try
            ' The initial data carries only the position; the other attributes are applied by
            ' SetLinkAnnotationAttribute once the annotation exists.
            SetLinkAnnotationInitialData(mText, mLinkInfo)
            If isNest Then
                ' Nested case: the parent is looked up by key on the page and the link is added to
                ' its child collection; both origins are Absolute, as in the page case.
                dwAnno = fromPage.Annotations(aArg(parentAnnoIndex)).Annotations.Add(mLinkInfo, BelvoRo.DocuWorksAnnotation.ORIGIN_TYPE.Absolute, BelvoRo.DocuWorksAnnotation.ORIGIN_TYPE.Absolute, False)
            Else
                dwAnno = fromPage.Annotations.Add(mLinkInfo, BelvoRo.DocuWorksAnnotation.ORIGIN_TYPE.Absolute, BelvoRo.DocuWorksAnnotation.ORIGIN_TYPE.Absolute, False)
            End If
            ' Reads the rest of the attributes from the same user data thread and applies them to
            ' dwAnno, so it must run after Add has returned.
            mMacroClass.SetLinkAnnotationAttribute(mText, dwAnno, True)
            mMacroClass.OutputMessage(String.Format("リンクを貼り付けました。Page{0}", fromPage.No))
            ' On success the result is the new annotation key; the DocuWorksException path below
            ' returns an empty string instead.
            Return dwAnno.Key
        Catch dwEx As BelvoRo.DocuWorksException
            mMacroClass.DocuWorksExceptionProc(dwEx, "")
            Return ""
        Catch ex As Exception
            ' Any other exception, including the AppException thrown by
            ' SetLinkAnnotationInitialData, is rewrapped here with the macro name prefixed to its
            ' message.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Function


    '''<summary>ユーザーデータよりAA_LINK_INITIAL_DATA設定 </summary>
    '''<param name="aUserDataName">ユーザーデータ名</param>
    '''<param name="aInitialData">AA_LINK_INITIAL_DATA</param>
    '''<exception cref="AppException">処理失敗</exception>
    Private Sub SetLinkAnnotationInitialData(aUserDataName As String, aInitialData As XDW_AA_LINK_INITIAL_DATA)
        ' The named thread must exist; otherwise an AppException names the missing user data.
        If mMacroClass.AppMacro.UserData.Exists(aUserDataName) = False Then
            Throw New AppException(String.Format("{0}マクロの引数(属性格納用ユーザーデータ名)で指定されたユーザーデータ""{1}""が存在しません。", mMacroName, aUserDataName))
        End If
        With mMacroClass.AppMacro.UserData.Thread(aUserDataName)
            '座標
            If .Exists(XDW_ATN.XDW_ATN_AA_HORIZONTAL_POS.ToString) Then
                ' Only the horizontal and vertical positions are copied, each keyed by the XDW_ATN
                ' enum member name; a missing entry leaves that field as it was when Method
                ' created the structure.
                aInitialData.HorPos.Ja = .DataValue(XDW_ATN.XDW_ATN_AA_HORIZONTAL_POS.ToString)
            End If
            If .Exists(XDW_ATN.XDW_ATN_AA_VERTICAL_POS.ToString) Then
                aInitialData.VerPos.Ja = .DataValue(XDW_ATN.XDW_ATN_AA_VERTICAL_POS.ToString)
            End If
        End With
    End Sub

End Class
''' <summary>DW_PASTE_BARCODE_ANNOTATION   文書にバーコードを貼り付ける。</summary>
Public Class MacroMethod_DwPasteBarcodeAnnotation
    Inherits BaseMacroMethodClass
    Private mMacroClass As DwMacroClass
    ''' <summary>
    ''' Millimetre and inch factors used to turn the user data sizes, given in millimetres, into
    ''' pixel counts at the chosen dpi.
    ''' </summary>
    Private Shared ReadOnly INCH_TO_MM As Double = 25.4
    Private Shared ReadOnly MM_TO_INCH As Double = 1 / INCH_TO_MM

    '''<param name="aMacroClass">マクロクラスのインスタンスへの参照</param>
    '''<param name="aMacroName">マクロ名</param>
    Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)

        Me.mMacroClass = aMacroClass
    End Sub

    '''<summary>マクロメソッド</summary>
    '''<param name="aArg">引数</param>
    '''<returns>成功 = 追加したアノテーションのキー, 失敗 = 空文字列</returns>
    '''<exception cref="AppException">処理失敗</exception>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Used in the validation messages below and passed to SetBitmapAnnotationInitialData;
        ' mMacroName from the base class appears only in the final rewrap.
        Dim macroName As String = "DW_PASTE_BARCODE_ANNOTATION"

        ' Bitmap annotation initial data; its image path and position are filled by
        ' SetBitmapAnnotationInitialData after the barcode image has been written.
        Dim mLinkInfo As XDW_AA_BITMAP_INITIAL_DATA = New XDW_AA_BITMAP_INITIAL_DATA   '   リンクアノテーション情報
        Dim mStartArgIndex As Integer '   属性値が含まれる引数のスタートインデックス 
        Dim mText As String = ""
        Dim workText As String = ""
        Dim workNo As Integer = 0
        Dim fromPage As BelvoRo.DocuWorksPage = Nothing
        ' As in the link macro, the code below relies on fromPage and mStartArgIndex being set by
        ' this call.
        mMacroClass.PageCommon(aArg, workText, workNo, fromPage, mStartArgIndex, 2)
        Dim dwAnno As BelvoRo.DocuWorksAnnotation
        Dim isNest As Boolean
        Dim parentAnnoIndex As Integer
        mMacroClass.CheckAnnotationKeyFormPasteAnnotationMacro(aArg, isNest, parentAnnoIndex)
        mText = aArg(mStartArgIndex)
        Try
            '   ユーザーデータより必要な情報の取得
            '   ユーザーデータのチェック
            If mMacroClass.AppMacro.UserData.Exists(mText) = False OrElse mMacroClass.AppMacro.UserData.DataType(mText) <> DataClass.eDataType.Thread Then
                Throw New AppException(String.Format("{0}マクロの引数(属性格納用ユーザーデータ名)で指定されたユーザーデータ""{1}""が存在しません。", macroName, mText))
            End If
            With mMacroClass.AppMacro.UserData.Thread(mText)
                '   BarcodeType取得
                If .Exists("BarcodeType") = False OrElse .DataType("BarcodeType") <> DataClass.eDataType.Value Then
                    Throw New AppException(macroName & "マクロの引数で指定されたユーザーデータに BarcodeType が存在しません。")
                End If
                Dim type As ZXing.BarcodeFormat = ZXing.BarcodeFormat.CODE_128
                ' Uppercased so matching ignores case: "code39" and "Code39" both select CODE_39.
                Dim s As String = .DataValue("BarcodeType").ToUpper
                Select Case s
                    Case "CODE39"
                        type = ZXing.BarcodeFormat.CODE_39
                    Case "CODE128"
                        type = ZXing.BarcodeFormat.CODE_128
                    Case "NW-7", "CODABAR"
                        type = ZXing.BarcodeFormat.CODABAR
                    ' GS1-128 uses the same CODE_128 writer format; it is told apart later by
                    ' comparing s again to switch on GS1Format.
                    Case "GS1-128"
                        type = ZXing.BarcodeFormat.CODE_128
                    ' JAN and EAN-13 are aliases for EAN_13, just as NW-7 and CODABAR both select
                    ' CODABAR.
                    Case "JAN", "EAN-13"
                        type = ZXing.BarcodeFormat.EAN_13
                    Case Else
                        Throw New AppException(macroName & "マクロの引数で指定されたユーザーデータの BarcodeType に使用できない値が指定されています。 " & s)
                End Select
                '   BarcodeData取得
                If .Exists("BarcodeData") = False OrElse .DataType("BarcodeData") <> DataClass.eDataType.Value Then
                    Throw New AppException(macroName & "マクロの引数で指定されたユーザーデータに BarcodeData が存在しません。")
                End If
                Dim data As String = .DataValue("BarcodeData")
                '   Width取得
                If .Exists("Width") = False OrElse .DataType("Width") <> DataClass.eDataType.Value Then
                    Throw New AppException(macroName & "マクロの引数で指定されたユーザーデータに Width が存在しません。")
                End If
                Dim widthStr As String = .DataValue("Width")
                Dim width As Double = 0
                ' TryParse combined with Not (0 < width) rejects non-numeric text, zero and
                ' negatives; NaN also fails the comparison and is rejected.
                If Double.TryParse(widthStr, width) = False OrElse Not (0 < width) Then
                    Throw New AppException(macroName & "マクロの引数で指定されたユーザーデータの Width は0より大きい数値を指定してください。 " & widthStr)
                End If
                '   Height取得
                If .Exists("Height") = False OrElse .DataType("Height") <> DataClass.eDataType.Value Then
                    Throw New AppException(macroName & "マクロの引数で指定されたユーザーデータに Height が存在しません。")
                End If
                Dim heightStr As String = .DataValue("Height")
                Dim height As Double = 0
                If Double.TryParse(heightStr, height) = False OrElse Not (0 < height) Then
                    Throw New AppException(macroName & "マクロの引数で指定されたユーザーデータの Height は0より大きい数値を指定してください。 " & heightStr)
                End If
                '   Dpi取得 (オプション)
                Dim dpi As Double = 300
                ' Dpi defaults to 300 when the entry is absent or not a value; a present value
                ' must be positive.
                If .Exists("Dpi") AndAlso .DataType("Dpi") = DataClass.eDataType.Value Then
                    Dim dpiStr As String = .DataValue("Dpi")
                    If Double.TryParse(dpiStr, dpi) = False OrElse Not (0 < dpi) Then
                        Throw New AppException(macroName & "マクロの引数で指定されたユーザーデータの Dpi は0より大きい数値を指定してください。 " & dpiStr)
                    End If
                End If
                '   Margin取得 (オプション)
                Dim margin As Double = 0
                ' Margin defaults to 0 and, unlike the sizes, may be zero.
                If .Exists("Margin") AndAlso .DataType("Margin") = DataClass.eDataType.Value Then
                    Dim marginStr As String = .DataValue("Margin")
                    If Double.TryParse(marginStr, margin) = False OrElse Not (0 <= margin) Then
                        Throw New AppException(macroName & "マクロの引数で指定されたユーザーデータの Margin は0以上の数値を指定してください。 " & marginStr)
                    End If
                End If

                ' The bitmap file is created under the DocuWorks work folder; the annotation is
                ' added before this Using block ends, while that folder is still in use.
                Using safeFolder As New BelvoRo.DocuWorksIO.SafeWorkFolder(BelvoRo.DocuWorks.WorkFolder, "pasteBarcode")
                    Dim path As String = IO.Path.Combine(safeFolder.Path, "0.bmp")
                    Dim bw As New ZXing.BarcodeWriter
                    ' Sizes are converted from millimetres to pixels: Width 50 at 300 dpi gives 50
                    ' × (1/25.4) × 300 ≈ 590.55, which CInt rounds to 591, and Height 10 gives ≈
                    ' 118.11, so 118.
                    bw.Options = New ZXing.Common.EncodingOptions With {
                            .Width = CInt(width * MM_TO_INCH * dpi),
                            .Height = CInt(height * MM_TO_INCH * dpi),
                            .Margin = CInt(margin * MM_TO_INCH * dpi),
                            .PureBarcode = True
                        }
                    bw.Format = type
                    ' Only the GS1-128 spelling turns on GS1Format; CODE128 produces a plain Code
                    ' 128 symbol from the same writer format.
                    If s = "GS1-128" Then   'GS1-128専用処理
                        bw.Options.GS1Format = True
                    End If
                    Try
                        Using bm As System.Drawing.Bitmap = bw.Write(data)
                            ' Cloned at the same size into a 1 bit per pixel indexed format before
                            ' saving, so the stored BMP is monochrome.
                            Using bm2 As System.Drawing.Bitmap = bm.Clone(New System.Drawing.Rectangle(0, 0, bm.Width, bm.Height), System.Drawing.Imaging.PixelFormat.Format1bppIndexed)
                                ' The resolution is set to the same dpi that was used to size the
                                ' image, so the pixel count divided by the resolution gives back
                                ' the requested size in inches.
                                bm2.SetResolution(CSng(dpi), CSng(dpi))
                                bm2.Save(path, System.Drawing.Imaging.ImageFormat.Bmp)
                                AppConvertPdfClass.WriteResolution(path, bm2)
                            End Using
                        End Using
                    Catch ex As Exception When ex.Source.ToLower = "zxing" AndAlso 0 <= ex.Message.ToLower.IndexOf("bad character in input: ascii")
                        Throw New AppException(macroName & "マクロの引数で指定されたユーザーデータの BarcodeData に使用できない文字が含まれています。対象のバーコードタイプで使用可能な文字列を指定してください。 " & data)
                    End Try
                    ' Writes the generated path into the same user data thread, because
                    ' SetBitmapAnnotationInitialData reads the image path from there; the entry
                    ' remains in the thread after the macro returns.
                    .AddData(path, "ImagePath")

                    '   リンクアノテーション情報取得
                    SetBitmapAnnotationInitialData(mText, mLinkInfo, macroName)
                    ' Same nested-or-page choice as the link macro, using the key at
                    ' aArg(parentAnnoIndex) for the parent.
                    If isNest Then
                        dwAnno = fromPage.Annotations(aArg(parentAnnoIndex)).Annotations.Add(mLinkInfo, BelvoRo.DocuWorksAnnotation.ORIGIN_TYPE.Absolute, BelvoRo.DocuWorksAnnotation.ORIGIN_TYPE.Absolute, False)
                    Else
                        dwAnno = fromPage.Annotations.Add(mLinkInfo, BelvoRo.DocuWorksAnnotation.ORIGIN_TYPE.Absolute, BelvoRo.DocuWorksAnnotation.ORIGIN_TYPE.Absolute, False)
                    End If
                    '   Linkアノテーションに属性は付加しない
                End Using
            End With
            mMacroClass.OutputMessage(String.Format("バーコードを貼り付けました。Page{0}", fromPage.No))
            Return dwAnno.Key
        Catch dwEx As BelvoRo.DocuWorksException
            mMacroClass.DocuWorksExceptionProc(dwEx, "")
            Return ""
        Catch ex As Exception
            ' Validation AppExceptions thrown inside the Try are caught here as well, so their
            ' text reaches the caller prefixed by this generic error message.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Function

    '''<summary>ユーザーデータよりBitmapアノテーション初期データ設定 </summary>
    '''<param name="aUserDataName">ユーザーデータ名</param>
    '''<param name="aInitialData">AA_BITMAP_INITIAL_DATA</param>
    '''<exception cref="AppException">処理失敗</exception>
    Private Sub SetBitmapAnnotationInitialData(aUserDataName As String, aInitialData As XDW_AA_BITMAP_INITIAL_DATA, aMacroName As String)
        If mMacroClass.AppMacro.UserData.Exists(aUserDataName) = False Then
            Throw New AppException(aMacroName & "マクロの引数(属性格納用ユーザーデータ名)で指定されたユーザーデータ""" & aUserDataName & """が存在しません。")
        End If
        ' ImagePath is required, so this sub must run after Method has added it; the positions are
        ' optional and copied as in the link macro.
        With mMacroClass.AppMacro.UserData.Thread(aUserDataName)
            '   イメージファイル
            If .Exists("ImagePath") Then
                aInitialData.ImagePath.Value = .DataValue("ImagePath")
            Else
                Throw New AppException(aMacroName & "マクロの引数(属性格納用ユーザーデータ名)で指定されたユーザーデータ(" & aUserDataName & ")に""ImagePath""が存在しません。")
            End If
            '   座標
            If .Exists(XDW_ATN.XDW_ATN_AA_HORIZONTAL_POS.ToString) Then
                aInitialData.HorPos.Ja = .DataValue(XDW_ATN.XDW_ATN_AA_HORIZONTAL_POS.ToString)
            End If
            If .Exists(XDW_ATN.XDW_ATN_AA_VERTICAL_POS.ToString) Then
                aInitialData.VerPos.Ja = .DataValue(XDW_ATN.XDW_ATN_AA_VERTICAL_POS.ToString)
            End If
        End With
    End Sub


End Class

''' <summary>
''' Pastes an annotation taken from an annotation tool file at given positions on a page, optionally
''' as a child of an existing annotation; the result string is always empty.
''' </summary>
Public Class MacroMethod_DwPasteAnnotationToolFile
    Inherits BaseMacroMethodClass
    Private mMacroClass As DwMacroClass

    '''<param name="aMacroClass">マクロクラスのインスタンスへの参照</param>
    '''<param name="aMacroName">マクロ名</param>
    Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)

        Me.mMacroClass = aMacroClass
    End Sub

    '''<param name="aArg">引数</param>
    '''<returns>成功 = 追加したアノテーションのキー, 失敗 = 空文字列</returns>
    '''<exception cref="AppException">処理失敗</exception>
    Public Overrides Function Method(aArg As List(Of String)) As String
        Dim startIndex As Integer
        Dim pageType As String = ""
        Dim pageNumber As Integer = 0
        Dim fromPage As BelvoRo.DocuWorksPage = Nothing

        ' Maps each argument role to its index, because a leading #page moves every later argument
        ' forward by two.
        Dim argIndex As New Dictionary(Of String, Integer)
        Dim isNest As Boolean = False

        ' Compared case-insensitively; with #page, the remaining arguments start at index 3
        ' instead of 1.
        If aArg(0).ToLower = "#page" Then
            ' Accepts 7 or 8 arguments; with 8, isNest becomes True and the parent key is read
            ' from aArg(7).
            If aArg.Count < 7 OrElse 8 < aArg.Count Then
                Throw New AppException(String.Format("#Pageを指定した場合は{0}マクロの引数は7個指定してください。", mMacroName))
            End If
            argIndex("horPos") = 3
            argIndex("verPos") = 4
            argIndex("annotationToolFileName") = 5
            argIndex("index") = 6
            argIndex("annotationKey") = 7
            isNest = 8 <= aArg.Count
        Else
            ' Accepts 5 or 6 arguments; with 6, the parent key is read from aArg(5).
            If aArg.Count < 5 OrElse 6 < aArg.Count Then
                Throw New AppException(String.Format("#Pageを省略した場合は{0}マクロの引数は5個指定してください。", mMacroName))
            End If
            argIndex("horPos") = 1
            argIndex("verPos") = 2
            argIndex("annotationToolFileName") = 3
            argIndex("index") = 4
            argIndex("annotationKey") = 5
            isNest = 6 <= aArg.Count
        End If
        ' Only fromPage is used afterwards; the positions come from argIndex, not from startIndex.
        mMacroClass.PageCommon(aArg, pageType, pageNumber, fromPage, startIndex, 2)

        '   ページに貼付
        Dim horPos As String = aArg(argIndex("horPos"))
        Dim verPos As String = aArg(argIndex("verPos"))
        Dim annotationToolFileName As String = aArg(argIndex("annotationToolFileName"))
        ' Positions and index stay strings and are passed unchanged to AddFromAnnotationToolFile.
        Dim index As String = aArg(argIndex("index"))
        Dim parentAnnotationKey As String = If(isNest, aArg(argIndex("annotationKey")), "")
        Try
            If isNest Then
                fromPage.Annotations(parentAnnotationKey).Annotations.AddFromAnnotationToolFile(horPos, verPos, annotationToolFileName, index, BelvoRo.DocuWorksAnnotation.ORIGIN_TYPE.Absolute, BelvoRo.DocuWorksAnnotation.ORIGIN_TYPE.Absolute, False)
            Else
                fromPage.Annotations.AddFromAnnotationToolFile(horPos, verPos, annotationToolFileName, index, BelvoRo.DocuWorksAnnotation.ORIGIN_TYPE.Absolute, BelvoRo.DocuWorksAnnotation.ORIGIN_TYPE.Absolute, False)
            End If

            ' The added annotation is not captured, so both success and the DocuWorksException
            ' path return an empty string.
            Return ""
        Catch dwEx As BelvoRo.DocuWorksException
            mMacroClass.DocuWorksExceptionProc(dwEx, "")
            Return ""
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Function

End Class

''' <summary>DW_COPY_ATTRIBUTE   文書属性等をコピーします。</summary>
Public Class MacroMethod_DwCopyAttribute
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    '''<param name="aMacroClass">マクロクラスのインスタンスへの参照</param>
    '''<param name="aMacroName">マクロ名</param>
    Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)

        Me.mMacroClass = aMacroClass
    End Sub

    '''<param name="aArg">引数</param>
    '''<returns>エラーメッセージ</returns>
    '''<exception cref="AppException">処理失敗</exception>
    Public Overrides Function Method(aArg As List(Of String)) As String

        ' Exactly three arguments: the document to change, the source document name and the target
        ' list.
        If aArg.Count <> 3 Then
            '   パラメータ数のチェック
            Throw New AppException(String.Format("{0}マクロの引数は3個指定してください。", mMacroName))
        End If
        '   文書名
        Dim docName As String = aArg(0)
        Dim fromDocName As String = aArg(1)
        Dim targetName As String = aArg(2)
        ' Targets are separated by "|" and each must be summary or user in any case, e.g.
        ' "Summary|User" passes; the whole original string, not the split parts, is then handed to
        ' SucceedAttribute.
        For Each aTarget As String In targetName.Split("|"c)
            Select Case aTarget.ToLower
                Case "summary", "user"
                Case Else
                    Throw New AppException(String.Format("{0}マクロの対象に使用できない値が指定されています。 {1}", mMacroName, targetName))
            End Select
        Next
        ' Called before the Try, so anything it throws reaches the caller without the macro-name
        ' wrapping.
        mMacroClass.ExistsXdwOpenProc(docName)

        ' Copies the chosen attribute groups from fromDocName into the open document named
        ' docName.
        Try
            '   コピー
            mMacroClass.AppMacro.DataManager.GetDocuWorks.Documents(docName).SucceedAttribute(fromDocName, targetName)

            mMacroClass.OutputMessage(String.Format("文書属性をコピーしました。元文書({0})", fromDocName))
            Return ""
        Catch dwEx As BelvoRo.DocuWorksException
            mMacroClass.DocuWorksExceptionProc(dwEx, "")
            Return ""
        Catch appEx As AppException
            '   DespPage呼び出し時にキャッチ
            Throw appEx
        Catch ex As Exception
            ' AppException is caught by the earlier clause and rethrown unchanged, so only other
            ' exceptions get this wrapping; that clause must stay ahead of this one.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Function
End Class

''' <summary>DW_COPY_ANNOTATION   アノテーションをコピーします。</summary>
Public Class MacroMethod_DwCopyAnnotation
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    '''<param name="aMacroClass">マクロクラスのインスタンスへの参照</param>
    '''<param name="aMacroName">マクロ名</param>
    Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)

        Me.mMacroClass = aMacroClass
    End Sub

    '''<param name="aArg">引数</param>
    '''<returns>エラーメッセージ</returns>
    '''<exception cref="AppException">処理失敗</exception>
    Public Overrides Function Method(aArg As List(Of String)) As String

        ' Exactly two arguments: the document to change and the source document name.
        If aArg.Count <> 2 Then
            '   パラメータ数のチェック
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If
        '   文書名
        Dim docName As String = aArg(0)
        Dim fromDocName As String = aArg(1)
        mMacroClass.ExistsXdwOpenProc(docName)

        ' Uses the same-named SucceedAttribute call as DW_COPY_ATTRIBUTE, but passes the
        ' XDW_SC_ANNOTATION succession value instead of a target string.
        Try
            '   コピー
            mMacroClass.AppMacro.DataManager.GetDocuWorks.Documents(docName).SucceedAttribute(fromDocName, XDW_SUCCESSION.XDW_SC_ANNOTATION)

            mMacroClass.OutputMessage(String.Format("アノテーションをコピーしました。元文書({0})", fromDocName))
            Return ""
        Catch dwEx As BelvoRo.DocuWorksException
            mMacroClass.DocuWorksExceptionProc(dwEx, "")
            Return ""
        Catch appEx As AppException
            '   DespPage呼び出し時にキャッチ
            Throw appEx
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Function
End Class

''' <summary>DW_GET_PAPER_SIZE   用紙サイズ名を取得する</summary>
Public Class MacroMethod_DwGetPaperSize
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    '''<param name="aMacroClass">マクロクラスのインスタンスへの参照</param>
    '''<param name="aMacroName">マクロ名</param>
    Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)

        Me.mMacroClass = aMacroClass
    End Sub

    '''<param name="aArg">引数</param>
    '''<returns>成功 = 用紙サイズ名, 失敗 = エラーメッセージ</returns>
    '''<exception cref="AppException">処理失敗</exception>
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Three or four arguments: document name, width, height and an optional path to a paper
        ' size definition file.
        If 3 > aArg.Count OrElse 4 < aArg.Count Then
            '   パラメータ数のチェック
            Throw New AppException(String.Format("{0}マクロの引数は3個又は4個指定してください。", mMacroName))
        End If
        '   文書名
        Dim docName As String = aArg(0)
        Dim width As String = aArg(1)
        Dim height As String = aArg(2)
        ' Default definition file in the startup folder; its absence is not an error, and only a
        ' file named in the fourth argument must exist.
        Dim iniFilePath As String = System.Windows.Forms.Application.StartupPath & "\PaperSize.ini"
        Dim userDefinePaperSize As Dictionary(Of String, BelvoRo.DocuWorks.PaperSize) = Nothing
        If 4 <= aArg.Count Then
            iniFilePath = aArg(3)
            If IO.File.Exists(iniFilePath) = False Then
                Throw New AppException(String.Format("{0}マクロに指定された用紙サイズ定義ファイルが存在しません。 {1}", mMacroName, iniFilePath))
            End If
        End If
        Try
            ' Parses a tab-indented tree: a line with one field opens a child thread, a line with
            ' two tab-separated fields adds a value, and leading tabs give the depth.
            Dim iniData As New DataClass
            If IO.File.Exists(iniFilePath) Then
                Using sr As New FileStreamClass
                    sr.Read(iniFilePath)
                    Dim thread As DataClass = iniData
                    ' Stack of parent threads; its count is the current depth, i.e. the number of
                    ' leading tabs a line at this level carries.
                    Dim sq As New Stack(Of DataClass)
                    For Each line As String In sr.Data
                        '   回復
                        While 0 < sq.Count
                            ' Pops back up until the line has at least as many leading tabs as the
                            ' current depth; at depth 1 the pattern is ^\t{1}, so a line with no
                            ' leading tab returns to the root.
                            If Regex.IsMatch(line, String.Format("^\t{{{0}}}", sq.Count)) Then
                                '   タブの数で階層を確認する
                                Exit While
                            End If
                            '   子スレッドに降りる前の位置に戻す
                            thread = sq.Pop
                        End While
                        ' Strips the depth's leading tabs and splits the rest; a depth-1 line made
                        ' of a tab, 1, a tab and 210 gives {"1", "210"} and stores value 210 under
                        ' name 1.
                        Dim work As String() = line.Substring(sq.Count).Split(ControlChars.Tab)
                        If work.Length = 1 Then
                            '   スレッド
                            sq.Push(thread)
                            ' Descends into a new child thread named by the line, keeping the
                            ' parent on the stack so the loop above can return to it.
                            thread = thread.CreateThread(work(0))
                        Else
                            '   バリュー
                            thread.AddData(work(1), work(0))
                        End If
                    Next
                End Using
            End If
            ' Every top-level thread becomes a user-defined size, with its entries 1 and 2 as
            ' width and height; a thread A4 holding 1=210 and 2=297 maps "A4" to PaperSize("210",
            ' "297"). With no entries the dictionary stays Nothing.
            For Each key As String In iniData.Key
                Dim work As DataClass = iniData.Thread(key)
                Dim paperWidth As String = work.DataValue("1")
                Dim paperHeight As String = work.DataValue("2")
                If Nothing Is userDefinePaperSize Then
                    userDefinePaperSize = New Dictionary(Of String, BelvoRo.DocuWorks.PaperSize)
                End If
                userDefinePaperSize(key) = New BelvoRo.DocuWorks.PaperSize(paperWidth, paperHeight)
            Next

        Catch ex As Exception
            ' A read or parse failure is fatal only for a file named in the arguments; for the
            ' default file the user sizes are dropped and ClosestPaperSize receives Nothing.
            If 4 <= aArg.Count Then
                Throw New AppException(String.Format("{0}マクロに指定された用紙サイズ定義ファイルの読み込みに失敗しました。 {1}", mMacroName, iniFilePath))
            Else
                userDefinePaperSize = Nothing
            End If
        End Try
        Try
            Dim closestPaperSize As BelvoRo.DocuWorks.PaperInfo = BelvoRo.DocuWorks.ClosestPaperSize(docName, width, height, userDefinePaperSize)
            ' An empty size name means no match and yields 該当なし; otherwise the result is the name,
            ' a comma and 縦 for vertical or 横 for anything else, e.g. "A4,縦".
            If closestPaperSize.PaperSizeName.Value = "" Then
                Return "該当なし"
            End If
            Return closestPaperSize.PaperSizeName.Value & "," & If(closestPaperSize.PaperOrientation.Value = XDW_PAPER_ORIENTATION.XDW_PO_VERTICAL, "縦", "横")
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Function
End Class
