Imports ClosedXML.Excel
Imports eDocArrangement2Lib

Public Class MacroTests

    ''' <summary>AppExecClass の作るのと同じ組（トークナイザ・AppMacroClass・パーサー）でマクロ文を展開する</summary>
    Friend Shared Function Parse(text As String) As String
        Dim exec As New AppExecClass()
        Dim tokens As New StringTokenizerOfeDocArrangementClass()
        Dim macro As New AppMacroClass(tokens, New MessageControlClass(), False, exec, exec.DataManager, Nothing, exec.UserData, "", "", Nothing)
        Dim parser As New ParseOfeDocArrangementClass(tokens, macro.pMacro)
        parser.OnFileLoopExecute = AddressOf macro.ExecuteFileLoop
        tokens.Text = text
        Return parser.Entry()
    End Function

    Private Shared Function TempFile(extension As String) As String
        Return Path.Combine(Path.GetTempPath(), "vbtests_" & Guid.NewGuid().ToString("N") & extension)
    End Function

    <Fact>
    Public Sub ControlStatements_Expand()
        Assert.Equal("yes", Parse("{%IF({%LEN(abc)}=3,yes,no)}"))
        Assert.Equal("t", Parse("{%IF(a<>b,t,f)}"))
        Assert.Equal("123", Parse("{%LOOP k 3([L_IDX(k)])}"))
        Assert.Equal("{%NO_SUCH_MACRO(a,b)}", Parse("{%NO_SUCH_MACRO(a,b)}"))
    End Sub

    <Fact>
    Public Sub TryCatch_RunsCatchTextKeepingEscapedComma()
        Assert.Equal("caught,ok", Parse("{%TRY_CATCH({%RAISE_ERROR(x)},caught|,ok)}"))
        Assert.Equal("12", Parse("{%TRY_CATCH({%LOOP k 2([L_IDX(k)])})}"))
        Assert.Equal("a,b", Parse("{%TRY_CATCH({%REPLACE(a-b,-,|,)})}"))
    End Sub

    <Fact>
    Public Sub StringAndMathMacros()
        Assert.Equal("7", Parse("{%CALC(1+2*3)}"))
        Assert.Equal("a+b", Parse("{%REPLACE(a-b,-,+)}"))
        Assert.Equal("ABC", Parse("{%STR_CONV(abc,1)}"))
        Assert.Equal("A1ガ", Parse("{%STR_CONV_ZEN_HAN(Ａ１ｶﾞ)}"))
        Assert.Equal("百二十三", Parse("{%STR_CONV_SUJI_TO_KANSUJI(123)}"))
        Assert.Equal("2024", Parse("{%STR_CONV_KANSUJI_TO_SUJI(二千二十四)}"))
        Assert.Equal("a dog", Parse("{%SET_USER_DATA(map,cat,dog)}{%STR_CONV_BY_USER_DATA(a cat,map)}"))
    End Sub

    <Fact>
    Public Sub WriteFile_IsReadBackByReadFile()
        Dim file As String = TempFile(".txt")
        Dim result As String = Parse("{%ADD_USER_DATA(lines,one)}{%ADD_USER_DATA(lines,two)}{%WRITE_FILE(" & file & ",lines,UTF-8)}" &
                                     "{%READ_FILE(" & file & ",back,UTF-8,LINE)}{%GET_USER_DATA(back,2)}")
        Assert.EndsWith("two", result)
        Assert.Equal({"one", "two"}, IO.File.ReadAllLines(file))
    End Sub

    <Fact>
    Public Sub WriteCsvFile_IsReadBackByReadCsvFile()
        Dim file As String = TempFile(".csv")
        Dim result As String = Parse("{%SET_USER_DATA(t,1,1,a)}{%SET_USER_DATA(t,1,2,b|,c)}{%WRITE_CSV_FILE(" & file & ",t,UTF-8)}" &
                                     "{%READ_CSV_FILE(" & file & ",u,UTF-8,0,1,0,番号)}{%GET_USER_DATA(u,1,2)}")
        Assert.Equal({"a,""b,c"""}, IO.File.ReadAllLines(file))
        Assert.EndsWith("b,c", result)
    End Sub

    <Fact>
    Public Sub ExcelMacros_RoundTripACellInARealBookInABatch()
        Dim file As String = TempFile(".xlsx")
        Using book As New XLWorkbook()
            book.AddWorksheet("Sheet1")
            book.SaveAs(file)
        End Using
        Dim tree As New TreeDBClass(TempFile(".db"), 65536)
        tree.CreateThread("Home").CreateThread("BatchList")
        Dim macro As String = "{%EXCEL_OPEN_BOOK(" & file & ")}{%EXCEL_SET_CELL_VALUES(Sheet1,B2,42)}" &
                              "{%EXCEL_GET_CELL_VALUES(Sheet1,B2,そのまま,v)}{%EXCEL_SET_CELL_VALUES(Sheet1,C2,{%GET_USER_DATA(v,1,1)}0)}{%EXCEL_CLOSE_BOOK()}"
        Call New ConfigManagerClass(tree).ImportBatch("{""version"":""1.0"",""tree"":{""text"":""Excel"",""tag"":""BatchType"",""children"":[" &
                                                      "{""text"":""m"",""tag"":""MacroType"",""controls"":{""txtMacroSource"":""" & macro & """}}]}}", False)
        Using exec As New AppExecClass("Excel", "", New MessageControlClass(), TempFile(".db"), tree, New AppIniFileClass(), True, "")
            exec.Exec()
        End Using
        Using book As New XLWorkbook(file)
            Assert.Equal(42.0, book.Worksheet("Sheet1").Cell("B2").GetDouble())
            Assert.Equal(420.0, book.Worksheet("Sheet1").Cell("C2").GetDouble())
        End Using
    End Sub

End Class
