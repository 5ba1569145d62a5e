' Implements a macro that reads the formulas of a cell range in an Excel workbook and stores them
' in the user data under a name the caller chooses. Method first pads the argument list to one
' six-entry layout and then calls GetCellFormulas on the application's Excel object. A nonzero
' result code is turned into an exception. On success it takes the cellFormulas subtree from the
' result and saves it with SetThread. The workbook comes from an explicit "#Key" argument, or else
' from the macro class's BookKey.
Option Explicit On
Imports BelvoRo.Data


''' <summary>「$ExcelGetCellFormulas()」マクロ。</summary>
Public Class MacroMethod_ExcelGetCellFormulas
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
        ' The macro works on a new list, so the InsertRange padding below does not change the
        ' caller's argument list.
        Dim args As New List(Of String)(aArg)
        ' The count is checked before Item(0) is read, so an empty list falls to the else branch
        ' and reports the four-argument rule.
        If (0 < args.Count) AndAlso (args.Item(0) = "#Key") Then
            '「#Key」が指定された。
            If args.Count <> 6 Then
                '引数の数が6個ではない場合。
                Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は6個指定してください。", mMacroName))
            End If
        Else
            '「#Key」が指定されていない。
            If args.Count = 4 Then
                '引数の数が4個の場合。
                args.InsertRange(0, New String() {"", ""})
            Else
                '引数の数が4個ではない場合。
                Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は4個指定してください。", mMacroName))
            End If
        End If
        ' resultCode stays 0 until TryParse fills it from the result data.
        Dim resultCode As Integer = 0
        Try
            ' After padding, both forms share one layout: the marker at index 0, then key, sheet,
            ' range, direction and user data name. For example, Sheet1, A1:B2, 左詰め, f becomes "",
            ' "", Sheet1, A1:B2, 左詰め, f, so index 0 is not "#Key" and BookKey is used.
            Dim key As String = If(args.Item(0) = "#Key", args.Item(1), mMacroClass.BookKey)
            Dim sheetName As String = args.Item(2)
            Dim rangeName As String = args.Item(3)
            ' This is True only when the text is exactly "左詰め"; any other text, including an empty
            ' string, gives False.
            Dim leftFlg As Boolean = (args.Item(4) = "左詰め")   ' 詰め方向
            Dim userDataKey As String = args.Item(5)
            '
            Dim appSaveLoad As New DataSaveLoadClass
            Dim dataSaveLoad As New DataSaveLoadClass
            '
            Dim excel As BelvoRo.Excel.Object = mMacroClass.AppMacro.DataManager.GetExcel
            Dim resultData As New BelvoRo.Data.DataClass
            ' The returned DataClass is expected to carry resultCode, message, ex and, on success,
            ' a cellFormulas entry.
            resultData = excel.GetCellFormulas(key, sheetName, rangeName, leftFlg)
            '
            Dim resultCodeText As String = If(resultData.Exists("resultCode"), resultData.DataValue("resultCode"), String.Empty)
            ' A missing resultCode key gives an empty string, which fails TryParse and raises an
            ' error instead of passing as success.
            If Integer.TryParse(resultCodeText, resultCode) = False Then
                Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", resultCodeText))
            End If
            Dim message As String = If(resultData.Exists("message"), resultData.DataValue("message"), String.Empty)
            Dim ex As String = If(resultData.Exists("ex"), resultData.DataValue("ex"), String.Empty)
            '
            message = message.Replace("csvファイル", "CSVファイル").Replace("フォルダー", "フォルダ")

            ' Zero is the only code that continues. A positive code throws with the message alone;
            ' a negative code also appends the ex detail on a new line.
            If resultCode > 0 Then
                '警告の場合は例外。
                Throw New Exception(message)
            ElseIf resultCode < 0 Then
                'エラーの場合は例外。
                Throw New Exception(String.Format("{0}{1}{2}", message, vbNewLine, ex))
            End If
            '
            If resultData.Exists("cellFormulas") = True AndAlso resultData.DataType("cellFormulas") = BelvoRo.Data.DataClass.eDataType.Thread Then
                Dim userData As DataClass = mMacroClass.AppMacro.UserDataMacro.UserData
                Dim cellFormulas As New DataClass
                ' The whole result is turned into its save string and loaded into a new DataClass.
                ' The cellFormulas subtree of that loaded object is what gets stored.
                appSaveLoad.LoadString(cellFormulas, dataSaveLoad.GetSaveString(resultData, ""), "")
                userData.SetThread(userDataKey, cellFormulas.Thread("cellFormulas"))
            Else
                ' This is reached when the key is absent or is not of Thread type, even though the
                ' result code was 0.
                Throw New Exception("内部モジュールの結果データにセル式のキーが存在しません。")
            End If
            mMacroClass.OutputMessage(String.Format("セル式を取得しました。 Excelブック識別子: {0}  シート名: {1}  セル範囲: {2}", key, sheetName, rangeName))
        Catch ex As Exception When (ex.GetType IsNot GetType(AppException))
            ' The filter compares exact types, so a subclass of AppException is also rewrapped.
            ' Argument-count AppExceptions are thrown before the Try and never reach this point.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try
        '
        Return String.Empty
    End Function

End Class
