' Renders one DocuWorks page to a JPEG file. Method maps argument positions, obtains the page
' through PageCommon, copies resolution and colour into the general options and compression into
' the JPEG options, then converts; the macro returns an empty string.
Imports BelvoRo
Imports BelvoRo.DocuWorksAPI
Imports BelvoRo.Text
Public Class MacroMethod_DwOutputJpegImage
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
  Public Overrides Function Method(ByVal aArg As List(Of String)) As String

    Dim vFilePath As String = ""
    Dim vPage As Integer = 0
    Dim vDocuWorksPage As DocuWorksPage = Nothing
    Dim pageIndex As Integer

    Dim mOption As New XDW_IMAGE_OPTION
    Dim mJpegOption As New XDW_IMAGE_OPTION_JPEG
    Dim mOutputImageFilePath As String = ""

    '引数数のチェック
    Dim argSpec As New Dictionary(Of String, Integer)
    ' With "#page" 7 arguments are needed, with fileName, dpi and color at positions 2 to 4 and
    ' compress at 6, position 5 not being read; without it 5 arguments are needed, with these at
    ' positions 1 to 4.
    If aArg(0).ToLower() = "#page" Then
        If aArg.Count() <> 7 Then Throw New AppException(String.Format("#Pageを指定した場合は{0}マクロの引数は7個指定してください。", mMacroName))
        argSpec("fileName") = 2
        argSpec("dpi") = 3
        argSpec("color") = 4
        argSpec("compress") = 6
      Else
        If aArg.Count() <> 5 Then Throw New AppException(String.Format("#Pageを省略した場合は{0}マクロの引数は5個指定してください。", mMacroName))
        argSpec("fileName") = 1
        argSpec("dpi") = 2
        argSpec("color") = 3
        argSpec("compress") = 4
      End If
      mMacroClass.PageCommon(aArg, vFilePath, vPage, vDocuWorksPage, pageIndex, 5)

      mOutputImageFilePath = aArg(argSpec("fileName"))
    ' These settings are passed as raw strings through Any; no value is checked here.
    mOption.Dpi.Any = aArg(argSpec("dpi"))
    mOption.Color.Any = aArg(argSpec("color"))
    mJpegOption.Compress.Any = aArg(argSpec("compress"))

    Try
      vDocuWorksPage.ConvertToImageFile(mOutputImageFilePath, mOption, mJpegOption)
      mMacroClass.OutputMessage($"JPEG画像ファイルを出力しました。 {mOutputImageFilePath}")
      Return ""
    Catch ex As DocuWorksException
      ' DocuWorks errors go to the shared handler and still return an empty string; any other
      ' error is rethrown as an AppException carrying the macro name.
      mMacroClass.DocuWorksExceptionProc(ex, "")
      Return ""
    Catch ex As Exception
      Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
    End Try
  End Function

End Class
