' Renders one DocuWorks page to an in-memory bitmap and saves it as PNG, either whole or as one
' cropped file per rectangle listed in user data. Method maps arguments and obtains the page
' through PageCommon. When the optional last argument names a user-data thread, Method checks the
' dpi and reads rectangles through GetRectSpecList before rendering. OutputCroppedPngImages then
' converts each millimetre rectangle to pixels with that dpi, trims it to the bitmap and writes a
' file suffixed with the rectangle's key.
Imports System.Drawing
Imports System.IO
Imports BelvoRo
Imports BelvoRo.DocuWorksAPI
Imports BelvoRo.Text
Public Class MacroMethod_DwOutputPngImage
  Inherits BaseMacroMethodClass


  '-------------------------------------------------------------
  'メンバ変数宣言
  '-------------------------------------------------------------
  Dim mMacroClass As DwMacroClass

  ''' <summary>コンストラクタ</summary>
  ''' <param name="aMacroClass">マクロクラス</param>
  ''' <param name="aMacroName">マクロ名</param>
  ''' <remarks></remarks>
  Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)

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
    Dim mOutputImageFilePath As String = ""
    Dim rectUserDataName As String = ""

    '引数数のチェック
    Dim argSpec As New Dictionary(Of String, Integer)
    ' With "#page" 6 or 7 arguments are accepted, without it 4 or 5; the extra last one names the
    ' user-data thread of crop rectangles, and omitting it leaves rectUserDataName empty, which
    ' selects whole-page output.
    If aArg(0).ToLower() = "#page" Then
      If aArg.Count() <> 6 AndAlso aArg.Count() <> 7 Then Throw New AppException(String.Format("#Pageを指定した場合は{0}マクロの引数は6個又は7個指定してください。", mMacroName))
      argSpec("fileName") = 2
      argSpec("dpi") = 3
      argSpec("color") = 4
      If aArg.Count() = 7 Then
        '範囲指定引数(#Pageを指定する場合、最終引数)が指定された場合
        rectUserDataName = aArg(6)
      End If
    Else
      If aArg.Count() <> 4 AndAlso aArg.Count() <> 5 Then Throw New AppException(String.Format("#Pageを省略した場合は{0}マクロの引数は4個又は5個指定してください。", mMacroName))
      argSpec("fileName") = 1
      argSpec("dpi") = 2
      argSpec("color") = 3
      If aArg.Count() = 5 Then
        '範囲指定引数(#Pageを指定しない場合、最終引数)が指定された場合
        rectUserDataName = aArg(4)
      End If
    End If
    mMacroClass.PageCommon(aArg, vFilePath, vPage, vDocuWorksPage, pageIndex, 5)

    mOutputImageFilePath = aArg(argSpec("fileName"))
    mOption.Dpi.Any = aArg(argSpec("dpi"))
    mOption.Color.Any = aArg(argSpec("color"))

    '範囲指定がある場合は範囲を取得し、OutputCroppedPngImagesへ渡す
    Dim rectSpecList As List(Of RectSpecInfo) = Nothing
    Dim optionDpi As Integer = 0
    If rectUserDataName <> "" Then
      ' Cropping converts millimetres to pixels with the dpi, so here it must parse as an integer
      ' above zero; whole-page output passes the dpi string on unchecked.
      If Not Integer.TryParse(aArg(argSpec("dpi")).Trim(), optionDpi) OrElse optionDpi <= 0 Then
        Throw New AppException($"{mMacroName}マクロで範囲指定を使用する場合は解像度を数値で指定してください。 {aArg(argSpec("dpi"))}")
      End If
      ' Rectangles are read and validated before the page is rendered, so a bad definition fails
      ' before any file is written.
      rectSpecList = GetRectSpecList(rectUserDataName)
    End If

    Try
      Using bmp As Bitmap = vDocuWorksPage.ConvertToBitmap(mOption)
        If rectUserDataName = "" Then
          ' FileMode.Create overwrites an existing file; WriteResolution runs only after End Using
          ' has closed the stream.
          Using f As New FileStream(mOutputImageFilePath, FileMode.Create) : bmp.Save(f, System.Drawing.Imaging.ImageFormat.Png) : End Using
          AppConvertPdfClass.WriteResolution(mOutputImageFilePath, bmp)
          mMacroClass.OutputMessage($"PNG画像ファイルを出力しました。 {mOutputImageFilePath}")
        Else
          '範囲指定があり
          OutputCroppedPngImages(bmp, optionDpi, rectSpecList, mOutputImageFilePath)
        End If
      End Using
      Return ""
    Catch ex As AppException
      Throw ex
    Catch ex As DocuWorksException
      mMacroClass.DocuWorksExceptionProc(ex, "")
      Return ""
    Catch ex As Exception
      Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
    End Try
  End Function

  ''' <summary>
  ''' ユーザーデータの範囲指定(mm単位)読み込み
  ''' </summary>
  ''' <remarks>
  ''' <Ret>マクロでもらった引数をユーザーデータKEYとみなし、そのユーザーデータをmm単位の範囲定義リストに変換して返す</Ret>
  ''' </remarks>
  ''' <param name="aRectUserDataName">ユーザーデータのスレッド名</param>
  ''' <returns>範囲定義リスト(mm単位)</returns>
  Private Function GetRectSpecList(aRectUserDataName As String) As List(Of RectSpecInfo)

    ' The named entry must exist and be a thread. Each child that is itself a thread describes one
    ' rectangle, and other children are skipped.
    Dim vPrivateData As DataClass = mMacroClass.AppMacro.UserData
    If Not vPrivateData.Exists(aRectUserDataName) OrElse vPrivateData.DataType(aRectUserDataName) <> DataClass.eDataType.Thread Then
      Throw New AppException($"{mMacroName}マクロの範囲指定で指定されたユーザーデータ""{aRectUserDataName}""が存在しません。")
    End If
    Dim rectThread As DataClass = vPrivateData.Thread(aRectUserDataName)
    Dim result As New List(Of RectSpecInfo)
    For Each rectKey As String In rectThread.Key
      If rectThread.DataType(rectKey) <> DataClass.eDataType.Thread Then Continue For
      'rectKeyのスレッドをフラットなリストにする
      Dim flatThreadList As New List(Of String)
      ' The four numbers are encoded as a chain: the first key of each nested thread is taken in
      ' turn until an entry holds a value, which is added last. E.g. keys 10, then 20, then 30
      ' holding "40" yield X=10, Y=20, W=30, H=40 mm.
      Dim currentThread As DataClass = rectThread.Thread(rectKey)
      While currentThread IsNot Nothing AndAlso currentThread.Key.Count() > 0
        Dim vKey As String = currentThread.Key(0)
        flatThreadList.Add(vKey)
        If currentThread.DataType(vKey) = DataClass.eDataType.Thread Then
          currentThread = currentThread.Thread(vKey)
        Else
          flatThreadList.Add(currentThread.DataValue(vKey))
          Exit While
        End If
      End While
      ' A chain that stops early at an empty thread, or one that nests deeper than four entries,
      ' fails here.
      If flatThreadList.Count() <> 4 Then Throw New AppException($"{mMacroName}マクロの範囲指定""{aRectUserDataName}""のキー""{rectKey}""はX座標,Y座標,幅,高さの4個を指定してください。")
      Dim vRectSpec As New RectSpecInfo
      vRectSpec.Key = rectKey
      ' Values are trimmed and parsed as Double. X and Y may be negative, since the crop step
      ' clamps them, but width and height must be positive.
      If Not Double.TryParse(flatThreadList(0).Trim(), vRectSpec.X) OrElse
      Not Double.TryParse(flatThreadList(1).Trim(), vRectSpec.Y) OrElse
      Not Double.TryParse(flatThreadList(2).Trim(), vRectSpec.W) OrElse
      Not Double.TryParse(flatThreadList(3).Trim(), vRectSpec.H) Then
        Throw New AppException($"{mMacroName}マクロの範囲指定""{aRectUserDataName}""のキー""{rectKey}""の座標・サイズは数値(mm)で指定してください。")
      End If
      If vRectSpec.W <= 0 OrElse vRectSpec.H <= 0 Then Throw New AppException($"{mMacroName}マクロの範囲指定""{aRectUserDataName}""のキー""{rectKey}""の幅・高さは正の数値で指定してください。")
      result.Add(vRectSpec)
    Next
    If result.Count() = 0 Then Throw New AppException($"{mMacroName}マクロの範囲指定""{aRectUserDataName}""に範囲が1件も登録されていません。")
    Return result
  End Function

  ''' <summary>
  ''' 範囲指定あり・メモリ上イメージの保存
  ''' </summary>
  ''' <remarks>
  ''' <Ret>指定された範囲定義に従って、メモリ上イメージから切り出してファイルに保存する</Ret>
  ''' </remarks>
  ''' <param name="aBmp">メモリ上イメージ</param>
  ''' <param name="aDpi">ページをイメージ化した時の解像度</param>
  ''' <param name="aRectSpecList">範囲定義リスト</param>
  ''' <param name="aBaseFileName">切り出して出力されるファイル名(＿ユーザデータkeyが付与される)</param>
  Private Sub OutputCroppedPngImages(aBmp As Bitmap, aDpi As Integer, aRectSpecList As List(Of RectSpecInfo), aBaseFileName As String)

    ' Output files go next to the base path and are named body_key plus the base extension: base
    ' page.png with key A gives page_A.png.
    Dim vDirectory As String = System.IO.Path.GetDirectoryName(aBaseFileName)
    Dim vNameBody As String = System.IO.Path.GetFileNameWithoutExtension(aBaseFileName)
    Dim vExt As String = System.IO.Path.GetExtension(aBaseFileName)

    ' Millimetres become pixels by dpi / 25.4, rounded by CInt: at 200 dpi, X=10 mm gives 78.74,
    ' so 79 px, and W=30 mm gives 236.22, so 236 px.
    For Each vRectSpec As RectSpecInfo In aRectSpecList
      'mmをpxに換算する
      Dim x As Integer = CInt(vRectSpec.X * aDpi / 25.4)
      Dim y As Integer = CInt(vRectSpec.Y * aDpi / 25.4)
      Dim w As Integer = CInt(vRectSpec.W * aDpi / 25.4)
      Dim h As Integer = CInt(vRectSpec.H * aDpi / 25.4)

      'はみ出る範囲指定は可能な限りはみ出ないようにする
      If x < 0 Then x = 0
      If y < 0 Then y = 0

      ' An origin at or past the bitmap's right or bottom edge cannot be trimmed into the page, so
      ' it is an error.
      If x >= aBmp.Width OrElse y >= aBmp.Height Then Throw New AppException($"{mMacroName}マクロの範囲指定""{vRectSpec.Key}""がページの範囲外です。")

      ' Width and height are cut back to the bitmap edge: x=700 and w=200 on an 800 px wide page
      ' give w=100.
      If x + w > aBmp.Width Then w = aBmp.Width - x
      If y + h > aBmp.Height Then h = aBmp.Height - y

      ' A rectangle that rounds to 0 px, e.g. 0.05 mm at 200 dpi (0.39 px), is rejected here.
      If w <= 0 OrElse h <= 0 Then Throw New AppException($"{mMacroName}マクロの範囲指定""{vRectSpec.Key}""がページの範囲外です。")

      Dim vSaveFilePath As String = Path.Combine(vDirectory, $"{vNameBody}_{vRectSpec.Key}{vExt}")
      Dim rect As Rectangle = New Rectangle(x, y, w, h)
      ' Clone copies the rectangle into a new bitmap of the same pixel format, disposed after
      ' saving; WriteResolution is handed the source page bitmap, not the crop.
      Using vBmp As Bitmap = aBmp.Clone(rect, aBmp.PixelFormat())
        Using f As New FileStream(vSaveFilePath, FileMode.Create) : vBmp.Save(f, System.Drawing.Imaging.ImageFormat.Png) : End Using
        AppConvertPdfClass.WriteResolution(vSaveFilePath, aBmp)
      End Using
      ' One message is output per rectangle after its file is written; an error on a later
      ' rectangle leaves earlier files in place.
      mMacroClass.OutputMessage($"PNG画像ファイル(範囲指定:{vRectSpec.Key})を出力しました。 {vSaveFilePath}")

    Next


  End Sub

  ''' <summary>
  ''' 変換範囲定義(mm単位)
  ''' </summary>
  Private Structure RectSpecInfo
    ''' <summary>ユーザーデータKEY</summary>
    Public Key As String

    ''' <summary>ページ上の範囲X座標(mm)</summary>
    Public X As Double

    ''' <summary>ページ上の範囲Y座標(mm)</summary>
    Public Y As Double

    ''' <summary>ページ上の範囲幅(mm)</summary>
    Public W As Double

    ''' <summary>ページ上の範囲高さ(mm)</summary>
    Public H As Double
  End Structure


End Class
