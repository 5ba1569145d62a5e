Namespace Global.BelvoRo.Text

    ''' <summary>
    ''' 自然順（文字列中の数字の並びを数値として比べる順）の比較
    ''' </summary>
    Public Class NaturalSortOrder

        ''' <summary>
        ''' 2つの文字列を自然順で比較する。数字の並びは数値として、それ以外は大文字小文字を区別せずに比べる。
        ''' 例: "file2" &lt; "file10"
        ''' </summary>
        ''' <returns>value1 が前なら負、同じなら 0、後なら正</returns>
        Public Shared Function CompareOriginal(value1 As String, value2 As String) As Integer
            Dim a As String = If(value1, "")
            Dim b As String = If(value2, "")
            Dim i As Integer = 0
            Dim j As Integer = 0
            While i < a.Length AndAlso j < b.Length
                If Char.IsDigit(a(i)) AndAlso Char.IsDigit(b(j)) Then
                    Dim si As Integer = i
                    Dim sj As Integer = j
                    While i < a.Length AndAlso Char.IsDigit(a(i))
                        i += 1
                    End While
                    While j < b.Length AndAlso Char.IsDigit(b(j))
                        j += 1
                    End While
                    Dim na As String = a.Substring(si, i - si).TrimStart("0"c)
                    Dim nb As String = b.Substring(sj, j - sj).TrimStart("0"c)
                    Dim result As Integer = If(na.Length <> nb.Length, na.Length.CompareTo(nb.Length), String.CompareOrdinal(na, nb))
                    If result <> 0 Then Return result
                Else
                    Dim result As Integer = String.Compare(a(i).ToString(), b(j).ToString(), StringComparison.OrdinalIgnoreCase)
                    If result <> 0 Then Return result
                    i += 1
                    j += 1
                End If
            End While
            Dim rest As Integer = (a.Length - i).CompareTo(b.Length - j)
            If rest <> 0 Then Return rest
            Return String.CompareOrdinal(a, b)
        End Function

    End Class

End Namespace
