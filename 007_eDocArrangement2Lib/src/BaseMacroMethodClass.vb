Option Strict On
Option Explicit On

''' <summary>
''' マクロメソッド
''' </summary>
Public MustInherit Class BaseMacroMethodClass
  '''<summary>マクロ名</summary>
  Protected mMacroName As String

  ''' <summary>
  ''' メソッド
  ''' </summary>
  ''' <param name="aArgument">string型引数リスト</param>
  ''' <returns>処理結果文字列</returns>
  Public MustOverride Function Method(ByVal aArgument As List(Of String)) As String

  ''' <summary>
  ''' コンストラクタ
  ''' </summary>
  ''' <param name="aMacroName">マクロ名</param>
  Public Sub New(ByVal aMacroName As String)
    mMacroName = aMacroName
  End Sub

  ''' <summary>
  ''' マクロを実行する
  ''' </summary>
  ''' <param name="aArgument">マクロ引数</param>
  ''' <returns>マクロ実行結果</returns>
  Public Function Execute(ByVal aArgument As List(Of String)) As String
    ' The public entry point. It passes the arguments unchanged to the subclass's Method.
    Return Me.Method(aArgument)
  End Function
End Class
