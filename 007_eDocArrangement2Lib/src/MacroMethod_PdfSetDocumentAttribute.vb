' Sets one document property on a PDF. The key and value arguments are packed into a one-entry
' DataClass and passed to the PDF module's SetDocumentProperties, and the returned resultCode
' decides success. The arguments follow the same #Key convention as the other PDF macros, and the
' macro returns an empty string.
Option Explicit On
Imports BelvoRo.Pdf

'''--------------------------------------------------------------------------------
''' <summary>
''' 文書属性設定マクロクラス
''' </summary>
'''--------------------------------------------------------------------------------
Public Class MacroMethod_PdfSetDocumentAttribute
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
  ''' 文書属性設定マクロ
  ''' </summary>
  ''' <param name="aArg">マクロ引数</param>
  ''' <returns>マクロの戻り</returns>
  '''--------------------------------------------------------------------------------
  Public Overrides Function Method(ByVal aArg As List(Of String)) As String
    Dim lParams As New List(Of String)(aArg)
    ' With #Key, exactly four arguments are expected (#Key, PDF key, property key, value); without
    ' it, exactly the key and the value.
    If (0 < lParams.Count) AndAlso (lParams(0) = "#Key") Then
      ' #Keyあり
      If lParams.Count <> 4 Then
        Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は4個指定してください。", Me.mMacroName))
      End If
    Else
      ' #Keyなし
      If lParams.Count = 2 Then
        ' Pads to the #Key layout: ("Title", "X") becomes ("", "", "Title", "X"), so the macro
        ' class's current PdfKey is used.
        lParams.InsertRange(0, {"", ""})
      Else
        Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は2個指定してください。", Me.mMacroName))
      End If
    End If

    Dim lTotalCount As Integer = 0
    Try
      Dim lPdfKey = If(lParams(0) = "#Key", lParams(1), Me.mMacroClass.PdfKey)
      Dim lKey = lParams(2)
      Dim lValue = lParams(3)

      Dim lSaveLoad = New DataSaveLoadClass
      Dim lHashTable = New DataSaveLoadClass

      '--------------------------------------------------------------------
      ' PDF文書情報設定
      '--------------------------------------------------------------------
      Dim lData As New BelvoRo.Data.DataClass
      ' The single entry stores the value under the given property key.
      lData.AddData(lValue, lKey)

      Dim lPdf = Me.mMacroClass.AppMacro.DataManager.GetPdf()
      Dim lResultData As New BelvoRo.Data.DataClass
      lResultData = lPdf.SetDocumentProperties(lPdfKey, lData)

      Dim lResultCodeStr As String = If(lResultData.Exists("resultCode"), lResultData.DataValue("resultCode"), String.Empty)
      ' lTotalCount here holds the module's resultCode; a missing or non-numeric code throws.
      If (Integer.TryParse(lResultCodeStr, lTotalCount) = False) Then
        Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", lResultCodeStr))
      End If
      Dim lMessage As String = If(lResultData.Exists("message"), lResultData.DataValue("message"), String.Empty)
      Dim lEx As String = If(lResultData.Exists("ex"), lResultData.DataValue("ex"), String.Empty)
      lMessage = lMessage.Replace("フォルダー", "フォルダ")
      ' Zero means success; a positive code throws with the message, and a negative code throws
      ' with the message plus the ex detail.
      If 0 < lTotalCount Then
        Throw New Exception(lMessage)
      ElseIf lTotalCount < 0 Then
        Throw New Exception(String.Format("{0}{1}{2}", lMessage, vbNewLine, lEx))
      End If

      Me.mMacroClass.OutputMessage(String.Format("文書属性を設定しました。 PDFファイル識別子: {0}  キー: {1}  値: {2}", lPdfKey, lKey, lValue))
    Catch ex As Exception When (ex.GetType IsNot GetType(AppException))
      ' AppException passes through unchanged; any other error is rewrapped with the macro name.
      Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", Me.mMacroName, ex.Message))
    End Try

    Return String.Empty
  End Function

End Class
