' Implements a macro that reads the values of a cell range in an Excel workbook and stores them in
' the user data under a caller-given name. Method pads the arguments to a six- or seven-entry
' layout and picks the workbook from "#Key" or BookKey. It then calls GetCellValues, throws on any
' nonzero result code, and saves the cellValues subtree of the result with SetThread. An optional
' last argument names an existing user data Thread. That Thread is loaded and passed to
' GetCellValues as its final parameter; when the argument is absent, Nothing is passed instead.
Option Explicit On
Imports BelvoRo.Data


''' <summary>「$ExcelGetCellValues()」マクロ。</summary>
Public Class MacroMethod_ExcelGetCellValues
    Inherits BaseMacroMethodClass

    ''' <summary>マクロで実行するアプリケーション動作</summary>
    Private mMacroClass As ExcelMacroClass


    ''' <summary>コンストラクタ。</summary>
    ''' <param name="aMacroClass">マクロで実行するアプリケーション動作</param>
    ''' <param name="aMacroName">マクロ名。</param>
    Public Sub New(ByVal aMacroClass As ExcelMacroClass, ByVal aMacroName As String)
        ' VB requires the base constructor call to be the first statement of the constructor.
        MyBase.New(aMacroName)
        '
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>マクロで実行する動作。</summary>
    ''' <param name="aArg">引数。</param>
    ''' <returns>マクロの結果を返します。エラーの場合は例外を発生してください。</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' The list is copied so that padding does not alter the caller's list.
        Dim args As New List(Of String)(aArg)
        ' With "#Key" the macro accepts six or seven arguments; without it, four or five. Both
        ' cases become six or seven entries after two blanks are inserted at the front.
        If (0 < args.Count) AndAlso (args.Item(0) = "#Key") Then
            '「#Key」が指定された。
            If (6 > args.Count) OrElse (7 < args.Count) Then
                '引数の数が6個～7個ではない場合。
                Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は6～7個指定してください。", mMacroName))
            End If
        Else
            '「#Key」が指定されていない。
            If (4 <= args.Count) AndAlso (args.Count <= 5) Then
                '引数の数が4～5個の場合。
                args.InsertRange(0, New String() {"", ""})
            Else
                '引数の数が4～5個ではない場合。
                Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は4～5個指定してください。", mMacroName))
            End If
        End If
        ' resultCode is set by TryParse below and is only read inside the Try.
        Dim resultCode As Integer = 0
        Try
            ' For example, "#Key", B1, Sheet1, A1:C3, 右詰め, vals, old gives key B1, leftFlg False
            ' and clearKey old.
            Dim key As String = If(args.Item(0) = "#Key", args.Item(1), mMacroClass.BookKey)
            Dim sheetName As String = args.Item(2)
            Dim rangeName As String = args.Item(3)
            Dim leftFlg As Boolean = (args.Item(4) = "左詰め")   ' 詰め方向
            Dim userDataKey As String = args.Item(5)
            ' Index 6 exists only when the longer form was used; otherwise clearKey is empty and
            ' the user data is not read.
            Dim clearKey As String = If(6 < args.Count, args.Item(6), String.Empty)
            '
            Dim appSaveLoad As New DataSaveLoadClass
            Dim dataSaveLoad As New DataSaveLoadClass
            '
            Dim clearDataClass As BelvoRo.Data.DataClass = Nothing
            ' A name made only of whitespace counts as not given, and clearDataClass stays
            ' Nothing.
            If (String.IsNullOrWhiteSpace(clearKey) = False) Then
                Dim userData As DataClass = mMacroClass.AppMacro.UserDataMacro.UserData
                ' Both checks must pass, otherwise the macro fails before Excel is touched. The
                ' entry must exist, and it must be a Thread rather than a plain value.
                If (userData.Exists(clearKey) = True) AndAlso (userData.DataType(clearKey) = DataClass.eDataType.Thread) Then
                    clearDataClass = New BelvoRo.Data.DataClass
                    ' The entire user data is written to a save string and loaded into a new
                    ' DataClass. Only the clearKey subtree of that loaded object is then kept.
                    dataSaveLoad.LoadString(clearDataClass, appSaveLoad.GetSaveString(userData, ""), "")
                    clearDataClass = clearDataClass.Thread(clearKey)
                Else
                    Throw New Exception(String.Format("ユーザーデータに指定されたキーが存在しません。 {0}", clearKey))
                End If
            End If
            '
            Dim excel As BelvoRo.Excel.Object = mMacroClass.AppMacro.DataManager.GetExcel
            Dim resultData As New BelvoRo.Data.DataClass
            resultData = excel.GetCellValues(key, sheetName, rangeName, leftFlg, clearDataClass)
            '
            Dim resultCodeText As String = If(resultData.Exists("resultCode"), resultData.DataValue("resultCode"), String.Empty)
            ' An absent or non-numeric resultCode becomes an error rather than a silent success.
            If Integer.TryParse(resultCodeText, resultCode) = False Then
                Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", resultCodeText))
            End If
            Dim message As String = If(resultData.Exists("message"), resultData.DataValue("message"), String.Empty)
            Dim ex As String = If(resultData.Exists("ex"), resultData.DataValue("ex"), String.Empty)
            '
            message = message.Replace("csvファイル", "CSVファイル").Replace("フォルダー", "フォルダ")

            ' Only a result code of 0 continues. A warning code (above 0) throws its message, and
            ' an error code (below 0) adds the ex text on a new line.
            If (resultCode > 0) Then
                '警告の場合は例外。
                Throw New Exception(message)
            ElseIf (resultCode < 0) Then
                'エラーの場合は例外。
                Throw New Exception(String.Format("{0}{1}{2}", message, vbNewLine, ex))
            End If
            '
            If (resultData.Exists("cellValues") = True) AndAlso (resultData.DataType("cellValues") = BelvoRo.Data.DataClass.eDataType.Thread) Then
                Dim userData As DataClass = mMacroClass.AppMacro.UserDataMacro.UserData
                Dim cellValues As New DataClass
                ' The result goes through the same save-string and load round trip, and the
                ' cellValues subtree of the loaded object is stored under userDataKey.
                appSaveLoad.LoadString(cellValues, dataSaveLoad.GetSaveString(resultData, ""), "")
                userData.SetThread(userDataKey, cellValues.Thread("cellValues"))
            Else
                ' This is raised when cellValues is missing or is not a Thread, even though the
                ' code was 0.
                Throw New Exception("内部モジュールの結果データにセル値のキーが存在しません。")
            End If
            mMacroClass.OutputMessage(String.Format("セル値を取得しました。 Excelブック識別子: {0}  シート名: {1}  セル範囲: {2}", key, sheetName, rangeName))
        Catch ex As Exception When (ex.GetType IsNot GetType(AppException))
            ' Only exceptions whose exact type is not AppException are wrapped with the macro
            ' name. AppExceptions pass through unchanged.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try
        '
        Return String.Empty
    End Function

End Class
