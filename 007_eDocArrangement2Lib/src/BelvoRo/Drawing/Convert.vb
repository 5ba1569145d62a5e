Imports System.Drawing.Imaging

Namespace Global.BelvoRo.Drawing

    ''' <summary>
    ''' 画像形式の変換に使う補助
    ''' </summary>
    Public Class Convert

        ''' <summary>
        ''' 画像形式に対応するエンコーダー情報を返す。見つからなければ Nothing。
        ''' </summary>
        Public Shared Function GetImageCodecInfo(format As ImageFormat) As ImageCodecInfo
            For Each codec As ImageCodecInfo In ImageCodecInfo.GetImageEncoders()
                If codec.FormatID = format.Guid Then
                    Return codec
                End If
            Next
            Return Nothing
        End Function

    End Class

End Namespace
