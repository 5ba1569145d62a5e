' Writes a DocuWorks page range to a PDF file through the PDF image option. Method maps argument
' positions, obtains the page and its number through PageCommon, and sets resolution and colour.
' It then resolves the end page against the document's page count and sets compression before
' converting; the macro returns an empty string.
Imports BelvoRo
Imports BelvoRo.DocuWorksAPI
Imports BelvoRo.Text
Public Class MacroMethod_DwOutputPdfImage
  Inherits BaseMacroMethodClass


  '-------------------------------------------------------------
  'メンバ変数宣言
  '-------------------------------------------------------------
  Dim mMacroClass As DwMacroClass

  ''' <summary>コンストラクタ</summary>
  ''' <param name="aMacroClass">マクロクラス</param>
  ''' <param name="aMacroName">マクロ名</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal aMacroClass As DwMacroClass, aMacroName As String)

    MyBase.New(aMacroName)
    mMacroClass = aMacroClass
  End Sub

  ''' <summary>マクロメソッドの処理を行います。</summary>
  ''' <param name="aArg">引数一覧</param>
  ''' <returns>
  ''' マクロメソッドの処理に成功した場合空文字を返します。
  ''' この値はマクロメソッドを呼び出し時に呼び出し元に返す値として使用されます。
  ''' </returns>
  Public Overrides Function Method(aArg As List(Of String)) As String

    Dim vFilePath As String = ""
    Dim vPage As Integer = 0
    Dim vDocuWorksPage As DocuWorksPage = Nothing
    Dim pageIndex As Integer

    Dim mOption As New XDW_IMAGE_OPTION
    Dim mPdfOption As New XDW_IMAGE_OPTION_PDF
    Dim mOutputImageFilePath As String = ""
    Dim mEndOfMultiPages As Integer = 0

    '引数数のチェック
    Dim argSpec As New Dictionary(Of String, Integer)
    ' With "#page" 8 arguments are needed and each setting moves up, e.g. endOfMultiPages from
    ' aArg(4) to aArg(6); aArg(5) is not read here.
    If aArg(0).ToLower() = "#page" Then
      If aArg.Count() <> 8 Then Throw New AppException(String.Format("#Pageを指定した場合は{0}マクロの引数は8個指定してください。", mMacroName))
      argSpec("fileName") = 2
      argSpec("dpi") = 3
      argSpec("color") = 4
      argSpec("endOfMultiPages") = 6
      argSpec("compress") = 7
    Else
      If aArg.Count() <> 6 Then Throw New AppException(String.Format("#Pageを省略した場合は{0}マクロの引数は6個指定してください。", mMacroName))
      argSpec("fileName") = 1
      argSpec("dpi") = 2
      argSpec("color") = 3
      argSpec("endOfMultiPages") = 4
      argSpec("compress") = 5
    End If
    mMacroClass.PageCommon(aArg, vFilePath, vPage, vDocuWorksPage, pageIndex, 5)

    mOutputImageFilePath = aArg(argSpec("fileName"))
    mOption.Dpi.Any = aArg(argSpec("dpi"))
    mOption.Color.Any = aArg(argSpec("color"))

    ' An empty end page means the document's last page. Otherwise it must be an integer from vPage
    ' up to the page count: with vPage 3 in a 10-page document, "5" is accepted while "2", "11" or
    ' "x" throw.
    If aArg(argSpec("endOfMultiPages")) = "" Then
      mEndOfMultiPages = vDocuWorksPage.ParentPages.ParentDocument.Info.Pages.Value
    Else
      If Not Integer.TryParse(aArg(argSpec("endOfMultiPages")), mEndOfMultiPages) OrElse vPage > mEndOfMultiPages OrElse mEndOfMultiPages > vDocuWorksPage.ParentPages.ParentDocument.Info.Pages.Value Then
        Throw New AppException($"{mMacroName}マクロの終了ページは開始ページ～ドキュメントのページ数の範囲で指定してください。 {aArg(argSpec("endOfMultiPages"))}")
      End If
    End If
    mPdfOption.EndOfMultiPages.Value = mEndOfMultiPages
    ' Compression is passed as the raw argument string through Any.
    mPdfOption.Compress.Any = aArg(argSpec("compress"))

    Try
      vDocuWorksPage.ConvertToImageFile(mOutputImageFilePath, mOption, mPdfOption)
      mMacroClass.OutputMessage($"PDFファイルを出力しました。 {mOutputImageFilePath}")
      Return ""
    Catch ex As DocuWorksException
      ' DocuWorks errors go to the shared handler and the macro still returns an empty string;
      ' other errors become an AppException naming the macro. Argument checks above lie outside
      ' the Try, so their exceptions propagate as thrown.
      mMacroClass.DocuWorksExceptionProc(ex, "")
      Return ""
    Catch ex As Exception
      Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
    End Try
  End Function

End Class
