' Helpers shared by the AI macros: read the client connection settings from a local TreeDB file,
' turn image paths into plain paths or base64 data URIs, send JSON POST and GET requests with an
' optional X-Api-Key header, build request bodies by string concatenation, and unpack the parsed
' JSON reply into a user-data thread. The ClientSettings object supplies BaseUrl, ApiKey and
' IsRemote, and the other helpers take these as parameters. The response helpers expect the parsed
' tree to wrap each JSON object in a "hash" thread, each array in an "array" thread and each
' scalar under "value". StoreResultToUserData and StoreConnectError both replace the result thread
' and always write _status and _error, so callers see the same shape on success and on connection
' failure.
Imports System.IO
Imports System.Net
Imports System.Text

''' <summary>
''' AI マクロ群の共通ヘルパ
'''
''' 役割別に以下の責務を持つ:
'''   - 設定読み込み      (LoadClientSettings)
'''   - 画像指定           (BuildImageEntry = 画像パス / base64 Data URI に自動切替)
'''   - エンコード         (EncodeImageToDataUri)
'''   - HTTP IO            (HttpPostJson / HttpGet)
'''   - リクエスト本文     (BuildRequestJson / BuildEchoJson)  ※ 文字列連結のみで構築
'''   - レスポンス処理     (StoreResultToUserData / GetRootHash / GetScalar)
'''   - job_id 取得        (ExtractJobId)
'''   - ユーザーデータ補助 (GetThreadOrNothing / ReadImageList / StoreConnectError)
''' </summary>
Public Class AppAiMacroClass

#Region "クライアント設定読み込み"
    ''' <summary>TreeDB から host / port / api_key を読み込む。失敗時は既定値</summary>
    Public Class ClientSettings
        ''' <summary>
        ''' These defaults stay in place when the settings file is absent or unreadable, or a key is
        ''' blank; LoadClientSettings overwrites each field on its own.
        ''' </summary>
        Public Host As String = "127.0.0.1"
        Public Port As String = "8765"
        Public ApiKey As String = ""

        ''' <summary>host（正規化済み小文字）が 127.0.0.1/localhost/::1 でなければ true = データ転送要</summary>
        Public ReadOnly Property IsRemote() As Boolean
            Get
                ' The host is null-safe, trimmed and lower-cased before the comparison, so "
                ' LocalHost " counts as local, and an empty host is also treated as local.
                Dim h As String = If(Me.Host, "").Trim().ToLower()
                Return h <> "" AndAlso h <> "127.0.0.1" AndAlso h <> "localhost" AndAlso h <> "::1"
            End Get
        End Property

        ''' <summary>サーバーの base URL（例: http://127.0.0.1:8765/api/v1）</summary>
        Public ReadOnly Property BaseUrl() As String
            Get
                ' Always plain http; Host and Port are inserted exactly as stored, after the
                ' trimming done in LoadClientSettings.
                Return $"http://{Me.Host}:{Me.Port}/api/v1"
            End Get
        End Property
    End Class

    ''' <summary>TreeDB から接続設定を読み込む</summary>
    Public Shared Function LoadClientSettings() As ClientSettings
        ' Starts from the defaults, so every early return or swallowed failure below still yields
        ' a usable object.
        Dim lSettings As New ClientSettings
        Try
            Dim lTempFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            Dim lDbFile As String = $"{lTempFolder}\BelvoRo\eDocAIServer\eDocAIServer.db"
            ' When the file is missing, TreeDB is never opened and the defaults are returned.
            If Not File.Exists(lDbFile) Then Return lSettings

            ' The Finally block disconnects even when a read throws. The outer Catch swallows any
            ' exception, including one from the constructor, and returns whatever has been
            ' assigned so far.
            Dim lTreeDB As New TreeDBClass(lDbFile, 65536)
            Try
                Dim lHost As String = lTreeDB.DataValueOfPath("\Client\host\")
                Dim lPort As String = lTreeDB.DataValueOfPath("\Client\port\")
                Dim lApiKey As String = lTreeDB.DataValueOfPath("\Client\api_key\")
                ' A blank or whitespace-only value keeps its default. Other values are trimmed, so
                ' " 9000 " becomes "9000".
                If Not String.IsNullOrWhiteSpace(lHost) Then lSettings.Host = lHost.Trim()
                If Not String.IsNullOrWhiteSpace(lPort) Then lSettings.Port = lPort.Trim()
                If Not String.IsNullOrWhiteSpace(lApiKey) Then lSettings.ApiKey = lApiKey.Trim()
            Finally
                lTreeDB.Disconnect()
            End Try
        Catch
            ' 設定読み込み失敗時は既定値を使用
        End Try
        Return lSettings
    End Function
#End Region

#Region "画像指定・base64エンコード"
    ''' <summary>画像エントリをフォーマット（リモート時は base64 Data URI、ローカル時は絶対パス）</summary>
    Public Shared Function BuildImageEntry(aPath As String, aIsRemote As Boolean) As String
        ' Only a remote host gets the file content inline. A local server receives the path string
        ' unchanged, and the string is not made absolute here.
        Return If(aIsRemote, EncodeImageToDataUri(aPath), aPath)
    End Function

    ''' <summary>画像ファイルを base64 Data URI に変換する</summary>
    Public Shared Function EncodeImageToDataUri(aPath As String) As String
        ' The extension is matched in lower case, so "scan.JPG" gives "data:image/jpeg;base64,…".
        ' An unknown extension falls back to application/octet-stream.
        Dim lExt As String = Path.GetExtension(aPath).ToLower()
        Dim lMime As String
        Select Case lExt
            Case ".jpg", ".jpeg" : lMime = "image/jpeg"
            Case ".png" : lMime = "image/png"
            Case ".gif" : lMime = "image/gif"
            Case ".bmp" : lMime = "image/bmp"
            Case ".webp" : lMime = "image/webp"
            Case ".tif", ".tiff" : lMime = "image/tiff"
            Case Else : lMime = "application/octet-stream"
        End Select

        ' The whole file is read into memory, and base64 adds about a third to the size. A missing
        ' file raises the exception from File.ReadAllBytes to the caller.
        Dim b64 As String = Convert.ToBase64String(File.ReadAllBytes(aPath))
        Return $"data:{lMime};base64,{b64}"
    End Function
#End Region

#Region "HTTP通信"
    ''' <summary>POST リクエスト送信</summary>
    Public Shared Function HttpPostJson(aUrl As String, aBody As String, aApiKey As String, aTimeoutMs As Integer) As String
        Dim lReq As HttpWebRequest = WebRequest.Create(aUrl)
        lReq.Method = "POST"
        lReq.ContentType = "application/json; charset=utf-8"
        ' Timeout limits the connect and GetResponse calls. ReadWriteTimeout limits the body
        ' stream writes and reads.
        lReq.Timeout = aTimeoutMs
        lReq.ReadWriteTimeout = aTimeoutMs
        If Not String.IsNullOrEmpty(aApiKey) Then
            lReq.Headers.Add("X-Api-Key", aApiKey)
        End If

        ' The body is UTF-8 without a BOM. ContentLength must be the byte count and must be set
        ' before GetRequestStream; each Japanese character takes three bytes, so the character
        ' count would be too small.
        Dim lBytes() As Byte = New System.Text.UTF8Encoding(False).GetBytes(aBody)
        lReq.ContentLength = lBytes.Length
        Using lStream As Stream = lReq.GetRequestStream()
            lStream.Write(lBytes, 0, lBytes.Length)
        End Using

        ' An HTTP error status (4xx/5xx) arrives as a WebException that carries a Response. Its
        ' body is returned like a success, so the caller can read the server's error JSON. Only
        ' failures without a response, such as a timeout or a refused connection, are rethrown.
        Try
            Using lResp As HttpWebResponse = lReq.GetResponse()
                Return ReadResponse(lResp)
            End Using
        Catch ex As WebException
            If ex.Response IsNot Nothing Then
                Using lResp As HttpWebResponse = ex.Response
                    Return ReadResponse(lResp)
                End Using
            End If
            Throw
        End Try
    End Function

    ''' <summary>GET リクエスト送信</summary>
    Public Shared Function HttpGet(aUrl As String, aApiKey As String, aTimeoutMs As Integer) As String
        Dim lReq As HttpWebRequest = WebRequest.Create(aUrl)
        lReq.Method = "GET"
        lReq.Timeout = aTimeoutMs
        lReq.ReadWriteTimeout = aTimeoutMs
        If Not String.IsNullOrEmpty(aApiKey) Then
            lReq.Headers.Add("X-Api-Key", aApiKey)
        End If

        Try
            Using lResp As HttpWebResponse = lReq.GetResponse()
                Return ReadResponse(lResp)
            End Using
        Catch ex As WebException
            ' Unlike HttpPostJson, an error status is not read: the response is closed and the
            ' WebException reaches the caller.
            If ex.Response IsNot Nothing Then ex.Response.Close()
            Throw
        End Try
    End Function

    Private Shared Function ReadResponse(aResp As HttpWebResponse) As String
        ' The body is always decoded as UTF-8, whatever charset the response declares.
        Using lReader As New StreamReader(aResp.GetResponseStream(), New System.Text.UTF8Encoding(False))
            Return lReader.ReadToEnd()
        End Using
    End Function
#End Region

#Region "リクエスト本文構築（文字列連結のみ）"
    ''' <summary>JSON 文字列エスケープ（引用符付きで返す）</summary>
    Public Shared Function JStr(aValue As String) As String
        ' Nothing becomes an empty JSON string, so JStr(Nothing) returns two quote characters.
        ' Escaping is delegated to JsonClass.EscapeString, and only the surrounding quotes are
        ' added here.
        Dim lJson As New JsonClass
        Return """" & lJson.EscapeString(If(aValue, "")) & """"
    End Function

    ''' <summary>リクエスト本文 JSON を構築する（単一 / マルチ / source フィールド対応）</summary>
    ''' <param name="aSource">省略可。指定時は "source":"value" フィールドを追加する</param>
    Public Shared Function BuildRequestJson(aInstruction As String, aImages As List(Of String), aForceSingle As Boolean,
                                            aCombine As String, aResultName As String, aPromptName As String,
                                            aThink As String, aResultFile As String, aEchoName As String,
                                            aEchoThread As DataClass, Optional aSource As String = "") As String
        Dim lSb As New StringBuilder
        lSb.Append("{")
        lSb.Append("""instruction"":").Append(JStr(aInstruction))

        ' Single mode sends only aImages(0) under "image" and omits "combine". An empty list would
        ' throw here, which ReadImageList prevents by rejecting empty lists.
        If aForceSingle Then
            lSb.Append(",""image"":").Append(JStr(aImages(0)))
        Else
            ' Multi mode keeps the list order. "combine" is always present, for example
            ' "images":["a","b"],"combine":"" when aCombine is Nothing.
            lSb.Append(",""images"":[")
            For i As Integer = 0 To aImages.Count - 1
                If i > 0 Then lSb.Append(",")
                lSb.Append(JStr(aImages(i)))
            Next
            lSb.Append("]")
            lSb.Append(",""combine"":").Append(JStr(If(aCombine, "")))
        End If

        ' result_name, system_prompt and think are always sent, each as an empty string when
        ' Nothing.
        lSb.Append(",""result_name"":").Append(JStr(aResultName))
        lSb.Append(",""system_prompt"":").Append(JStr(If(aPromptName, "")))
        lSb.Append(",""think"":").Append(JStr(If(aThink, "")))

        If Not String.IsNullOrEmpty(aSource) Then
            lSb.Append(",""source"":").Append(JStr(aSource))
        End If

        ' echo is only sent together with result_file. A Nothing echo thread still produces
        ' {"name":"…","data":{}}.
        If Not String.IsNullOrEmpty(aResultFile) Then
            lSb.Append(",""result_file"":").Append(JStr(aResultFile))
            lSb.Append(",""echo"":").Append(BuildEchoJson(aEchoName, aEchoThread))
        End If

        lSb.Append("}")
        Return lSb.ToString()
    End Function

    ''' <summary>echo オブジェクト JSON を構築（文字列データのみ）</summary>
    Private Shared Function BuildEchoJson(aEchoName As String, aEchoThread As DataClass) As String
        Dim lSb As New StringBuilder
        lSb.Append("{""name"":").Append(JStr(If(aEchoName, "")))
        lSb.Append(",""data"":{")
        Dim lFirst As Boolean = True
        If aEchoThread IsNot Nothing Then
            ' Only direct Data-type children are copied, in key order, and nested threads are
            ' skipped. lFirst keeps the commas correct. Example: {a:"1", sub:{…}, b:"2"} gives
            ' "data":{"a":"1","b":"2"}.
            For Each aKey As String In aEchoThread.Key
                If aEchoThread.DataType(aKey) = DataClass.eDataType.Data Then
                    If Not lFirst Then lSb.Append(",")
                    lSb.Append(JStr(aKey)).Append(":").Append(JStr(aEchoThread.DataValue(aKey)))
                    lFirst = False
                End If
            Next
        End If
        lSb.Append("}}")
        Return lSb.ToString()
    End Function
#End Region

#Region "レスポンス処理・ユーザーデータ格納"
    ''' <summary>
    ''' JSON 応答を解析し result_name スレッドに X 方式（構造保持・リーフキー → 値）で格納
    ''' 戻り値: "_status"（小文字）
    ''' </summary>
    Public Shared Function StoreResultToUserData(aResponseJson As String, aResultName As String, aUserData As DataClass) As String
        Dim lJson As New JsonClass
        lJson.Parse(aResponseJson)
        Dim lRoot As DataClass = GetRootHash(lJson)

        ' The old result thread is removed first, so no keys from an earlier call survive. If the
        ' reply has no root object, the new thread gets only an empty _status and _error, and ""
        ' is returned.
        If aUserData.Exists(aResultName) Then aUserData.RemoveData(aResultName)
        Dim lThread As DataClass = aUserData.CreateThread(aResultName)

        Dim lStatus As String = ""
        Dim lError As String = ""
        If lRoot IsNot Nothing Then
            lStatus = GetScalar(lRoot, "status")
            ' error is read as a nested path, so it only yields text when "error" is an object
            ' holding a scalar "message".
            lError = GetScalar(lRoot, "error", "message")

            If lRoot.Exists("result") AndAlso lRoot.DataType("result") = DataClass.eDataType.Thread Then
                ExpandContainer(lRoot.Thread("result"), lThread)
            End If
        End If

        ' Both keys are written even when empty, so callers can rely on them existing.
        lThread.AddData(lStatus, "_status")
        lThread.AddData(lError, "_error")
        ' _status keeps the server's casing, but the return value is lower-cased, so "Done"
        ' returns "done".
        Return lStatus.ToLower()
    End Function

    ''' <summary>JSON のルート hash スレッドを取得（"hash" キーが無ければ Nothing）</summary>
    Public Shared Function GetRootHash(aJson As JsonClass) As DataClass
        ' Returns Nothing for a null parser, no data, or a root that is not an object, such as a
        ' top-level array.
        If aJson Is Nothing OrElse aJson.Data Is Nothing Then Return Nothing
        If aJson.Data.Exists("hash") AndAlso aJson.Data.DataType("hash") = DataClass.eDataType.Thread Then
            Return aJson.Data.Thread("hash")
        End If
        Return Nothing
    End Function

    ''' <summary>result 値オブジェクトを走査（hash/array コンテナの再帰展開）</summary>
    Private Shared Sub ExpandContainer(aNode As DataClass, aTargetThread As DataClass)
        If aNode Is Nothing Then Return

        ' The result object's keys become direct children of the target, with no extra thread for
        ' "result" itself. Array elements are stored under the array's own element keys, and a
        ' scalar result is stored under "value". Only Thread-type children are expanded.
        If aNode.Exists("hash") AndAlso aNode.DataType("hash") = DataClass.eDataType.Thread Then
            Dim lHash As DataClass = aNode.Thread("hash")
            For Each aKey As String In lHash.Key
                If lHash.DataType(aKey) = DataClass.eDataType.Thread Then
                    ExpandValueNode(lHash.Thread(aKey), aKey, aTargetThread)
                End If
            Next
        ElseIf aNode.Exists("array") AndAlso aNode.DataType("array") = DataClass.eDataType.Thread Then
            Dim lArray As DataClass = aNode.Thread("array")
            For Each aKey As String In lArray.Key
                If lArray.DataType(aKey) = DataClass.eDataType.Thread Then
                    ExpandValueNode(lArray.Thread(aKey), aKey, aTargetThread)
                End If
            Next
        ElseIf aNode.Exists("value") Then
            aTargetThread.AddData(aNode.DataValue("value"), "value")
        End If
    End Sub

    ''' <summary>
    ''' 値ノード（{"value":"..."} / {"hash":...} / {"array":...} のいずれか）を再帰展開して
    ''' 指定キーで（入れ子なら入れ子スレッド）aTargetThread に格納する。
    ''' </summary>
    Private Shared Sub ExpandValueNode(aNode As DataClass, aKey As String, aTargetThread As DataClass)
        ' "value" is checked first. Objects and arrays each get a child thread named after aKey
        ' and recurse into it. Any other node still leaves aKey with an empty string. Example:
        ' {"a":"1","b":{"c":"2"}} gives a="1" and a thread b holding c="2".
        If aNode.Exists("value") Then
            aTargetThread.AddData(aNode.DataValue("value"), aKey)
        ElseIf aNode.Exists("hash") AndAlso aNode.DataType("hash") = DataClass.eDataType.Thread Then
            Dim lThr As DataClass = aTargetThread.CreateThread(aKey)
            Dim lHash As DataClass = aNode.Thread("hash")
            For Each lSubKey As String In lHash.Key
                If lHash.DataType(lSubKey) = DataClass.eDataType.Thread Then
                    ExpandValueNode(lHash.Thread(lSubKey), lSubKey, lThr)
                End If
            Next
        ElseIf aNode.Exists("array") AndAlso aNode.DataType("array") = DataClass.eDataType.Thread Then
            Dim lThr As DataClass = aTargetThread.CreateThread(aKey)
            Dim lArray As DataClass = aNode.Thread("array")
            For Each lSubKey As String In lArray.Key
                If lArray.DataType(lSubKey) = DataClass.eDataType.Thread Then
                    ExpandValueNode(lArray.Thread(lSubKey), lSubKey, lThr)
                End If
            Next
        Else
            aTargetThread.AddData("", aKey)
        End If
    End Sub

    ''' <summary>root hash 配下のパスを辿り、終端の scalar 値を文字列で返す（存在しなければ空文字）</summary>
    Public Shared Function GetScalar(aRootHash As DataClass, ParamArray aPath() As String) As String
        ' Each segment must be a Thread entry. Between segments the walk steps into that node's
        ' "hash", so only objects can be passed through, and an array in the middle yields "".
        ' Example: GetScalar(root, "error", "message") goes root["error"] → hash → ["message"] →
        ' value.
        Dim lNode As DataClass = aRootHash
        For i As Integer = 0 To aPath.Length - 1
            If lNode Is Nothing OrElse Not lNode.Exists(aPath(i)) OrElse lNode.DataType(aPath(i)) <> DataClass.eDataType.Thread Then Return ""
            lNode = lNode.Thread(aPath(i))
            If i < aPath.Length - 1 Then
                If lNode.Exists("hash") AndAlso lNode.DataType("hash") = DataClass.eDataType.Thread Then
                    lNode = lNode.Thread("hash")
                Else
                    Return ""
                End If
            End If
        Next
        ' A path ending at an object or an array has no "value" and returns "".
        If lNode IsNot Nothing AndAlso lNode.Exists("value") Then Return lNode.DataValue("value")
        Return ""
    End Function

    ''' <summary>JSON 文字列から job_id を取り出す</summary>
    Public Shared Function ExtractJobId(aResponseJson As String) As String
        Dim lJson As New JsonClass
        lJson.Parse(aResponseJson)
        Dim lRoot As DataClass = GetRootHash(lJson)
        ' Returns "" when the root is not an object or there is no scalar job_id.
        If lRoot Is Nothing Then Return ""
        Return GetScalar(lRoot, "job_id")
    End Function
#End Region

#Region "ユーザーデータ補助"
    ''' <summary>ユーザーデータから指定名スレッドを取得、無ければ Nothing</summary>
    Public Shared Function GetThreadOrNothing(aUserData As DataClass, aName As String) As DataClass
        ' Returns Nothing, without throwing, for an empty name, a missing key or a Data-type
        ' entry.
        If Not String.IsNullOrEmpty(aName) AndAlso aUserData.Exists(aName) AndAlso aUserData.DataType(aName) = DataClass.eDataType.Thread Then
            Return aUserData.Thread(aName)
        End If
        Return Nothing
    End Function

    ''' <summary>画像リストユーザーデータから画像エントリを取り出す（目的のスレッドは直下のデータ値）</summary>
    Public Shared Function ReadImageList(aUserData As DataClass, aListName As String, aIsRemote As Boolean, aMacroName As String) As List(Of String)
        If Not aUserData.Exists(aListName) OrElse aUserData.DataType(aListName) <> DataClass.eDataType.Thread Then
            Throw New AppException($"{aMacroName}マクロの画像リストユーザーデータ""{aListName}""が存在しません。")
        End If
        Dim lList As DataClass = aUserData.Thread(aListName)
        Dim lResult As New List(Of String)
        ' Only direct Data-type entries are taken, in key order. In remote mode each file is read
        ' and encoded now, so a missing file throws at this point. The empty check below runs
        ' after filtering, which guarantees BuildRequestJson at least one image.
        For Each aKey As String In lList.Key
            If lList.DataType(aKey) = DataClass.eDataType.Data Then
                lResult.Add(BuildImageEntry(lList.DataValue(aKey), aIsRemote))
            End If
        Next
        If lResult.Count = 0 Then
            Throw New AppException($"{aMacroName}マクロの画像リストユーザーデータ""{aListName}""に画像がありません。")
        End If
        Return lResult
    End Function

    ''' <summary>接続エラー時に result_name に _status/_error をセットする。戻り値: "error"/"timeout"（小文字）</summary>
    Public Shared Function StoreConnectError(aWex As WebException, aResultName As String, aUserData As DataClass) As String
        Dim lStatus As String = "error"
        ' Only WebExceptionStatus.Timeout maps to "timeout". Every other status, including
        ' ConnectFailure, maps to "error".
        If aWex.Status = WebExceptionStatus.Timeout Then lStatus = "timeout"

        ' The result thread is replaced the same way as in StoreResultToUserData, so both paths
        ' leave the same _status/_error shape.
        If aUserData.Exists(aResultName) Then aUserData.RemoveData(aResultName)
        Dim lThread As DataClass = aUserData.CreateThread(aResultName)
        lThread.AddData(lStatus, "_status")
        lThread.AddData("接続エラー: " & aWex.Message, "_error")
        Return lStatus
    End Function
#End Region

End Class
