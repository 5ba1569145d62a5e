' Gets the page count and PDF version of a PDF and stores them as Pages and Version in a named
' user data thread. The arguments are padded to the #Key layout, the PDF module's resultCode is
' checked, and an empty Version is written when the module gives none. The macro always returns an
' empty string.
Option Explicit On
Imports BelvoRo.Pdf

'''--------------------------------------------------------------------------------
''' <summary>
''' 文書情報取得マクロクラス
''' </summary>
'''--------------------------------------------------------------------------------
Public Class MacroMethod_PdfGetDocumentInfo
  Inherits BaseMacroMethodClass

  Private mMacroClass As PdfMacroClass

  '================================================================================
  ' メソッド
  '================================================================================
  Public Sub New(ByVal aMacroClass As PdfMacroClass, ByVal aMacroName As String)
    MyBase.New(aMacroName)
    Me.mMacroClass = aMacroClass
  End Sub

  '''--------------------------------------------------------------------------------
  ''' <summary>
  ''' 文書情報取得マクロ
  ''' </summary>
  ''' <param name="aArg">マクロ引数</param>
  ''' <returns>マクロの戻り</returns>
  '''--------------------------------------------------------------------------------
  Public Overrides Function Method(ByVal aArg As List(Of String)) As String
    Dim lParams As New List(Of String)(aArg)
    ' With #Key, exactly three arguments are expected (#Key, PDF key, result name); without it,
    ' only the result name is expected.
    If (0 < lParams.Count) AndAlso (lParams(0) = "#Key") Then
      ' #Keyあり
      If lParams.Count <> 3 Then
        Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は3個指定してください。", Me.mMacroName))
      End If
    Else
      ' #Keyなし
      If lParams.Count = 1 Then
        ' Pads to the #Key layout: ("Info") becomes ("", "", "Info"), so index 2 is the result
        ' name and the macro class's current PdfKey is used.
        lParams.InsertRange(0, {"", ""})
      Else
        Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は1個指定してください。", Me.mMacroName))
      End If
    End If

    Dim lTotalCount As Integer = 0
    Try
      Dim lPdfKey = If(lParams(0) = "#Key", lParams(1), Me.mMacroClass.PdfKey)
      Dim lResultUserDataName = lParams(2)

      If String.IsNullOrWhiteSpace(lResultUserDataName) Then
        Throw New Exception("結果格納用ユーザーデータ名を指定してください。")
      End If

      '--------------------------------------------------------------------
      ' PDF文書情報取得
      '--------------------------------------------------------------------
      Dim lPdf = Me.mMacroClass.AppMacro.DataManager.GetPdf()
      Dim lDocInfo As New BelvoRo.Data.DataClass
      lDocInfo = lPdf.GetDocumentInfo(lPdfKey)

      Dim lResultCodeStr As String = If(lDocInfo.Exists("resultCode"), lDocInfo.DataValue("resultCode"), String.Empty)
      ' lTotalCount here receives the module's resultCode rather than a count; a missing or
      ' non-numeric code throws.
      If (Integer.TryParse(lResultCodeStr, lTotalCount) = False) Then
        Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", lResultCodeStr))
      End If
      Dim lMessage As String = If(lDocInfo.Exists("message"), lDocInfo.DataValue("message"), String.Empty)
      Dim lEx As String = If(lDocInfo.Exists("ex"), lDocInfo.DataValue("ex"), String.Empty)
      lMessage = lMessage.Replace("フォルダー", "フォルダ")
      ' Zero continues; a positive code throws with the message only, and a negative code throws
      ' with the message and the ex detail on a new line.
      If 0 < lTotalCount Then
        Throw New Exception(lMessage)
      ElseIf lTotalCount < 0 Then
        Throw New Exception(String.Format("{0}{1}{2}", lMessage, vbNewLine, lEx))
      End If

      Dim lPages As String
      ' pageCount must be present as a string entry; it is stored as text without being parsed.
      If (lDocInfo.Exists("pageCount") = False) OrElse (lDocInfo.DataType("pageCount") <> BelvoRo.Data.DataClass.eDataType.Str) Then
        Throw New Exception("内部モジュールの結果データにページ数のキーが存在しません。")
      End If
      lPages = lDocInfo.DataValue("pageCount")

      Dim lVer As String
      ' version is optional, and an absent or non-string entry yields an empty Version.
      If (lDocInfo.Exists("version") = True) AndAlso (lDocInfo.DataType("version") = BelvoRo.Data.DataClass.eDataType.Str) Then
        lVer = lDocInfo.DataValue("version")
      Else
        lVer = String.Empty
      End If

      '--------------------------------------------------------------------
      ' ユーザーデータ作成
      '--------------------------------------------------------------------
      With Me.mMacroClass.AppMacro.UserDataMacro.UserData
        ' Not applies to the whole comparison, so an existing entry is removed and the new thread
        ' holds only Pages and Version.
        If Not .Exists(lResultUserDataName) = False Then
          .RemoveData(lResultUserDataName)
        End If

        Dim lResultUserData As DataClass = .CreateThread(lResultUserDataName)
        lResultUserData.AddData(lPages, "Pages")
        lResultUserData.AddData(lVer, "Version")
      End With

      Me.mMacroClass.OutputMessage(String.Format("文書情報を取得しました。 PDFファイル識別子: {0}  ページ数: {1}  バージョン: {2}", lPdfKey, lPages, lVer))
    Catch ex As Exception When (ex.GetType IsNot GetType(AppException))
      ' AppException passes through unchanged; any other error is rewrapped with the macro name.
      Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", Me.mMacroName, ex.Message))
    End Try

    Return String.Empty
  End Function

End Class
