' Searches one DocuWorks page for a text and stores every hit's rectangles in the macro's user
' data for later macros to read. Method chooses argument positions by whether the first argument
' is "#page", obtains the page through the macro class's PageCommon, then calls FindText and
' MergeFindTextResults on it. The results replace any earlier user-data thread of the same name,
' and the macro returns an empty string.
Imports BelvoRo
Imports BelvoRo.DocuWorksAPI
Public Class MacroMethod_DwGetTextPosition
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

    '引数数のチェック
    Dim argSpec As New Dictionary(Of String, Integer)
    ' With a leading "#page" every setting sits two positions later and 9 arguments are needed
    ' instead of 7, so findText is aArg(3) rather than aArg(1).
    If aArg(0).ToLower() = "#page" Then
      If aArg.Count() <> 9 Then Throw New AppException(String.Format("#Pageを指定した場合は{0}マクロの引数は9個指定してください。", mMacroName))
      argSpec("findText") = 3
      argSpec("resultUserDataKey") = 4
      argSpec("ignoreCase") = 5
      argSpec("ignoreWidth") = 6
      argSpec("ignoreHiraKata") = 7
      argSpec("padding") = 8
    Else
      If aArg.Count() <> 7 Then Throw New AppException(String.Format("#Pageを省略した場合は{0}マクロの引数は7個指定してください。", mMacroName))
      argSpec("findText") = 1
      argSpec("resultUserDataKey") = 2
      argSpec("ignoreCase") = 3
      argSpec("ignoreWidth") = 4
      argSpec("ignoreHiraKata") = 5
      argSpec("padding") = 6
    End If
    ' The page searched below is whatever PageCommon leaves in vDocuWorksPage; this call runs
    ' outside the Try, so its errors are not wrapped by this method.
    mMacroClass.PageCommon(aArg, vFilePath, vPage, vDocuWorksPage, pageIndex, 2)

    Dim findText As String = aArg(argSpec("findText"))
    Dim resultThreadName As String = aArg(argSpec("resultUserDataKey"))
    Dim ignoreCase As String = aArg(argSpec("ignoreCase"))
    Dim ignoreWidth As String = aArg(argSpec("ignoreWidth"))
    Dim ignoreHiraKata As String = aArg(argSpec("ignoreHiraKata"))
    Dim padding As String = aArg(argSpec("padding"))

    '出力処理を実行
    Try
      ' Deleting a thread of the same name first keeps results of an earlier search from mixing
      ' with the new ones.
      Dim vPrivateData As DataClass = mMacroClass.AppMacro.UserData
      If vPrivateData.Exists(resultThreadName) Then
        vPrivateData.RemoveData(resultThreadName)
      End If
      Dim resultData As DataClass = vPrivateData.CreateThread(resultThreadName)
      ' The ignore flags and padding go to FindText as the raw argument strings; vMerge is read at
      ' the same index as vFindRects, one merged rectangle per hit.
      Dim vFindRects()() As XDW_FOUND_RECT = vDocuWorksPage.FindText(findText, ignoreCase, ignoreWidth, ignoreHiraKata, padding)
      Dim vMerge() As XDW_FOUND_RECT = vDocuWorksPage.MergeFindTextResults(vFindRects)
      ' Keys are 1-based: two hits, the first spanning two rectangles, give threads 1/Rect/1,
      ' 1/Rect/2, 1/MergeRect, 2/Rect/1 and 2/MergeRect, each holding X, Y, Width, Height and
      ' Status ("0" for a hit status, "1" otherwise).
      For i As Integer = 0 To vFindRects.Length - 1
        Dim resultRectIndexData As DataClass = resultData.CreateThread((i + 1).ToString())
        Dim resultRectData As DataClass = resultRectIndexData.CreateThread("Rect")
        Dim mergeResultRectData As DataClass = resultRectIndexData.CreateThread("MergeRect")
        Dim m As XDW_FOUND_RECT = vMerge(i)
        mergeResultRectData.AddData(m.Left.Ja, "X")
        mergeResultRectData.AddData(m.Top.Ja, "Y")
        mergeResultRectData.AddData(m.Width.Ja, "Width")
        mergeResultRectData.AddData(m.Height.Ja, "Height")
        mergeResultRectData.AddData(If(m.Status.Value = XDW_FOUND_RECT_STATUS.XDW_FOUND_RECT_STATUS_HIT, "0", "1"), "Status")
        For j As Integer = 0 To vFindRects(i).Length - 1
          Dim resultRectItemData As DataClass = resultRectData.CreateThread((j + 1).ToString())
          Dim r As XDW_FOUND_RECT = vFindRects(i)(j)
          resultRectItemData.AddData(r.Left.Ja, "X")
          resultRectItemData.AddData(r.Top.Ja, "Y")
          resultRectItemData.AddData(r.Width.Ja, "Width")
          resultRectItemData.AddData(r.Height.Ja, "Height")
          resultRectItemData.AddData(If(r.Status.Value = XDW_FOUND_RECT_STATUS.XDW_FOUND_RECT_STATUS_HIT, "0", "1"), "Status")
        Next
      Next

      Return ""
    Catch ex As DocuWorksException
      ' DocuWorks errors go to the shared handler and the macro still returns an empty string; any
      ' other error becomes an AppException naming the macro.
      mMacroClass.DocuWorksExceptionProc(ex, "")
      Return ""
    Catch ex As Exception
      Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
    End Try

  End Function

End Class
