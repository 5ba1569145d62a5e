Imports System.IO

Namespace Global.BelvoRo.Text

    ''' <summary>
    ''' ファイルの文字コードを推定する（Ude.NetStandard の CharsetDetector による）
    ''' </summary>
    Public Class Ude

        ''' <summary>
        ''' ファイルの内容から文字コードを推定する
        ''' </summary>
        ''' <param name="fileName">ファイル名</param>
        ''' <returns>推定したエンコーディング。推定できなければ Nothing</returns>
        Public Shared Function DetectEncoding(fileName As String) As System.Text.Encoding
            Dim detector As New Global.Ude.CharsetDetector()
            Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                detector.Feed(fs)
                detector.DataEnd()
            End Using
            If detector.Charset Is Nothing Then
                Return Nothing
            End If
            Select Case detector.Charset.ToUpper()
                Case "SHIFT-JIS", "SHIFT_JIS"
                    Return System.Text.Encoding.GetEncoding("shift_jis")
                Case "UTF-8"
                    Return New System.Text.UTF8Encoding(False)
                Case "ASCII"
                    Return System.Text.Encoding.ASCII
                Case Else
                    Try
                        Return System.Text.Encoding.GetEncoding(detector.Charset)
                    Catch ex As ArgumentException
                        Return Nothing
                    End Try
            End Select
        End Function

    End Class

End Namespace
