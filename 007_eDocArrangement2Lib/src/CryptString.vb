' Keeps one string in a file as RC4-encrypted bytes, keyed by a fixed password plus a random salt
' that is created on each write. The file holds the salt bytes, a single zero byte, and then the
' cipher bytes. The reader splits the file at the first zero byte and rebuilds the same key from
' the salt. Both directions run inside a lambda passed to CommonLibClass.Retry: it returns False
' on a plain IOException and True otherwise, and a False result from Retry becomes an exception
' naming the file.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' CRYPTSTGファイルに暗号化文字列を出力して保持する
''' ※読み書きの際には常にファイル操作が発生します。読み書き回数が少ない小規模のデータのみの利用を想定しています。
''' ※暗号強度は必要最低限とし、ファイル盗難に対する対策ではありません。
''' </summary>
Public Class CryptString
    ''' <summary>
    ''' Only the writer uses this length; the reader finds the end of the salt by the zero
    ''' separator.
    ''' </summary>
    Private Const SALT_BYTE_LENGTH = 8
    ''' <summary>
    ''' This is concatenated with the Base64 salt to form the key, so changing it leaves existing
    ''' files undecryptable.
    ''' </summary>
    Private Const _PASSWORD As String = "<CRYPT_PASSWORD>"

    Public Shared Sub EncryptStringToFile(ByVal originalString As String, ByVal cryptFileName As String)

        '-----------------------------------------------------------------------------------
        'ファイル書き込みリトライ
        '-----------------------------------------------------------------------------------
        If Not CommonLibClass.Retry(
            Function()
                Try
                    'ファイルオープン
                    Using sw As New FileStream(cryptFileName, FileMode.Create, FileAccess.Write)

                        '-----------------------------------------------------------------------------------
                        'ソルト計算
                        '-----------------------------------------------------------------------------------
                        Dim saltBin As Byte() = New Byte(SALT_BYTE_LENGTH - 1) {}
                        Dim rng As New RNGCryptoServiceProvider()
                        ' Non-zero bytes are required because the reader stops the salt at the
                        ' first zero byte; a zero inside the salt would cut it short and produce
                        ' the wrong key.
                        rng.GetNonZeroBytes(saltBin)

                        '-----------------------------------------------------------------------------------
                        'データ暗号化・書き込み
                        '-----------------------------------------------------------------------------------
                        Dim dataBin As Byte() = CryptRc4Class.Crypt(Encoding.UTF8.GetBytes(originalString), _PASSWORD + Convert.ToBase64String(saltBin))
                        sw.Write(saltBin, 0, saltBin.Length)
                        sw.WriteByte(0)
                        sw.Write(dataBin, 0, dataBin.Length)
                    End Using
                Catch ex1 As System.IO.IOException When ex1.GetType() Is GetType(System.IO.IOException)
                    Return False
                End Try
                Return True
            End Function) Then
            Throw New Exception(String.Format("ファイル ""{0}"" の書き込みリトライに失敗しました。", cryptFileName))
        End If
    End Sub

    Public Shared Function DecryptFileToString(ByVal cryptFileName As String) As String
        ' The file is checked first because a missing file raises FileNotFoundException, which the
        ' filter below does not catch.
        If Not File.Exists(cryptFileName) Then
            Throw New Exception(String.Format("ファイル ""{0}"" は存在しません。", cryptFileName))
        End If

        '-----------------------------------------------------------------------------------
        'ファイル読み込みリトライ
        '-----------------------------------------------------------------------------------
        Dim ret As String = ""
        If Not CommonLibClass.Retry(
            Function()
                Try
                    Dim ssalt As Byte() = New Byte() {}
                    Dim dataBin As Byte() = New Byte() {}

                    'ファイルオープン
                    Using sr As New FileStream(cryptFileName, FileMode.Open, FileAccess.Read)

                        '-----------------------------------------------------------------------------------
                        'データ読込み
                        '-----------------------------------------------------------------------------------
                        Dim saltBytes As New List(Of Byte)
                        Do While sr.Position < sr.Length
                            Dim b As Integer = sr.ReadByte()
                            If b = 0 Then
                                Exit Do
                            End If
                            saltBytes.Add(CByte(b))
                        Loop
                        ssalt = saltBytes.ToArray()
                        ' The array takes the bytes left after the separator; e.g. a 21-byte file
                        ' with 8 salt bytes leaves Position 9 and an upper bound of 11, so 12
                        ' bytes are read.
                        ReDim dataBin(CInt(sr.Length - sr.Position - 1))
                        sr.Read(dataBin, 0, dataBin.Length)
                    End Using

                    'データ複合化
                    ret = Encoding.UTF8.GetString(CryptRc4Class.Crypt(dataBin, _PASSWORD + Convert.ToBase64String(ssalt)))
                Catch ex1 As System.IO.IOException When ex1.GetType() Is GetType(System.IO.IOException)
                    Return False
                End Try
                Return True
            End Function) Then
            Throw New Exception(String.Format("ファイル ""{0}"" の読み込みリトライに失敗しました。", cryptFileName))
        End If

        ' ret holds the text from the attempt that succeeded.
        Return ret
    End Function

End Class
