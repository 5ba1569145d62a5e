''' <summary>
''' MessageControlClass に登録する出力先（ラベル、リスト、ログ等）の共通の振る舞い。
''' </summary>
Public Interface MessageBehavior
    Sub Output(ByVal vMessage As String, Optional ByVal vKey As String = "")
End Interface

''' <summary>
''' メッセージボックスを出力先とする時の振る舞い。押されたボタンを返す。
''' </summary>
Public Interface MessageBoxBehavior
    Function Output(ByVal vMessage As String, Optional ByVal vKey As String = "") As System.Windows.Forms.DialogResult
End Interface

''' <summary>
''' プログレスバーのように件数を数える出力先の振る舞い。
''' </summary>
Public Interface CounterBehavior
    Sub CountUp(ByVal vMany As Integer)
    Sub Clear()
    Property Max As Integer
    Property Value As Integer
    Function IsFull() As Boolean
End Interface
