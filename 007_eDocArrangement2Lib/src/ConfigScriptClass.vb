' Runs user configuration scripts in Jint engines and turns the JSON they produce into .NET result
' objects. A long-lived core engine lints the script and assembles, loads and merges results. Each
' run gets a fresh, resource-limited API engine for the user's code. Export builds a separate
' long-running engine whose host callbacks can create API engines ("probes") and call back into
' RunToJson. Engines exchange values only as JSON or tab/LF-separated strings that are set as
' globals and parsed on the other side.
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports Jint
Imports Jint.Native

''' <summary>
''' eDoc2 文書構成定義スクリプト (user-script.js) をエンジン上で実行し、JSON を解析して返す。
''' </summary>
''' <remarks>
''' エンジンは Jint (素の .NET 上で実行する)。
''' 共通部品 (`lint` `runcore` 等) は埋め込み資源からランタイム解決する。
''' </remarks>
Public Class ConfigScriptClass
    ''' <summary>ソース上の仮想スクリプト名。行・列情報はこの名前で用意するため、変更不可。</summary>
    Public Const SCRIPT_NAME As String = "user-script.js"
    ''' <summary>埋め込みスクリプト資源のプレフィックス。</summary>
    Private Const RESOURCE_PREFIX As String = "eDocArrangement2Lib.ConfigScript."
    ''' <summary>常設エンジンへ読み込む共通部品。</summary>
    Private Shared ReadOnly CORE_MODULES As String() = {"lint", "runcore", "curated", "merge"}
    ''' <summary>書き出し実行用エンジンへ読み込む部品。compare と exporter まで含める。</summary>
    Private Shared ReadOnly EXPORT_MODULES As String() = {"lint", "runcore", "curated", "compare", "exporter"}
    ''' <summary>マクロクラスの予約語からは求まらない構文マクロ。</summary>
    Private Shared ReadOnly SYNTAX_MACROS As String() = {"IF", "LOOP", "LOOP_FILE"}

    ''' <summary>
    ''' Assembly version string, also embedded as "product" in mMetaJson.
    ''' </summary>
    Private ReadOnly mProductVersion As String
    Public ReadOnly Property ProductVersion As String
        Get
            Return mProductVersion
        End Get
    End Property

    ''' <summary>実行文脈へ読み込む API スクリプト。</summary>
    Private ReadOnly mApiCode As String
    ''' <summary>エンジンへ渡す本体データ JSON。</summary>
    Private ReadOnly mDataJson As String
    ''' <summary>同梱時メタデータ JSON (product 版)。</summary>
    Private ReadOnly mMetaJson As String
    ''' <summary>共通部品を読み込み済みの常設エンジン (検査・未解決要求の取得用)。</summary>
    Private ReadOnly mCore As Engine
    ''' <summary>書き出し実行中に生成した API 文脈群 (書き出し実行エンジンから ID で参照)。</summary>
    Private ReadOnly mProbes As Dictionary(Of Integer, Engine)
    ''' <summary>
    ''' Next probe ID; it starts at 1 and is never reset, so IDs stay distinct across exports on the
    ''' same instance.
    ''' </summary>
    Private mNextProbe As Integer

    ''' <summary>
    ''' The order matters: mApiCode must be read before any NewApiEngine call, and mDataJson can
    ''' only be built after mCore exists. A missing embedded resource throws
    ''' InvalidOperationException from ReadSource.
    ''' </summary>
    Public Sub New()
        Me.mProbes = New Dictionary(Of Integer, Engine)()
        Me.mNextProbe = 1

        Me.mProductVersion = GetType(ConfigScriptClass).Assembly.GetName().Version.ToString()
        Me.mMetaJson = "{""product"":" & JsonString(Me.mProductVersion) & "}"
        Me.mApiCode = ReadSource("api.js")

        ' 検査用エンジンを常設し、参照資料と
        ' マクロ一覧を組み込み定義から求める。
        Me.mCore = NewModuleEngine(CORE_MODULES, False)
        ' Schemas go in as strings and are parsed by the JSON.parse in the expression below.
        Me.mCore.SetValue("__bs", StripBom(ConfigManagerClass.GetEmbeddedSchemaJson()))
        Me.mCore.SetValue("__ss", StripBom(ConfigManagerClass.GetEmbeddedScheduleSchemaJson()))
        ' Names are joined with LF and split again in JS; this round-trips because every name is
        ' either a fixed syntax macro or matches the uppercase pattern in GetMacroNames.
        Me.mCore.SetValue("__mac", String.Join(Chr(10), GetMacroNames()))
        ' The resulting string is the single data payload that every API engine receives as __DATA
        ' and that export engines read through __host_data.
        Me.mDataJson = Me.mCore.Evaluate("JSON.stringify({ batchSchema: JSON.parse(__bs), scheduleSchema: JSON.parse(__ss), curated: require('curated'), macros: __mac.split('\n'), scriptName: " & JsonString(SCRIPT_NAME) & " })").AsString()
    End Sub

    ''' <remarks>
    ''' 検査は lint で誤りが残る場合そこで打ち切り、無ければ本体を走らせた
    ''' 結果を返す。
    ''' </remarks>
    Public Function Check(vCode As String) As Result
        ' Lint failures and run results share one JSON shape, so one parser serves both.
        Return Me.ParseResult(Me.RunToJson(vCode))
    End Function

    ''' <remarks>
    ''' lint の誤りが残る場合それを採り、無ければ本体を最後まで走らせ
    ''' レコードとログ（エラーで終えた場合はそこまで）を整形した結果を採る。
    ''' いずれも同じ JSON 形状で返るため、検査 (Check) と書き出し (Export) の
    ''' 取得口を共有する。
    ''' </remarks>
    Private Function RunToJson(vCode As String) As String
        ' A null script is treated as empty text.
        Dim vText As String = StripBom(If(vCode, ""))
        Me.mCore.SetValue("__code", vText)
        ' Any result other than the exact text "[]" counts as having lint errors.
        Dim vLint As String = Me.mCore.Evaluate("JSON.stringify(require('lint').lint(__code))").AsString()

        ' lint の誤りが残る間は、本体を走らせず誤記を優先して正す。
        If vLint <> "[]" Then
            Me.mCore.SetValue("__le", vLint)
            ' Builds the lint-stage result with empty logs and outputs, so ParseResult handles it
            ' like a run result.
            Return Me.mCore.Evaluate("JSON.stringify({ ok: false, stage: 'lint', errors: JSON.parse(__le), warnings: [], logs: [], outputs: [], outline: [] })").AsString()
        End If

        ' A new engine per run means globals left by one user script never reach the next run;
        ' this engine has the 10-second and memory limits.
        Dim vEngine As Engine = Me.NewApiEngine()
        ' API names are captured before the user code executes and are passed to assemble later.
        Dim vNames As String = vEngine.Evaluate("JSON.stringify(__edoc_api_names)").AsString()
        Dim vFatal As String = Nothing
        Try
            ' Giving the source SCRIPT_NAME makes stack traces show "user-script.js:line:col",
            ' which MakeFatalJson searches for.
            vEngine.Execute(vText, SCRIPT_NAME)
        Catch ex As Exception
            ' Every exception is caught, including timeouts and limit breaches, so a partial
            ' result is still collected below.
            vFatal = MakeFatalJson(vEngine, ex)
        End Try

        ' A clean run calls __edoc_finish; after a fatal error, __edoc_partial returns what was
        ' gathered up to that point.
        Dim vResult As String = vEngine.Evaluate(If(vFatal Is Nothing, "__edoc_finish()", "__edoc_partial()")).AsString()
        ' Results cross from the API engine to mCore as strings and are parsed again there.
        Me.mCore.SetValue("__r", vResult)
        ' An empty string is falsy in JS, so no fatal error becomes null in assemble.
        Me.mCore.SetValue("__f", If(vFatal, ""))
        Me.mCore.SetValue("__a", vNames)
        Return Me.mCore.Evaluate("JSON.stringify(require('runcore').assemble(JSON.parse(__r), __f ? JSON.parse(__f) : null, JSON.parse(__a)))").AsString()
    End Function

    ''' <summary>
    ''' 致命を JSON 化する。位置はスタック中の仮想スクリプト名の箇所を用いる
    ''' （メッセージへの埋め込みは除いて本文を読みやすくする）。タイムアウトはメッセージではなく種別で識別する。
    ''' </summary>
    Private Function MakeFatalJson(vEngine As Engine, ex As Exception) As String
        ' Non-JavaScript exceptions keep the .NET message, the name "Error" and null positions.
        Dim vName As String = "Error"
        Dim vMessage As String = ex.Message
        Dim vLine As Integer = 0
        Dim vCol As Integer = 0
        ' Timeouts are recognised by exception type, never by message text.
        Dim vTimeout As Boolean = TypeOf ex Is TimeoutException OrElse TypeOf ex Is Jint.Runtime.ExecutionCanceledException

        If TypeOf ex Is Jint.Runtime.JavaScriptException Then
            Dim vJs As Jint.Runtime.JavaScriptException = CType(ex, Jint.Runtime.JavaScriptException)

            ' The error object is stringified inside the engine that raised it. Name and message
            ' become null when absent, and the .NET defaults then stay.
            vEngine.SetValue("__err", vJs.Error)
            Dim vNM As String = vEngine.Evaluate("JSON.stringify({ n: (__err && __err.name) ? String(__err.name) : null, m: (__err && __err.message !== undefined) ? String(__err.message) : null })").AsString()
            Me.mCore.SetValue("__nm", vNM)
            Dim vN As JsValue = Me.mCore.Evaluate("JSON.parse(__nm).n")
            If Not vN.IsNull() Then vName = vN.AsString()
            Dim vM As JsValue = Me.mCore.Evaluate("JSON.parse(__nm).m")
            If Not vM.IsNull() Then vMessage = vM.AsString()

            ' Takes the first stack frame in the user script, so positions point at user code, not
            ' at API internals.
            Dim vHit As Match = Regex.Match(If(vJs.JavaScriptStackTrace, ""), Regex.Escape(SCRIPT_NAME) & ":(\d+):(\d+)")
            If vHit.Success Then
                vLine = CInt(vHit.Groups(1).Value)
                vCol = CInt(vHit.Groups(2).Value)
            End If

            ' Example: "x is not defined (user-script.js:3:5)" becomes "x is not defined". Its 3
            ' and 5 are used only if the stack gave no position.
            Dim vAt As Match = Regex.Match(If(vMessage, ""), "\s*\(" & Regex.Escape(SCRIPT_NAME) & ":(\d+):(\d+)\)$")
            If vAt.Success Then
                If vLine = 0 Then
                    vLine = CInt(vAt.Groups(1).Value)
                    vCol = CInt(vAt.Groups(2).Value)
                End If
                vMessage = vMessage.Substring(0, vAt.Index)
            End If
        End If

        ' Hand-built JSON; a line or column of 0 is written as null.
        Return "{""timeout"":" & If(vTimeout, "true", "false") & ",""name"":" & JsonString(vName) & ",""message"":" & JsonString(vMessage) & ",""line"":" & If(vLine > 0, vLine.ToString(), "null") & ",""col"":" & If(vCol > 0, vCol.ToString(), "null") & "}"
    End Function

    Private Function ParseResult(vJson As String) As Result
        Dim vResult As New Result()

        Me.mCore.SetValue("__j", vJson)
        ' The header is tab-separated: ok flag, stage, then counts of errors, warnings, logs,
        ' outputs and outline. For example, "0\tlint\t2\t0\t0\t0\t0" gives Ok=False, Stage="lint"
        ' and two errors. The accessors below read by index from what __load received.
        Dim vHead As String() = Me.mCore.Evaluate("__load(__j)").AsString().Split(ControlChars.Tab)
        vResult.Ok = (vHead(0) = "1")
        vResult.Stage = vHead(1)

        Me.ReadMessages("errors", CInt(vHead(2)), vResult.Errors)
        Me.ReadMessages("warnings", CInt(vHead(3)), vResult.Warnings)
        Me.ReadMessages("logs", CInt(vHead(4)), vResult.Logs)

        ' Kind and name come from one tab-split line. Json and Extra use separate calls, so they
        ' may contain tabs.
        For i = 0 To CInt(vHead(5)) - 1
            Me.mCore.SetValue("__i", i)
            Dim vOut As String() = Me.mCore.Evaluate("__out(__i)").AsString().Split(ControlChars.Tab)
            Dim vEntry As New Output()
            vEntry.Kind = vOut(0)
            vEntry.Name = vOut(1)
            vEntry.Json = Me.mCore.Evaluate("__outJson(__i)").AsString()
            vEntry.Extra = Me.mCore.Evaluate("__outExtra(__i)").AsString()
            vResult.Outputs.Add(vEntry)
        Next

        For i = 0 To CInt(vHead(6)) - 1
            Me.mCore.SetValue("__i", i)
            vResult.Outline.Add(Me.mCore.Evaluate("__outline(__i)").AsString())
        Next

        ' 未解決要求（取得用）。
        Dim vNeeds As String() = Me.mCore.Evaluate("__needs()").AsString().Split(New Char() {Chr(10)}, StringSplitOptions.RemoveEmptyEntries)
        For Each vLine In vNeeds
            Dim vP As String() = vLine.Split(New Char() {ControlChars.Tab}, 2)
            Dim vNeed As New Need()
            vNeed.Kind = vP(0)
            vNeed.Name = vP(1)
            vResult.Needs.Add(vNeed)
        Next
        Return vResult
    End Function

    ''' <summary>単一対象の取得統合。既存構成を土台に取得分を重ねる。</summary>
    Public Function Merge(vKind As String, vCurrent As String, vOutput As Output) As MergeResult
        ' A null current configuration or Extra becomes an empty string. The output JSON is passed
        ' as it is.
        Me.mCore.SetValue("__mk", vKind)
        Me.mCore.SetValue("__mc", StripBom(If(vCurrent, "")))
        Me.mCore.SetValue("__mo", vOutput.Json)
        Me.mCore.SetValue("__mx", If(vOutput.Extra, ""))
        Dim vResult As New MergeResult()
        vResult.Json = Me.mCore.Evaluate("__merge(__mk, __mc, __mo, __mx)").AsString()
        ' Notes arrive LF-separated, and blank entries are discarded.
        vResult.Notes.AddRange(Me.mCore.Evaluate("__mergeNotes()").AsString().Split(New Char() {Chr(10)}, StringSplitOptions.RemoveEmptyEntries))
        Return vResult
    End Function

    ''' <summary>メッセージ列（行・列・本文）を取り出す共通処理。</summary>
    Private Sub ReadMessages(vKind As String, vCount As Integer, vList As List(Of Message))
        For i = 0 To vCount - 1
            Me.mCore.SetValue("__i", i)
            ' Splitting into at most three parts keeps any tabs in the message text.
            Dim vMsg As String() = Me.mCore.Evaluate("__msg(" & JsonString(vKind) & ", __i)").AsString().Split(New Char() {ControlChars.Tab}, 3)
            Dim vItem As New Message()
            vItem.Text = vMsg(2)
            ' An empty line or column field leaves the value at 0, meaning no position.
            If vMsg(0) <> "" Then vItem.Line = CInt(vMsg(0))
            If vMsg(1) <> "" Then vItem.Column = CInt(vMsg(1))
            vList.Add(vItem)
        Next
    End Sub

    ''' <summary>既存の構成から設定スクリプトを書き出す（書き出し用経路）。</summary>
    ''' <remarks>
    ''' 書き出し実行用エンジンで整形済みスクリプト本文と集計を求め、
    ''' 書き出し前の検査結果を添えて返す。
    ''' </remarks>
    Public Function Export(vBatchAllJson As String, vScheduleAllJson As String, vHeader As String, Optional vSettingsJson As String = Nothing) As ExportResult
        ' 書き出し実行用エンジン。常設と別に用意し、生成した API 文脈は
        ' 本実行の間だけ生かす。
        Dim vEngine As Engine = NewModuleEngine(EXPORT_MODULES, True)
        ' Host callbacks: data and meta return fixed JSON. __host_api_context creates a probe
        ' engine and returns its ID, and __host_eval runs code in that probe. __host_run performs
        ' a full lint and run through RunToJson on mCore.
        vEngine.SetValue(Of Func(Of String))("__host_data", Function() mDataJson)
        vEngine.SetValue(Of Func(Of String))("__host_meta", Function() mMetaJson)
        vEngine.SetValue(Of Func(Of Integer))("__host_api_context", AddressOf NewProbe)
        vEngine.SetValue(Of Func(Of Double, String, String))("__host_eval", AddressOf EvalProbe)
        vEngine.SetValue(Of Func(Of String, String))("__host_run", AddressOf RunToJson)
        ' Null inputs become empty strings, and a leading BOM is removed.
        vEngine.SetValue("__ba", StripBom(If(vBatchAllJson, "")))
        vEngine.SetValue("__sa", StripBom(If(vScheduleAllJson, "")))
        vEngine.SetValue("__hd", If(vHeader, ""))
        ' 書き出し設定（無ければ空文字列）。
        vEngine.SetValue("__st", If(vSettingsJson, ""))

        Try
            Dim vResult As New ExportResult()
            ' __export must run first; the code, stats and unsupported accessors are called after
            ' it on the same engine.
            Dim vCheck As String = vEngine.Evaluate("__export(__ba, __sa, __hd, __st)").AsString()
            vResult.Code = vEngine.Evaluate("__exportCode()").AsString()
            ' Stats are sixteen tab-separated integers in a fixed order. Index 10 is the count of
            ' unsupported items, and 11 to 15 follow after it.
            Dim vStats As String() = vEngine.Evaluate("__exportStats()").AsString().Split(ControlChars.Tab)
            vResult.Batches = CInt(vStats(0))
            vResult.Folders = CInt(vStats(1))
            vResult.Panels = CInt(vStats(2))
            vResult.Schedules = CInt(vStats(3))
            vResult.Controls = CInt(vStats(4))
            vResult.Written = CInt(vStats(5))
            vResult.DefaultOmitted = CInt(vStats(6))
            vResult.UiOmitted = CInt(vStats(7))
            vResult.UnknownOmitted = CInt(vStats(8))
            vResult.Raw = CInt(vStats(9))

            If CInt(vStats(10)) > 0 Then
                ' Read only when the count is positive; the LF split keeps empty entries.
                vResult.Unsupported.AddRange(vEngine.Evaluate("__exportUnsupported()").AsString().Split(Chr(10)))
            End If
            vResult.Home = CInt(vStats(11))
            vResult.Databases = CInt(vStats(12))
            vResult.MailServers = CInt(vStats(13))
            vResult.SeqNos = CInt(vStats(14))
            vResult.SchedulerHome = CInt(vStats(15))

            ' The pre-export check JSON is parsed on mCore after the export engine has finished.
            vResult.Check = Me.ParseResult(vCheck)
            Return vResult
        Finally
            ' Probes are discarded even when export throws, but mNextProbe keeps counting.
            Me.mProbes.Clear()
        End Try
    End Function

    ''' <summary>API 文脈を生成し、ID で本実行に渡す。</summary>
    Private Function NewProbe() As Integer
        ' Each call creates a full API engine with its own time and memory limits.
        Dim vId As Integer = Me.mNextProbe
        Me.mNextProbe += 1
        Me.mProbes(vId) = Me.NewApiEngine()
        Return vId
    End Function

    ''' <summary>保持している文脈の上でコードを評価する。</summary>
    Private Function EvalProbe(vId As Double, vCode As String) As String
        ' IDs come from JS as Double and are narrowed with CInt. An unknown ID throws
        ' KeyNotFoundException from the dictionary.
        Return Me.mProbes(CInt(vId)).Evaluate(vCode).AsString()
    End Function

    ''' <summary>API スクリプト (edoc-api.js) を読み込み済みの実行文脈を生成する。</summary>
    Private Function NewApiEngine() As Engine
        ' Limits for user code: 10-second run time, recursion depth 1000, 512 MiB memory, no code
        ' built from strings, and a 2-second regex timeout.
        Dim vEngine As New Engine(
            Sub(o)
                o.TimeoutInterval(TimeSpan.FromSeconds(10))
                o.LimitRecursion(1000)
                o.LimitMemory(512L * 1024L * 1024L)
                o.DisableStringCompilation()
                o.RegexTimeoutInterval(TimeSpan.FromSeconds(2))
            End Sub
        )
        ' __DATA must be set before the API script executes, so it can read the data at load time.
        vEngine.SetValue("__DATA", Me.mDataJson)
        vEngine.Execute(Me.mApiCode, "edoc-api.js")
        Return vEngine
    End Function

    ''' <summary>共通部品 (jint-host + vModules) を読み込み済みのエンジンを生成する。</summary>
    ''' <remarks>
    ''' いずれの文脈も文字列からのコード生成を禁じ、正規表現時限を 10 秒とする。
    ''' 長時間文脈 (vLongRun=True) は重い文書の全処理を見込み、実行時限を 30 分とする。
    ''' </remarks>
    Private Shared Function NewModuleEngine(vModules() As String, vLongRun As Boolean) As Engine
        ' Without vLongRun no run-time limit is set, so the core engine runs unbounded; with it,
        ' the limit is 30 minutes.
        Dim vEngine As New Engine(
            Sub(o)
                o.DisableStringCompilation()
                o.RegexTimeoutInterval(TimeSpan.FromSeconds(10))
                If vLongRun Then o.TimeoutInterval(TimeSpan.FromMinutes(30))
            End Sub
        )
        ' jint-host.js runs first because each module wrapper below calls __define.
        vEngine.Execute(ReadSource("jint-host.js"), "jint-host.js")
        For Each vName In vModules
            ' Each module becomes a CommonJS-style factory. The LF around the source stops a
            ' trailing line comment from swallowing "});", and it shifts module line numbers down
            ' by one.
            vEngine.Execute("__define(" & JsonString(vName) & ", function (module, exports, require) {" & Chr(10) & ReadSource(vName & ".js") & Chr(10) & "});", vName & ".js")
        Next
        Return vEngine
    End Function

    Private Shared Function ReadSource(vName As String) As String
        ' For example, "lint" is looked up as "eDocArrangement2Lib.ConfigScript.lint.js".
        Using vStream As Stream = GetType(ConfigScriptClass).Assembly.GetManifestResourceStream(RESOURCE_PREFIX & vName)
            If vStream Is Nothing Then
                Throw New InvalidOperationException("設定スクリプトの部品が見つかりません: " & vName)
            End If
            ' Decoded as UTF-8, and StripBom removes any BOM left in the text.
            Using vReader As New StreamReader(vStream, New UTF8Encoding(False))
                Return StripBom(vReader.ReadToEnd())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' 参照資料に示すマクロ名を組み込み定義から求める。
    ''' 一覧のため手作業の管理を求めない: 各マクロクラスが予約語の辞書フィールドを持つため、
    ''' そのキーから求める。
    ''' </summary>
    Public Shared Function GetMacroNames() As List(Of String)
        ' An ordinal sorted set removes duplicates and gives a stable order, such as IF, LOOP,
        ' LOOP_FILE.
        Dim vNames As New SortedSet(Of String)(StringComparer.Ordinal)
        For Each vName In SYNTAX_MACROS
            vNames.Add(vName)
        Next

        Dim vMacroType As Type = GetType(BaseMacroClass)
        Dim vTypes As Type()
        ' If some types fail to load, only the types that loaded are scanned.
        Try
            vTypes = vMacroType.Assembly.GetTypes()
        Catch ex As ReflectionTypeLoadException
            ' 読めた型の範囲に留め、一覧情報の欠落で起動を阻害しない。
            vTypes = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
        End Try
        For Each vType In vTypes
            ' BaseMacroClass itself passes this test as well.
            If Not vMacroType.IsAssignableFrom(vType) Then Continue For

            For Each vFieldName In {"mReservedWord", "mReservedEscapeWord"}
                ' Only static fields declared on the type itself are read, so an inherited
                ' dictionary is not counted again for each subclass.
                Dim vField As FieldInfo = vType.GetField(vFieldName, BindingFlags.DeclaredOnly Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                If vField Is Nothing Then Continue For
                Dim vReservedWord As IDictionary = TryCast(vField.GetValue(Nothing), IDictionary)
                If vReservedWord Is Nothing Then Continue For

                For Each vKey In vReservedWord.Keys
                    Dim vName As String = TryCast(vKey, String)
                    ' Keys such as "DATE_1" are kept; "date" or "1ABC" are skipped.
                    If vName IsNot Nothing AndAlso Regex.IsMatch(vName, "^[A-Z][A-Z0-9_]*$") Then
                        vNames.Add(vName)
                    End If
                Next
            Next
        Next
        Return vNames.ToList()
    End Function

    Private Shared Function StripBom(s As String) As String
        ' Removes only one leading U+FEFF.
        If s IsNot Nothing AndAlso s.Length > 0 AndAlso s(0) = ChrW(&HFEFF) Then
            Return s.Substring(1)
        End If
        Return s
    End Function

    ''' <summary>
    ''' Produces a double-quoted JSON string literal, which is also valid to splice into JS source.
    ''' Null gives "".
    ''' </summary>
    Private Shared Function JsonString(s As String) As String
        Dim vB As New StringBuilder("""")
        For Each ch As Char In If(s, "")
            Select Case ch
                Case """"c : vB.Append("\""")
                Case "\"c : vB.Append("\\")
                Case ChrW(10) : vB.Append("\n")
                Case ChrW(13) : vB.Append("\r")
                Case ChrW(9) : vB.Append("\t")
                Case Else
                    If ch < " "c Then
                        vB.Append("\u").Append(AscW(ch).ToString("x4"))
                    Else
                        vB.Append(ch)
                    End If
            End Select
        Next
        vB.Append("""")
        Return vB.ToString()
    End Function

    ''' <summary>行・列・本文を持つメッセージ。</summary>
    Public Class Message
        ''' <summary>
        ''' Line and Column stay 0 when the message has no position.
        ''' </summary>
        Public Line As Integer
        Public Column As Integer
        Public Text As String
    End Class

    ''' <summary>定義書き出し 1 件（種別・名称・モデル JSON・出力拡張）。</summary>
    Public Class Output
        ''' <summary>batch / schedule。</summary>
        Public Kind As String
        ''' <summary>バッチ名またはスケジュールID。</summary>
        Public Name As String
        ''' <summary>モデル JSON。</summary>
        Public Json As String
        ''' <summary>出力拡張（無ければ空文字列）。</summary>
        Public Extra As String
    End Class

    ''' <summary>取得統合の結果（統合後のモデル JSON と統合の注記）。</summary>
    Public Class MergeResult
        Public Json As String
        ''' <summary>
        ''' Merge notes, one per non-blank line from __mergeNotes.
        ''' </summary>
        Public ReadOnly Notes As New List(Of String)()
    End Class

    ''' <summary>未解決の取得要求（種別・識別部位）。</summary>
    Public Class Need
        ''' <summary>種別。</summary>
        Public Kind As String
        ''' <summary>名前（識別部位）。</summary>
        Public Name As String
    End Class

    ''' <summary>検査・実行の結果の全量。</summary>
    Public Class Result
        ''' <summary>
        ''' Ok is True only when the header's first field is "1".
        ''' </summary>
        Public Ok As Boolean
        Public Stage As String
        Public ReadOnly Errors As New List(Of Message)()
        Public ReadOnly Warnings As New List(Of Message)()
        Public ReadOnly Logs As New List(Of Message)()
        Public ReadOnly Outputs As New List(Of Output)()
        Public ReadOnly Outline As New List(Of String)()
        Public ReadOnly Needs As New List(Of Need)()
    End Class

    ''' <summary>定義書き出しの結果の全量。</summary>
    Public Class ExportResult
        ''' <summary>整形済み設定スクリプト本文。</summary>
        Public Code As String
        ''' <summary>書き出し前の検査（誤り・注意・ログ）。</summary>
        Public Check As Result
        ''' <summary>
        ''' These counts are stats fields 0 to 9, in declaration order.
        ''' </summary>
        Public Batches As Integer
        Public Folders As Integer
        Public Panels As Integer
        Public Schedules As Integer
        Public Controls As Integer
        Public Written As Integer
        Public DefaultOmitted As Integer
        Public UiOmitted As Integer
        Public UnknownOmitted As Integer
        Public Raw As Integer
        ''' <summary>未対応項目の名称一覧。</summary>
        Public ReadOnly Unsupported As New List(Of String)()
        ''' <summary>
        ''' These counts are stats fields 11 to 15, in declaration order.
        ''' </summary>
        Public Home As Integer
        Public Databases As Integer
        Public MailServers As Integer
        Public SeqNos As Integer
        Public SchedulerHome As Integer
    End Class

End Class
