Namespace Global.BelvoRo.Text.Encoding

    ''' <summary>
    ''' 画面やマクロで指定する文字コード名（SJIS, UTF-8, UTF-8WB, UTF-16, UTF-16BE, EUC, JIS）からエンコーディングを得る
    ''' </summary>
    Public Module EncodingModule

        ''' <summary>
        ''' 文字コード名に対応するエンコーディングを返す。UTF-8 はBOMなし、UTF-8WB はBOM付き。
        ''' </summary>
        ''' <param name="name">文字コード名（大文字小文字は区別しない）</param>
        ''' <returns>エンコーディング。名前が不明なら ArgumentException を投げる</returns>
        Public Function GetEncoding(name As String) As System.Text.Encoding
            Select Case If(name, "").ToLower()
                Case "sjis", "shift_jis", "shift-jis", "shiftjis"
                    Return System.Text.Encoding.GetEncoding("shift_jis")
                Case "utf-8", "utf8"
                    Return New System.Text.UTF8Encoding(False)
                Case "utf-8wb", "utf8wb"
                    Return New System.Text.UTF8Encoding(True)
                Case "utf-16", "utf16", "utf-16le", "utf16le"
                    Return System.Text.Encoding.Unicode
                Case "utf-16be", "utf16be"
                    Return System.Text.Encoding.BigEndianUnicode
                Case "euc", "euc-jp", "eucjp"
                    Return System.Text.Encoding.GetEncoding("euc-jp")
                Case "jis", "iso-2022-jp"
                    Return System.Text.Encoding.GetEncoding("iso-2022-jp")
                Case Else
                    Throw New ArgumentException(String.Format("使用できない文字コード名です。 {0}", name), NameOf(name))
            End Select
        End Function

    End Module

End Namespace
