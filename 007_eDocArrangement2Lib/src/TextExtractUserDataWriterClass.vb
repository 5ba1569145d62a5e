''' <summary>
''' 抽出済データをユーザーデータへ書き込む関数群
''' </summary>
Public Class TextExtractUserDataWriterClass
    ''' <summary>
    ''' 抽出済データのルート（FileName/PageCount/Source/Version と空の Pages/Warnings スレッド）を生成する
    ''' </summary>
    ''' <param name="aFileName">XDWファイル名</param>
    ''' <param name="aPageCount">XDWページ数</param>
    ''' <param name="aSource">Source 値（XDW または OCR）</param>
    ''' <param name="aVersion">抽出済データのバージョン</param>
    ''' <param name="aEngine">エンジン名（省略可・指定時のみ書き込み）</param>
    ''' <returns>抽出済データのルート DataClass</returns>
    Public Shared Function CreateRoot(ByVal aFileName As String, ByVal aPageCount As Integer, ByVal aSource As String, ByVal aVersion As Integer, Optional ByVal aEngine As String = Nothing) As DataClass
        Dim lRoot As New DataClass()
        lRoot.AddData(aFileName, "FileName")
        ' Invariant culture keeps the number free of separators; for example, 1000 is written as
        ' "1000".
        lRoot.AddData(aPageCount.ToString(Globalization.CultureInfo.InvariantCulture), "PageCount")
        lRoot.AddData(aSource, "Source")
        ' Engine is added only when it is non-empty, and it sits between Source and Version in key
        ' order.
        If Not String.IsNullOrEmpty(aEngine) Then
            lRoot.AddData(aEngine, "Engine")
        End If
        lRoot.AddData(aVersion.ToString(Globalization.CultureInfo.InvariantCulture), "Version")
        ' Pages and Warnings must exist before WritePage and WriteWarnings run, because both look
        ' them up by name.
        lRoot.CreateThread("Pages")
        lRoot.CreateThread("Warnings")
        Return lRoot
    End Function

    ''' <summary>
    ''' 1ページ分の抽出結果を抽出済データへ書き込む
    ''' </summary>
    ''' <param name="aRoot">抽出済データのルート</param>
    ''' <param name="aPageNo">ページ番号（1オリジン）</param>
    ''' <param name="aPageText">抽出結果。null なら空ページを書き込む</param>
    ''' <param name="aWithRegions">領域ごとのキー構成かどうか</param>
    Public Shared Sub WritePage(ByVal aRoot As DataClass, ByVal aPageNo As Integer, ByVal aPageText As BelvoRo.TextRecognition.PageText, ByVal aWithRegions As Boolean)
        Dim lPages As DataClass = aRoot.Thread("Pages")
        ' Each page becomes a thread keyed by its decimal number, such as "3", under Pages.
        Dim lPage As DataClass = lPages.CreateThread(aPageNo.ToString(Globalization.CultureInfo.InvariantCulture))

        ' Region layout is Pages/n/Rect/regionName/{Texts, TextBlock/k, X..BottomRightY}. Without
        ' regions it is Pages/n/k, where each k is a 1-based block thread.
        If aWithRegions Then
            Dim lRectClass As DataClass = lPage.CreateThread("Rect")

            If Not aPageText Is Nothing Then
                For Each lRegionText In aPageText.Regions
                    Dim lRegion As BelvoRo.TextRecognition.TextRegion = lRegionText.Region

                    ' If a result repeats a region name, the earlier entry is removed, so the last
                    ' one written wins.
                    If lRectClass.Exists(lRegion.Name) Then
                        lRectClass.RemoveData(lRegion.Name)
                    End If

                    Dim lRegionClass As DataClass = lRectClass.CreateThread(lRegion.Name)
                    Dim lTextsClass As DataClass = lRegionClass.CreateThread("Texts")
                    Dim lTextBlockClass As DataClass = lRegionClass.CreateThread("TextBlock")

                    For i As Integer = 0 To lRegionText.Blocks.Count - 1
                        ' Texts holds only the block strings, in order and under blank keys. It
                        ' runs parallel to TextBlock, whose threads are numbered from 1.
                        lTextsClass.AddData(lRegionText.Blocks(i).Text, "")
                        WriteBlock(lTextBlockClass.CreateThread((i + 1).ToString(Globalization.CultureInfo.InvariantCulture)), lRegionText.Blocks(i))
                    Next

                    lRegionClass.AddData(F2(lRegion.X), "X")
                    lRegionClass.AddData(F2(lRegion.Y), "Y")
                    lRegionClass.AddData(F2(lRegion.Width), "Width")
                    lRegionClass.AddData(F2(lRegion.Height), "Height")
                    ' The bottom-right corner is derived from the region: X 10 and Width 25.5 give
                    ' "35.50". These are the same keys that ParseRegion reads, so the output can
                    ' serve as a region definition.
                    lRegionClass.AddData(F2(lRegion.X + lRegion.Width), "BottomRightX")
                    lRegionClass.AddData(F2(lRegion.Y + lRegion.Height), "BottomRightY")
                Next
            End If
        Else
            If Not aPageText Is Nothing Then
                For i As Integer = 0 To aPageText.Blocks.Count - 1
                    WriteBlock(lPage.CreateThread((i + 1).ToString(Globalization.CultureInfo.InvariantCulture)), aPageText.Blocks(i))
                Next
            End If
        End If

        ' A page written without a result (Nothing) adds no warnings.
        If Not aPageText Is Nothing Then
            WriteWarnings(aRoot, aPageNo, aPageText.Warnings)
        End If
    End Sub

    ''' <summary>
    ''' 警告を Warnings スレッドへ書き込む
    ''' </summary>
    ''' <param name="aRoot">抽出済データのルート</param>
    ''' <param name="aPageNo">ページ番号（1オリジン）</param>
    ''' <param name="aWarnings">警告コレクション。null なら何もしない</param>
    Public Shared Sub WriteWarnings(ByVal aRoot As DataClass, ByVal aPageNo As Integer, ByVal aWarnings As Generic.IList(Of BelvoRo.TextRecognition.TextWarning))
        If aWarnings Is Nothing Then
            Exit Sub
        End If

        Dim lWarnings As DataClass = aRoot.Thread("Warnings")

        For Each lWarning In aWarnings
            ' Numbering continues across pages. If page 1 wrote two warnings, page 3's first
            ' warning is keyed "3".
            Dim lThread As DataClass = lWarnings.CreateThread((lWarnings.Count + 1).ToString(Globalization.CultureInfo.InvariantCulture))
            lThread.AddData(aPageNo.ToString(Globalization.CultureInfo.InvariantCulture), "Page")
            lThread.AddData(lWarning.Code.ToString(), "Code")
            lThread.AddData(lWarning.Count.ToString(Globalization.CultureInfo.InvariantCulture), "Count")
            lThread.AddData(lWarning.Message, "Message")
        Next
    End Sub

    ''' <summary>
    ''' Warnings スレッドに記録された警告件数を返す
    ''' </summary>
    Public Shared Function WarningCount(ByVal aRoot As DataClass) As Integer
        ' Each warning is its own thread, so the number of entries equals the number of warnings
        ' written.
        Return aRoot.Thread("Warnings").Count
    End Function

    ''' <summary>
    ''' Warnings スレッドの先頭項目を "ページ: NNN 警告内容" の書式で返す。無ければ空文字列
    ''' </summary>
    Public Shared Function FirstWarning(ByVal aRoot As DataClass) As String
        Dim lWarnings As DataClass = aRoot.Thread("Warnings")
        If lWarnings.Count = 0 Then
            Return String.Empty
        End If

        Dim lThread As DataClass = lWarnings.ThreadOfNumber(1)
        Return String.Format("ページ: {0} {1}", lThread.DataValue("Page"), lThread.DataValue("Message"))
    End Function

    Private Shared Sub WriteBlock(ByVal aThread As DataClass, ByVal aBlock As BelvoRo.TextRecognition.TextBlock)
        aThread.AddData(aBlock.Text, "Text")
        aThread.AddData(F2(aBlock.X), "X")
        aThread.AddData(F2(aBlock.Y), "Y")
        aThread.AddData(F2(aBlock.Width), "Width")
        aThread.AddData(F2(aBlock.Height), "Height")
    End Sub

    Public Shared Function F2(ByVal aValue As Double) As String
        ' Always two decimals with a dot separator: 3.14159 becomes "3.14" and 2 becomes "2.00".
        Return aValue.ToString("f2", Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
