' Implements RC4 stream encryption together with a text encoding that packs bytes five bits per
' character into a 32-character alphabet, plus a trailing checksum character. CryptString turns a
' string into Shift_JIS bytes, XORs them with the RC4 keystream derived from the password and
' encodes the result as text. DecryptString runs the same steps in reverse and relies on RC4 being
' its own inverse. Hex2An and An2Hex convert between hex text and the encoded text without
' encryption. The keystream table is rebuilt on every call, so calls share no state.
Option Strict Off
Option Explicit On

Public Class CryptRc4Class
    ' 暗号化するパスワードの長さは１バイト以上で制限は特にない

#Region  "初期値"
    ' 暗号化した時に０が出てくるとC言語で扱う場合、
    ' 終端文字のVbNullCharと同じになってしまうので
    ' 特になし
    ' メモ：VB6にはシフトJISの文字列をそのまま値にしていたが、
    '       Unicodeだと予期せぬエラーを起こす可能性があるため安直に削除
    Private Shared mAnData As String = _
        "ABCDEFGHIJKLMNOPQRSTUVWXYZ345679"
#End Region

    ' 文字列の暗号・複合
    ' vb実行例 [ encrypted = CryptString("文字列", "パスワード") ]
    ' vb実行例 [ original = DecryptString("暗号化された文字列", "パスワード") ]
    Public Shared Function CryptString(ByVal aString, _
        ByVal aPassword) As String
        ' The parameters are untyped, so which Crypt overload runs is decided at run time by the
        ' argument's type, and a String selects the Shift_JIS overload.
        CryptString = Byte2An(Crypt(aString, aPassword))
    End Function
    Public Shared Function DecryptString(ByVal aString, _
        ByVal aPassword) As String
        ' If the checksum fails, An2Byte returns an empty array, pCrypt returns it unchanged, and
        ' the result is an empty string.
        DecryptString = Byte2Str(Crypt(An2Byte(aString), aPassword))
    End Function

    ' 16進数の英数字文字列をANに変換する
    ' vb実行例 [ sData = Hex2An("03e9") ]
    Public Shared Function Hex2An(ByVal aHexData As String) As String
        Hex2An = Byte2An(Hex2Byte(aHexData))
    End Function

    ' AN文字列を16進数の英数字文字列に変換する
    ' vb実行例 [ sData = An2Hex("NT31") ]
    Public Shared Function An2Hex(ByVal aAnData As String) As String
        An2Hex = Byte2Hex(An2Byte(aAnData))
    End Function

    ' AN文字列をbyte配列に変換する
    Public Shared Function An2Byte(ByVal aAnData As String) As Byte()
        Dim mBData() As Byte
        Dim mBVbNull() As Byte 'VbNullChar
        Dim mBln() As Boolean
        Dim mCheckLen As Integer
        Dim mCheckSum As Integer
        Dim mIntSum As Integer
        Dim i As Integer
        Dim j As Integer

        ' 空文字の場合
        mBVbNull = System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes("")
        If aAnData.Length <= 0 Then
            An2Byte = mBVbNull
            Exit Function
        End If

        '中間処理（チェックサムの切り分け、長さのチェック）
        mCheckSum = mAnData.IndexOf(aAnData.Substring(aAnData.Length - 1, 1))
        ' The last character is the checksum and is split off before decoding. A checksum
        ' character outside the alphabet gives -1, which never equals the 0 to 31 sum, so such
        ' input also decodes to empty.
        aAnData = aAnData.Substring(0, aAnData.Length - 1)
        ReDim mBln(aAnData.Length * 5 - 1)
        mIntSum = 0
        For i = 0 To aAnData.Length - 1
            mCheckLen = mAnData.IndexOf(aAnData.Substring(i, 1))
            ' Characters outside the alphabet count as the value 0, both in the bits and in the
            ' running sum.
            If mCheckLen < 0 Then mCheckLen = 0
            mIntSum = mIntSum + mCheckLen
            mIntSum = mIntSum Mod 32
            For j = 0 To 4
                ' Each character supplies five bits, most significant first; for example, "9" is
                ' index 31 and yields 1,1,1,1,1.
                mBln(i * 5 + j) = (mCheckLen And (2 ^ (4 - j))) <> 0
            Next j
        Next i
        '中間処理（チェックサムの比較）
        If mCheckSum <> mIntSum Then
            An2Byte = mBVbNull
            Exit Function
        End If

        ' 整数に変換
        ReDim mBData(Math.Floor(mBln.Length / 8) - 1)
        ' Bits are regrouped eight at a time into Floor(bits/8) bytes, and leftover padding bits
        ' from Byte2An are dropped by the length check below. Example: "954" has the data "95" (31
        ' and 28, sum 27, which matches "4"), which gives the bits 1111111100 and the single byte
        ' 255.
        For i = 0 To mBln.Length - 1 Step 8
            mCheckLen = 0
            For j = 0 To 7
                mCheckLen = mCheckLen * 2
                If mBln.Length > i + j AndAlso mBln(i + j) Then
                    mCheckLen = mCheckLen Or 1
                End If
            Next j
            If mBData.Length > (i / 8) Then
                mBData(i / 8) = CByte(mCheckLen)
            End If
        Next i

        An2Byte = mBData
    End Function

    ' byte配列をAN文字列に変換する
    Public Shared Function Byte2An(ByVal aBytesData() As Byte) As String
        ' Bits are taken most significant first and read back five at a time, with the last group
        ' zero-padded, so n bytes give Ceiling(8n/5) characters plus one checksum character.
        ' Example: 255 gives 11111 (31, "9") and 11100 (28, "5"), with checksum (31+28) Mod 32 =
        ' 27 ("4"), so the result is "954"; an empty array gives "A".
        Dim mBln(aBytesData.Length * 8 - 1) As Boolean
        ' 配列に変換
        For i As Integer = 0 To aBytesData.Length - 1
            For j As Integer = 0 To 7
                mBln(i * 8 + j) = (aBytesData(i) And (2 ^ (7 - j))) <> 0
            Next j
        Next i
        Dim mStrData As String = ""
        Dim mCheckSum As Integer = 0
        For i As Integer = 0 To mBln.Length - 1 Step 5
            Dim mCheckLen As Integer = 0
            For j As Integer = 0 To 4
                mCheckLen = mCheckLen * 2
                If mBln.Length > i + j AndAlso mBln(i + j) Then
                    mCheckLen = mCheckLen Or 1
                End If
            Next j
            mStrData = mStrData + mAnData.Substring(mCheckLen, 1)
            mCheckSum = mCheckSum + mCheckLen
            mCheckSum = mCheckSum Mod 32
        Next i
        mStrData = mStrData + mAnData.Substring(mCheckSum, 1)
        Byte2An = mStrData
    End Function
    ' byte配列をシフトJISの文字列に変換する
    Public Shared Function Byte2Str(ByVal aBytesData() As Byte) As String
        'シフトJISの文字列に変換
        Byte2Str = System.Text.Encoding.GetEncoding("Shift_JIS").GetString(aBytesData)
    End Function
    ' byte配列を16進数の英数字文字列に変換する
    Public Shared Function Byte2Hex(ByVal aBytesData() As Byte) As String
        Dim mStrData As String = ""
        For i As Integer = 0 To aBytesData.Length - 1
            mStrData = mStrData + aBytesData(i).ToString("x2")
        Next i
        Byte2Hex = mStrData
    End Function

    ' 16進数の英数字文字列をバイト配列に変換する
    Public Shared Function Hex2Byte(ByVal aHexData As String) As Byte()
        Dim mBytesData() As Byte
        ' 空文字の場合
        If aHexData.Length = 0 Or aHexData.Length Mod 2 <> 0 Then
            ' Empty or odd-length hex text yields a one-element array rather than an empty one.
            ReDim mBytesData(0)
            Hex2Byte = mBytesData
            Exit Function
        End If

        ReDim mBytesData(aHexData.Length / 2 - 1)
        For i As Integer = 0 To aHexData.Length - 1 Step 2
            ' Each pair of hex digits becomes one byte, and a pair that is not hex makes
            ' Convert.ToInt32 throw FormatException.
            mBytesData(i / 2) = Convert.ToByte(Convert.ToInt32(aHexData.Substring(i, 2), 16))
        Next i
        Hex2Byte = mBytesData
    End Function

    ' 実際の暗号化処理
    Public Shared Function Crypt(ByVal aBytesData() As Byte, _
        ByVal aPwd As String) As Byte()
        Crypt = pCrypt(aBytesData, aPwd)
    End Function
    Public Shared Function Crypt(ByVal aStrData As String, _
        ByVal aPwd As String) As Byte()
        Crypt = pCrypt(System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(aStrData), aPwd)
    End Function
    Private Shared Function pCrypt(ByVal aBytesData() As Byte, _
        ByVal aPwd As String) As Byte()
        Dim i As Integer

        ' 空データの場合か、文字列は代入しない場合
        If aBytesData.Length = 0 Or aPwd.Length = 0 Then
            pCrypt = aBytesData
            Exit Function
        End If

#Region "辞書作成"
        Dim mDict1(255) As Integer
        Dim mDict2(255) As Integer
        Dim mDict3() As Byte = _
            System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(aPwd)
        Dim mSaveData(aBytesData.Length - 1) As Byte

        ' This is RC4 key scheduling: the password bytes repeat across 256 slots, and the table
        ' starts as 0 to 255 before being shuffled by swaps that the password drives.
        For i = 0 To mDict2.Length - 1
            mDict1(i) = Convert.ToInt32(mDict3(i Mod aPwd.Length))
            mDict2(i) = i
        Next i
        Dim j As Integer  '入れ替える文字
        Dim t As Integer  '入れ替えに使う一時変数
        j = 0
        For i = 0 To mDict2.Length - 1
            j = (j + mDict2(i) + mDict1(i)) Mod 256
            t = mDict2(i)
            mDict2(i) = mDict2(j)
            mDict2(j) = t
        Next

#End Region

        Dim l As Integer  '最終入れ替え場所 1
        Dim m As Integer  '最終入れ替え場所 2 
        Dim n As Integer

        l = 0
        m = 0
        ' For each byte, the two indexes advance, two table entries are swapped, and the data byte
        ' is XORed with the entry they select, so the same password decrypts what it encrypted.
        For i = 0 To aBytesData.Length - 1 Step 1
            l = (l + 1) Mod 256
            m = (m + mDict2(l)) Mod 256
            ' 文字を入れ替える
            n = mDict2(l)
            mDict2(l) = mDict2(m)
            mDict2(m) = n
            ' 排他的論理和で暗号
            n = mDict2((mDict2(l) + mDict2(m)) Mod 256)
            mSaveData(i) = Convert.ToByte(aBytesData(i) Xor n)
        Next

        pCrypt = mSaveData
    End Function

End Class
