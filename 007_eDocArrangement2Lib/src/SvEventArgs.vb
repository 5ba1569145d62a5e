''' <summary>
''' データベースからの読み込み時に1行読み込まれるごとに発生するイベント用
''' </summary>
Public Class SvEventArgs
    Inherits EventArgs
    ''' <summary>読み込んだレコードの各フィールド</summary>
    Public field As String()
    ''' <summary>読み込んだレコード数</summary>
    Public countRecord As Integer
End Class
