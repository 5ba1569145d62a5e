' Dispatches macro names to handler functions supplied at construction. It also gives those
' handlers access to the tokenizer, the message control and the service-mode flag. Macro looks up
' the base reserved-word table first, then the escape table, and calls the matching function with
' this instance, the name and the arguments. OutputMessage tags each message with the name of the
' macro last dispatched.
Option Strict On
Option Explicit On

''' <summary>
''' マクロ共通処理
''' </summary>
Public MustInherit Class BaseMacroClass
  '''<summary>文字列解析用トークン</summary>
  Protected mStringTokenizer As StringTokenizerOfeDocArrangementClass
  '''<summary>メッセージコントロール</summary>
  Protected mMsg As eDocArrangement2Lib.MessageControlClass
  '''<summary>バックグラウンドフラグ</summary>
  Protected mServiceMode As Boolean
  '''<summary>マクロ名</summary>
  Protected mMacroName As String
  '''<summary>ベース予約語リスト</summary>
  Private mBaseReservedWord As Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String))
  '''<summary>ベースエスケープ対象文字変換予約語リスト</summary>
  Private mBaseReservedEscapeWord As Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String))

  ''' <summary>
  ''' メッセージコントロール
  ''' </summary>
  ''' <returns>メッセージコントロール</returns>
  Public ReadOnly Property Msg() As eDocArrangement2Lib.MessageControlClass
    Get
      Return mMsg
    End Get
  End Property

  ''' <summary>
  ''' バックグラウンドフラグ
  ''' </summary>
  ''' <returns>バックグラウンドフラグ</returns>
  Public ReadOnly Property ServiceMode() As Boolean
    Get
      Return mServiceMode
    End Get
  End Property

  ''' <summary>
  ''' コンストラクタ
  ''' </summary>
  ''' <param name="aStringTokens">文字列解析用トークン</param>
  ''' <param name="aMsg">メッセージコントロール</param>
  ''' <param name="aServiceMode">バックグラウンドフラグ</param>
  ''' <param name="aReservedWord">ベースマクロ定数</param>
  ''' <param name="aReservedEscapeWord">ベースマクロエスケープ対象文字変換定数</param>
  Public Sub New(ByVal aStringTokens As StringTokenizerOfeDocArrangementClass,
                 ByVal aMsg As MessageControlClass,
                 ByVal aServiceMode As Boolean,
                 ByVal aReservedWord As Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)),
                 Optional ByVal aReservedEscapeWord As Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)) = Nothing)
    mStringTokenizer = aStringTokens
    mMsg = aMsg
    mServiceMode = aServiceMode
    mBaseReservedWord = aReservedWord
    ' A missing escape table becomes an empty dictionary, so Macro can call ContainsKey on it
    ' without a null test.
    mBaseReservedEscapeWord = If(aReservedEscapeWord Is Nothing, New Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String))(), aReservedEscapeWord)
  End Sub

  ''' <summary>
  ''' マクロ実行
  ''' </summary>
  ''' <param name="aMacroName">マクロ名</param>
  ''' <param name="aArg">引数</param>
  ''' <param name="aResult">マクロ実行結果</param>
  ''' <returns>マクロが存在すればtrue</returns>
  Public Function Macro(ByVal aMacroName As String, ByVal aArg As List(Of String), ByRef aResult As String) As Boolean
    ' The name is stored before the lookup, so a handler calling OutputMessage reports it; it is
    ' stored even when no macro matches.
    mMacroName = aMacroName
    ' If a name exists in both tables, the base table wins and the escape entry is never reached.
    ' On a miss aResult is left unchanged and False is returned.
    If mBaseReservedWord.ContainsKey(aMacroName) Then
      aResult = mBaseReservedWord(aMacroName)(Me, aMacroName, aArg)
      Return True
    ElseIf mBaseReservedEscapeWord.ContainsKey(aMacroName) Then
      aResult = mBaseReservedEscapeWord(aMacroName)(Me, aMacroName, aArg)
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' メッセージを出力する
  ''' </summary>
  ''' <param name="aMessage">メッセージ</param>
  Public Sub OutputMessage(ByVal aMessage As String)
    ' Appends the current macro name in brackets and sends the message with the "正常" level.
    mMsg.MessageOut(aMessage & String.Format(" マクロ名[{0}]", mMacroName), "正常", "")
  End Sub

End Class
