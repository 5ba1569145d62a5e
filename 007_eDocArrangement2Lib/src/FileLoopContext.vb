''' <summary>
''' FileLoopマクロの作業情報を顕示的に運ぶコンテキストオブジェクト
''' </summary>
Public Class FileLoopContext
    ''' <summary>
    ''' Plain auto-properties with no validation. The path starts as Nothing and both counts start
    ''' at zero until set.
    ''' </summary>
    Public Property CurrentFilePath As String
    Public Property LoopCount As Integer
    Public Property FileCount As Integer
End Class
