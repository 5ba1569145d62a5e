' Pastes clipboard text into a global-data ListView as new items, each row giving a name, a line
' kind and a string. PasteGlobalDataItem copies the text into a temporary UTF-8 file and reads it
' through SvReader in two passes, first to validate every row and then to insert.
' GetUniqueNameOfGlobalDataItem renames items so that pasted names do not collide with existing
' item keys. The insert position comes from the item held by the shared
' mContextMenuOfGlobalDataList.
Option Explicit On

Imports eDocArrangement2Lib
Imports eDocArrangement2Lib.CommonLibClass
Imports eDocArrangement2Lib.CommonLibClass.FileSystemClass
Imports eDocArrangement2Lib.CommonLibClass.ExcelMacroClass
Imports eDocArrangement2Lib.CommonLibClass.DateTimeClass
Imports eDocArrangement2Lib.CommonLibClass.TextStreamWriterClass
Imports eDocArrangement2Lib.CommonLibClass.WordMacroClass
Imports System.Text.RegularExpressions
Imports BelvoRo.DocuWorks
Imports BelvoRo.DocuWorks.Win32.Constants
Imports BelvoRo.DocuWorks.Win32.Profile
Imports System.Text
Imports System.IO
Imports BelvoRo.ColorSchemes
Imports System.Drawing.Drawing2D




Partial Public Class FormConfig
    Inherits Form


#Region "定数"

#End Region

#Region "モジュール変数"

#End Region

#Region "グローバルデータリスト"

    Private Sub PasteGlobalDataItem(aListLocation As eListLocation, aListView As ListView)
        'データの設定に失敗すれば、終了する
        'VB6版では、クリップボードに入っているのがお前の全体設定なのか、出力項目なのか、判定していたが、
        'これは.NET化にあたり、分割することで廃止した。


        Dim lTempFile As String = System.IO.Path.GetTempFileName()
        ' A validation failure exits from inside the Try, so the Finally block still deletes the
        ' temporary file.
        Try
            ' UTF-8 without a BOM is used for both writing and reading, so the text round-trips
            ' unchanged and no BOM ends up in the first name.
            Using lTempStream As New StreamWriter(lTempFile, False, New UTF8Encoding(False))
                lTempStream.Write(Clipboard.GetText)
            End Using
            'データ読み込む
            'データの設定に失敗すれば、終了する
            'VB6版では、クリップボードに入っているのがお前の全体設定なのか、出力項目なのか、判定していたが、
            'これは.NET化にあたり、分割することで廃止した。

            Using lReader As New SvReader(lTempFile, New UTF8Encoding(False))
                ' Rows are counted from 1 so that the error messages give the row number the user
                ' sees.
                Dim lLineCount As Integer = 1
                ' This pass only validates. Nothing is inserted unless every row passes, so one
                ' bad row leaves the list untouched.
                While lReader.EndOfStream = False
                    'まず項目単位の設定だけループする
                    Dim lCells As String() = lReader.ReadLineSv()
                    If 3 > lCells.Length Then
                        mMsg.MessageOut($"{lLineCount}行目: 項目数が足りません。項目は 名前、行、文字列 の3つです。", "Err", "")
                        Exit Sub
                    Else
                        Dim lName As String = lCells(0)
                        Dim lLine As String = lCells(1)
                        Dim lString As String = lCells(2)
                        Select Case lLine
                            Case "1行", "複数行"
                            Case Else
                                mMsg.MessageOut($"{lLineCount}行目: 行に使用できない値が設定されています。行は 1行、複数行 何れかです。", "Err", "")
                                Exit Sub
                        End Select
                    End If
                    lLineCount += 1
                End While

                'ストリームを先頭に戻し、データを設定する
                lReader.BaseStream.Seek(0, SeekOrigin.Begin)
                ' With no item under the context menu, the rows go to the top of the list.
                ' Otherwise they go before that item, or after it for NextNode. For example, item
                ' index 2 with NextNode gives an insert point of 3.
                Dim lListInsertPoint As Integer = 0
                If Not mContextMenuOfGlobalDataList.ListViewItem Is Nothing Then
                    lListInsertPoint = mContextMenuOfGlobalDataList.ListViewItem.Index
                    If aListLocation = eListLocation.NextNode Then
                        lListInsertPoint += 1
                    End If
                End If

                While lReader.EndOfStream = False
                    'まず項目単位の設定だけループする
                    Dim lCells As String() = lReader.ReadLineSv()
                    If 3 <= lCells.Length Then
                        Dim lName As String = lCells(0)
                        Dim lLine As String = lCells(1)
                        Dim lString As String = lCells(2)
                        ' Each row is inserted before the next one is checked, so names stay
                        ' unique among the pasted rows as well as against the existing ones.
                        lName = GetUniqueNameOfGlobalDataItem(lName, aListView)
                        Dim lNewItem As New ListViewItem(lName)
                        ' Setting the first subitem's name also sets the item's Name. That is the
                        ' key that ContainsKey checks in GetUniqueNameOfGlobalDataItem.
                        lNewItem.SubItems(0).Name = lName
                        lNewItem.SubItems.Add(lLine).Name = "MultiLine"
                        lNewItem.SubItems.Add(lString).Name = "String"
                        aListView.Items.Insert(lListInsertPoint, lNewItem)
                        ' Moving the insert point forward after each row keeps the pasted rows in
                        ' clipboard order.
                        lListInsertPoint += 1
                    End If
                End While

            End Using
            Exit Sub
        Catch ex As Exception
            ' Any failure ends the paste with an error message. The temp file is still deleted,
            ' and a failed delete is ignored.
            Call ErrorMessage(ex)
            Exit Sub
        Finally
            Try
                System.IO.File.Delete(lTempFile)
            Catch
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Returns aName unchanged if no item already has it as a key. Otherwise it keeps the leading
    ''' non-digit part and appends 1, 2 and so on until it finds a free key. For example, if Item3
    ''' is taken, the prefix is Item and Item1 is tried first.
    ''' </summary>
    Private Function GetUniqueNameOfGlobalDataItem(aName As String, aListView As ListView)


        Dim lTemplate As String = CommonLibClass.GetStringWithRegEx(aName, "^([^\d]+)", RegexOptions.None)
        Dim lIndexOf0 As Integer = 1
        If Not aListView.Items.ContainsKey(aName) Then
            Return aName
        Else
            Do While True
                If Not aListView.Items.ContainsKey(lTemplate & lIndexOf0.ToString) Then
                    Return lTemplate & lIndexOf0.ToString
                Else
                    lIndexOf0 += 1
                End If
            Loop
        End If

    End Function

#End Region

#Region "旧データの整形処理"

#End Region

End Class
