Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' 設定ファイル（TreeDBClass）に保存するプロダクトIDを扱う。
''' プロダクトIDは 5 文字ずつハイフンで区切った 20 文字で、製品コード・シリアル番号・検査文字からなる。
''' 検査文字は秘密鍵とソルトで求めるため、それを満たすIDだけが正しいプロダクトIDになる。
''' </summary>
Public Class ProductIdForTreeDBClass

    Private Const PRODUCT_THREAD As String = "ProductID"
    Private Const PRODUCT_ID_LENGTH As Integer = 20
    Private Const SERIAL_LENGTH As Integer = 8
    Private Const BASE32 As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ234567"

    Private mTree As TreeDBClass
    Private mProductCode As String
    Private mSecret As String
    Private mSalt As String

    Public Sub New(ByVal aTree As TreeDBClass, ByVal aProductCode As String, ByVal aSecret As String, ByVal aSalt As String)
        mTree = aTree
        mProductCode = aProductCode
        mSecret = aSecret
        mSalt = aSalt
    End Sub

    ''' <summary>
    ''' 保存されているプロダクトID（なければ空文字）。設定すると保存する。
    ''' </summary>
    Public Property ProductID As String
        Get
            If Not mTree.Exists(PRODUCT_THREAD) Then Return ""
            Return mTree.Thread(PRODUCT_THREAD).DataValue("ProductID")
        End Get
        Set(value As String)
            mTree.CreateThread(PRODUCT_THREAD).AddData(FormatProductID(value), "ProductID")
        End Set
    End Property

    ''' <summary>
    ''' 英数字以外を除いて大文字にし、5 文字ごとにハイフンで区切る。
    ''' </summary>
    Public Function FormatProductID(ByVal aProductID As String) As String
        Dim chars As New StringBuilder
        For Each c As Char In If(aProductID, "").ToUpperInvariant()
            If (c >= "A"c AndAlso c <= "Z"c) OrElse (c >= "0"c AndAlso c <= "9"c) Then chars.Append(c)
        Next
        Dim groups As New List(Of String)
        For i As Integer = 0 To chars.Length - 1 Step 5
            groups.Add(chars.ToString(i, Math.Min(5, chars.Length - i)))
        Next
        Return String.Join("-", groups)
    End Function

    ''' <summary>
    ''' 製品コードが一致し、検査文字がシリアル番号から求めたものと一致すれば真。
    ''' </summary>
    Public Function ValidProductID(ByVal aProductID As String) As Boolean
        Dim id As String = FormatProductID(aProductID).Replace("-", "")
        If id.Length <> PRODUCT_ID_LENGTH OrElse Not id.StartsWith(mProductCode) Then Return False
        Dim serial As String = id.Substring(mProductCode.Length, SERIAL_LENGTH)
        Dim check As String = id.Substring(mProductCode.Length + SERIAL_LENGTH)
        Return String.Equals(check, ComputeCheck(serial, check.Length), StringComparison.Ordinal)
    End Function

    Private Function ComputeCheck(ByVal aSerial As String, ByVal aLength As Integer) As String
        Using hmac As New HMACSHA256(Encoding.UTF8.GetBytes(mSecret))
            Dim hash As Byte() = hmac.ComputeHash(Encoding.UTF8.GetBytes(mSalt & mProductCode & aSerial))
            Dim result As New StringBuilder
            For i As Integer = 0 To aLength - 1
                result.Append(BASE32(hash(i) And 31))
            Next
            Return result.ToString()
        End Using
    End Function

    ''' <summary>
    ''' 使用者名を保存する。
    ''' </summary>
    Public Sub SetUserName(ByVal aUserName As String)
        mTree.CreateThread(PRODUCT_THREAD).AddData(aUserName, "UserName")
    End Sub

End Class
