Imports System.IO
Imports ClosedXML.Excel
Imports eDocArrangement2Lib

Namespace Global.BelvoRo.Excel

    ''' <summary>
    ''' キーで開いたExcelブック（.xlsx）を読み書きする（ClosedXML による）。
    ''' 各操作は resultCode（0 正常、正 警告、負 エラー）・message・ex と結果を持つ DataClass を返す。
    ''' セル範囲の値は 行番号\列番号（範囲内で1始まり）のスレッドで受け渡す。
    ''' </summary>
    Public Class [Object]
        Implements IDisposable

        Private Class Book
            Public FileName As String
            Public Workbook As XLWorkbook
        End Class

        Private ReadOnly mBooks As New Dictionary(Of String, Book)

        Public Function GetBookInfos() As DataClass
            Return Run(Sub(r)
                           Dim infos As DataClass = r.CreateThread("bookInfos")
                           For Each key As String In mBooks.Keys
                               Dim info As DataClass = infos.CreateThread(key)
                               info.AddData(mBooks(key).FileName, "fileName")
                               info.AddData(ActiveSheet(mBooks(key).Workbook).Name, "activeSheet")
                           Next
                       End Sub)
        End Function

        ''' <summary>既存の .xlsx ファイルを開き、キーで扱えるようにする。</summary>
        Public Function Open(aKey As String, aFileName As String, aMode As String) As DataClass
            Return Run(Sub(r)
                           If mBooks.ContainsKey(aKey) Then Throw New WarningException($"キーは既に使われています。 キー: {aKey}")
                           If Not File.Exists(aFileName) Then Throw New WarningException($"Excelファイルが存在しません。 {aFileName}")
                           mBooks(aKey) = New Book With {.FileName = aFileName, .Workbook = New XLWorkbook(aFileName)}
                       End Sub)
        End Function

        ''' <summary>ブックを閉じる。aSave が True なら開いたファイルに保存する。</summary>
        Public Function Close(aKey As String, aSave As Boolean) As DataClass
            Return Run(Sub(r)
                           Dim b As Book = GetBook(aKey)
                           mBooks.Remove(aKey)
                           Using b.Workbook
                               If aSave Then b.Workbook.Save()
                           End Using
                       End Sub)
        End Function

        Public Function CloseAll(aSave As Boolean) As DataClass
            Return Run(Sub(r)
                           For Each key As String In mBooks.Keys.ToList()
                               Close(key, aSave)
                           Next
                       End Sub)
        End Function

        Public Function GetSheetNames(aKey As String) As DataClass
            Return Run(Sub(r)
                           Dim names As DataClass = r.CreateThread("sheetNames")
                           For Each ws As IXLWorksheet In GetBook(aKey).Workbook.Worksheets
                               names.AddData(ws.Name, CStr(ws.Position))
                           Next
                       End Sub)
        End Function

        Public Function SetActiveSheet(aKey As String, aSheetName As String) As DataClass
            Return Run(Sub(r) GetSheet(aKey, aSheetName).SetTabActive())
        End Function

        Public Function GetCellValues(aKey As String, aSheetName As String, aRange As String, aAlignToLeft As Boolean, aFormatList As DataClass) As DataClass
            Return Run(Sub(r) ReadCells(r.CreateThread("cellValues"), aKey, aSheetName, aRange, aAlignToLeft,
                                        Function(cell, column) FormatValue(cell, If(aFormatList IsNot Nothing AndAlso aFormatList.Exists(CStr(column)), aFormatList.DataValue(CStr(column)), ""))))
        End Function

        Public Function SetCellValue(aKey As String, aSheetName As String, aRange As String, aValue As String) As DataClass
            Return Run(Sub(r) ForEachCell(aKey, aSheetName, aRange, Sub(cell) SetValue(cell, aValue)))
        End Function

        Public Function SetCellValues(aKey As String, aSheetName As String, aRange As String, aValues As DataClass) As DataClass
            Return Run(Sub(r) WriteCells(aKey, aSheetName, aRange, aValues, AddressOf SetValue))
        End Function

        Public Function GetCellFormulas(aKey As String, aSheetName As String, aRange As String, aAlignToLeft As Boolean) As DataClass
            Return Run(Sub(r) ReadCells(r.CreateThread("cellFormulas"), aKey, aSheetName, aRange, aAlignToLeft,
                                        Function(cell, column) If(cell.HasFormula, "=" & cell.FormulaA1, "")))
        End Function

        Public Function SetCellFormula(aKey As String, aSheetName As String, aRange As String, aFormula As String) As DataClass
            Return Run(Sub(r) ForEachCell(aKey, aSheetName, aRange, Sub(cell) SetFormula(cell, aFormula)))
        End Function

        Public Function SetCellFormulas(aKey As String, aSheetName As String, aRange As String, aFormulas As DataClass) As DataClass
            Return Run(Sub(r) WriteCells(aKey, aSheetName, aRange, aFormulas, AddressOf SetFormula))
        End Function

        Public Function GetCellAlignments(aKey As String, aSheetName As String, aRange As String, aAlignToLeft As Boolean) As DataClass
            Return Run(Sub(r) ReadCells(r.CreateThread("cellAlignments"), aKey, aSheetName, aRange, aAlignToLeft,
                                        Function(cell, column) cell.Style.Alignment.Horizontal.ToString()))
        End Function

        Public Function SetCellAlignment(aKey As String, aSheetName As String, aRange As String, aDirection As String) As DataClass
            Return Run(Sub(r) ForEachCell(aKey, aSheetName, aRange, Sub(cell) SetAlignment(cell, aDirection)))
        End Function

        Public Function SetCellAlignments(aKey As String, aSheetName As String, aRange As String, aDirections As DataClass) As DataClass
            Return Run(Sub(r) WriteCells(aKey, aSheetName, aRange, aDirections, AddressOf SetAlignment))
        End Function

        Public Function SetCellFormat(aKey As String, aSheetName As String, aRange As String, aFormat As String) As DataClass
            Return Run(Sub(r) ForEachCell(aKey, aSheetName, aRange, Sub(cell) cell.Style.NumberFormat.Format = aFormat))
        End Function

        Public Function SetCellFormats(aKey As String, aSheetName As String, aRange As String, aFormats As DataClass) As DataClass
            Return Run(Sub(r) WriteCells(aKey, aSheetName, aRange, aFormats, Sub(cell, format) cell.Style.NumberFormat.Format = format))
        End Function

        ''' <summary>列の開始行から下へ、最初の空セルの行番号を返す（emptyRowNo）。</summary>
        Public Function FindFirstEmptyRow(aKey As String, aSheetName As String, aColumn As String, aStartRow As Integer) As DataClass
            Return Run(Sub(r)
                           Dim ws As IXLWorksheet = GetSheet(aKey, aSheetName)
                           Dim row As Integer = Math.Max(1, aStartRow)
                           While Not ws.Cell(row, aColumn).IsEmpty()
                               row += 1
                           End While
                           r.AddData(CStr(row), "emptyRowNo")
                       End Sub)
        End Function

        ''' <summary>
        ''' Excelファイルのシート（"*" は全シート）をCSVファイルに書く。aExistMode は出力ファイルがある時の挙動（SeqNo|Overwrite|Append）、
        ''' aEncoding は UTF-8（既定）か SJIS。aFormatList は列番号ごとの書式。出力したファイルを actualOutputCsvFileInfos に返す。
        ''' </summary>
        Public Function WriteCsvFile(aExcelFileName As String, aSheetName As String, aCsvFileName As String, aFormatList As DataClass,
                                     aRange As String, aExistMode As String, aEncoding As String) As DataClass
            Return Run(Sub(r)
                           If Not File.Exists(aExcelFileName) Then Throw New WarningException($"Excelファイルが存在しません。 {aExcelFileName}")
                           Dim encoding As System.Text.Encoding = If(String.Equals(aEncoding, "SJIS", StringComparison.OrdinalIgnoreCase),
                                                                     System.Text.Encoding.GetEncoding("shift_jis"), New System.Text.UTF8Encoding(False))
                           Dim infos As DataClass = r.CreateThread("actualOutputCsvFileInfos")
                           Using wb As New XLWorkbook(aExcelFileName)
                               Dim sheets As List(Of IXLWorksheet) = If(aSheetName = "*", wb.Worksheets.ToList(), New List(Of IXLWorksheet) From {wb.Worksheet(aSheetName)})
                               For Each ws As IXLWorksheet In sheets
                                   Dim target As String = If(sheets.Count = 1, aCsvFileName,
                                                             Path.Combine(Path.GetDirectoryName(aCsvFileName), $"{Path.GetFileNameWithoutExtension(aCsvFileName)}_{ws.Name}{Path.GetExtension(aCsvFileName)}"))
                                   Dim append As Boolean = String.Equals(aExistMode, "Append", StringComparison.OrdinalIgnoreCase)
                                   If File.Exists(target) AndAlso Not append AndAlso Not String.Equals(aExistMode, "Overwrite", StringComparison.OrdinalIgnoreCase) Then
                                       Dim n As Integer = 1
                                       Dim baseName As String = Path.Combine(Path.GetDirectoryName(target), Path.GetFileNameWithoutExtension(target))
                                       While File.Exists($"{baseName} ({n}){Path.GetExtension(target)}")
                                           n += 1
                                       End While
                                       target = $"{baseName} ({n}){Path.GetExtension(target)}"
                                   End If
                                   Dim used As IXLRange = If(String.IsNullOrEmpty(aRange), ws.RangeUsed(), ws.Range(aRange))
                                   Using writer As New StreamWriter(target, append, encoding)
                                       If used IsNot Nothing Then
                                           For Each row As IXLRangeRow In used.Rows()
                                               Dim fields As New List(Of String)
                                               Dim column As Integer = 0
                                               For Each cell As IXLCell In row.Cells()
                                                   column += 1
                                                   Dim text As String = FormatValue(cell, If(aFormatList IsNot Nothing AndAlso aFormatList.Exists(CStr(column)), aFormatList.DataValue(CStr(column)), ""))
                                                   fields.Add(If(text.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0, """" & text.Replace("""", """""") & """", text))
                                               Next
                                               writer.WriteLine(String.Join(",", fields))
                                           Next
                                       End If
                                   End Using
                                   Dim info As DataClass = infos.CreateThread("")
                                   info.AddData(ws.Name, "sheetName")
                                   info.AddData(target, "csvFileName")
                               Next
                           End Using
                       End Sub)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each b As Book In mBooks.Values
                b.Workbook.Dispose()
            Next
            mBooks.Clear()
        End Sub

        '--- 以下は内部処理 ---

        ''' <summary>呼び出し側に知らせる警告（resultCode 1）</summary>
        Private Class WarningException
            Inherits Exception
            Public Sub New(message As String)
                MyBase.New(message)
            End Sub
        End Class

        Private Function Run(aAction As Action(Of DataClass)) As DataClass
            Dim result As New DataClass()
            Try
                aAction(result)
                result.AddData("0", "resultCode")
                result.AddData("", "message")
            Catch ex As WarningException
                result.AddData("1", "resultCode")
                result.AddData(ex.Message, "message")
            Catch ex As Exception
                result.AddData("-1", "resultCode")
                result.AddData("Excelファイルの操作でエラーが発生しました。 " & ex.Message, "message")
                result.AddData(ex.ToString(), "ex")
            End Try
            Return result
        End Function

        Private Function GetBook(aKey As String) As Book
            If Not mBooks.ContainsKey(aKey) Then Throw New WarningException($"指定されたキーのExcelブックは開かれていません。 キー: {aKey}")
            Return mBooks(aKey)
        End Function

        ''' <summary>シート名が空ならアクティブなシート</summary>
        Private Function GetSheet(aKey As String, aSheetName As String) As IXLWorksheet
            Dim wb As XLWorkbook = GetBook(aKey).Workbook
            If String.IsNullOrEmpty(aSheetName) Then Return ActiveSheet(wb)
            Dim ws As IXLWorksheet = Nothing
            If Not wb.TryGetWorksheet(aSheetName, ws) Then Throw New WarningException($"シートが存在しません。 シート名: {aSheetName}")
            Return ws
        End Function

        Private Shared Function ActiveSheet(aWorkbook As XLWorkbook) As IXLWorksheet
            Return If(aWorkbook.Worksheets.FirstOrDefault(Function(s) s.TabActive), aWorkbook.Worksheet(1))
        End Function

        Private Sub ForEachCell(aKey As String, aSheetName As String, aRange As String, aAction As Action(Of IXLCell))
            For Each cell As IXLCell In GetSheet(aKey, aSheetName).Range(aRange).Cells()
                aAction(cell)
            Next
        End Sub

        Private Sub ReadCells(aTarget As DataClass, aKey As String, aSheetName As String, aRange As String, aAlignToLeft As Boolean, aRead As Func(Of IXLCell, Integer, String))
            Dim range As IXLRange = GetSheet(aKey, aSheetName).Range(aRange)
            Dim rowNo As Integer = 0
            For Each row As IXLRangeRow In range.Rows()
                rowNo += 1
                Dim rowData As DataClass = aTarget.CreateThread(CStr(rowNo))
                Dim column As Integer = 0
                Dim stored As Integer = 0
                For Each cell As IXLCell In row.Cells()
                    column += 1
                    Dim text As String = aRead(cell, column)
                    If aAlignToLeft AndAlso text = "" Then Continue For
                    stored += 1
                    rowData.AddData(text, CStr(If(aAlignToLeft, stored, column)))
                Next
            Next
        End Sub

        ''' <summary>範囲の左上から、スレッドの行（値だけなら1行）と列を順に書く。</summary>
        Private Sub WriteCells(aKey As String, aSheetName As String, aRange As String, aData As DataClass, aWrite As Action(Of IXLCell, String))
            If aData Is Nothing Then Throw New WarningException("設定するユーザーデータがありません。")
            Dim ws As IXLWorksheet = GetSheet(aKey, aSheetName)
            Dim first As IXLAddress = ws.Range(aRange).RangeAddress.FirstAddress
            Dim rows As New List(Of DataClass)
            If aData.Key.Any(Function(k) aData.DataType(k) = DataClass.eDataType.Thread) Then
                rows.AddRange(aData.Key.Where(Function(k) aData.DataType(k) = DataClass.eDataType.Thread).Select(Function(k) aData.Thread(k)))
            Else
                rows.Add(aData)
            End If
            For r As Integer = 0 To rows.Count - 1
                Dim c As Integer = 0
                For Each k As String In rows(r).Key
                    If rows(r).DataType(k) <> DataClass.eDataType.Data Then Continue For
                    aWrite(ws.Cell(first.RowNumber + r, first.ColumnNumber + c), rows(r).DataValue(k))
                    c += 1
                Next
            Next
        End Sub

        ''' <summary>数値に読めるものは数値、それ以外は文字列として書く</summary>
        Private Shared Sub SetValue(aCell As IXLCell, aValue As String)
            Dim number As Double
            If Double.TryParse(aValue, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then
                aCell.Value = number
            Else
                aCell.Value = aValue
            End If
        End Sub

        Private Shared Sub SetFormula(aCell As IXLCell, aFormula As String)
            aCell.FormulaA1 = If(aFormula.StartsWith("="), aFormula.Substring(1), aFormula)
        End Sub

        ''' <summary>寄せ方向は XLAlignmentHorizontalValues の名前（Left, Center, Right など）か 左・中央・右</summary>
        Private Shared Sub SetAlignment(aCell As IXLCell, aDirection As String)
            Dim value As XLAlignmentHorizontalValues
            Select Case aDirection
                Case "左" : value = XLAlignmentHorizontalValues.Left
                Case "中央" : value = XLAlignmentHorizontalValues.Center
                Case "右" : value = XLAlignmentHorizontalValues.Right
                Case Else
                    If Not [Enum].TryParse(aDirection, True, value) Then Throw New WarningException($"寄せ方向の指定が正しくありません。 {aDirection}")
            End Select
            aCell.Style.Alignment.Horizontal = value
        End Sub

        ''' <summary>書式の指定があれば数値・日付をその書式で、なければ表示どおりの文字列にする</summary>
        Private Shared Function FormatValue(aCell As IXLCell, aFormat As String) As String
            If aFormat <> "" Then
                If aCell.Value.IsNumber Then Return aCell.Value.GetNumber().ToString(aFormat)
                If aCell.Value.IsDateTime Then Return aCell.Value.GetDateTime().ToString(aFormat)
            End If
            Return aCell.GetFormattedString()
        End Function

    End Class

End Namespace
