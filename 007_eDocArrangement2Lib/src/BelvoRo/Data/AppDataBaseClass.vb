Namespace Global.BelvoRo.Data
    ''' <summary>
    ''' データベース接続の共通定義。
    ''' </summary>
    Public Class AppDataBaseClass

        ''' <summary>
        ''' 接続の権限。
        ''' </summary>
        Public Enum SESSION_RIGHT
            ReadAndWrite
        End Enum

    End Class
End Namespace
