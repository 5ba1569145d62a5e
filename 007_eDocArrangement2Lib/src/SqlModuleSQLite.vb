''' <summary>
''' SqlCreateClass が値を SQL 文に埋め込む時のデータベース毎のエスケープ処理。
''' </summary>
Public Interface SqlModuleInterface
    Function EscapeString(ByVal aValue As String) As String
    Function EscapeNumeric(ByVal aValue As String) As String
    Function EscapeDateTime(ByVal aValue As String) As String
End Interface

''' <summary>
''' SQLite 用のエスケープ処理。
''' </summary>
Public Class SqlModuleSQLite
    Implements SqlModuleInterface

    Public Function EscapeString(ByVal aValue As String) As String Implements SqlModuleInterface.EscapeString
        Return "'" & If(aValue, "").Replace("'", "''") & "'"
    End Function

    Public Function EscapeNumeric(ByVal aValue As String) As String Implements SqlModuleInterface.EscapeNumeric
        Dim number As Decimal
        If Not Decimal.TryParse(aValue, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, number) Then
            Throw New Exception("SqlModuleSQLite:数値ではない値をSQLに指定しました。値=""" & aValue & """")
        End If
        Return number.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Function EscapeDateTime(ByVal aValue As String) As String Implements SqlModuleInterface.EscapeDateTime
        Return "'" & CDate(aValue).ToString("yyyy-MM-dd HH:mm:ss") & "'"
    End Function

End Class
