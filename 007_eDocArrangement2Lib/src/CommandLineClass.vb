''' <summary>
''' 起動時のコマンドライン引数（実行ファイル名を除く）。
''' </summary>
Public Class CommandLineClass

    Public ReadOnly Property Arguments As String() = Environment.GetCommandLineArgs().Skip(1).ToArray()

End Class
