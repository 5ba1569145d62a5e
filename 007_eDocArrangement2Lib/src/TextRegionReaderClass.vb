' Turns user-data entries into page selections and rectangular text regions for the extraction
' macros. GetRegionData finds the definition subtree. ParseRegions treats each thread child's key
' as a page selection, parsed by ParseTargetPages, and turns that child's own thread children into
' TextRegion objects through ParseRegion. RegionsOfPage then merges the specs that cover one page,
' with later regions replacing earlier ones of the same name. ParseTargetPages also parses the
' macros' page argument, clamping range ends that are too large rather than rejecting them.
Imports System.Text.RegularExpressions

''' <summary>
''' ユーザーデータで指定された領域の読み取り関数群
''' </summary>
Public Class TextRegionReaderClass
    ''' <summary>
    ''' ユーザーデータの指定キーから領域指定データ依存を取り出す
    ''' </summary>
    ''' <param name="aUserData">ユーザーデータのルートスレッド</param>
    ''' <param name="aUserDataName">領域指定データ依存のキーまたはスレッドのパス（省略可）</param>
    ''' <returns>領域指定データ依存。キー指定がない場合は Nothing</returns>
    Public Shared Function GetRegionData(ByVal aUserData As DataClass, ByVal aUserDataName As String) As DataClass
        ' A blank name means no regions, and ParseRegions turns the resulting Nothing into an
        ' empty list.
        If String.IsNullOrWhiteSpace(aUserDataName) Then
            Return Nothing
        ElseIf aUserData.Exists(aUserDataName) AndAlso aUserData.DataType(aUserDataName) = DataClass.eDataType.Thread Then
            Dim lRegionData As DataClass = aUserData.Thread(aUserDataName)
            'DataClass の構成が「キー名/Page/1/Rect/X」と中に thread:Page があったり
            '「キー名/1/Rect/X」のようにすぐに行き先の Page 番号があったりする
            If lRegionData.Exists("Page") AndAlso lRegionData.DataType("Page") = DataClass.eDataType.Thread Then
                lRegionData = lRegionData.Thread("Page")
            End If
            Return lRegionData
        Else
            Throw New Exception(String.Format("ユーザーデータに指定されたキーが存在しません。 {0}", aUserDataName))
        End If
    End Function

    ''' <summary>
    ''' 領域指定データ依存の解析結果
    ''' </summary>
    Public Class RegionSpec
        ''' <summary>
        ''' ページ指定が書かれている項目キー（領域定義の紐付け元）
        ''' </summary>
        Public Property PageKey As String

        ''' <summary>
        ''' 対象ページ番号の一覧
        ''' </summary>
        Public Property Pages As HashSet(Of Integer)

        ''' <summary>
        ''' 対象領域の一覧
        ''' </summary>
        Public Property Regions As List(Of BelvoRo.TextRecognition.TextRegion)
    End Class

    ''' <summary>
    ''' 領域指定データ依存を読み取り、紐付け（対象ページ・対象領域）の一覧を生成する
    ''' </summary>
    ''' <param name="aRegionData">領域指定データ依存。Nothing の場合は領域指定なしとして空の一覧を返す</param>
    ''' <param name="aPageCount">XDWファイルのページ数（不正なページ番号の補正に用いる）</param>
    ''' <returns>紐付けの一覧</returns>
    Public Shared Function ParseRegions(ByVal aRegionData As DataClass, ByVal aPageCount As Integer) As List(Of RegionSpec)
        Dim lSpecs As New List(Of RegionSpec)

        If aRegionData Is Nothing Then
            Return lSpecs
        End If

        ' Only thread children count, and data values at this level are ignored. A key such as
        ' "1-3" gives Pages {1, 2, 3}.
        For Each lPageKey As String In aRegionData.Key
            If aRegionData.DataType(lPageKey) = DataClass.eDataType.Thread Then
                Dim lPageData As DataClass = aRegionData.Thread(lPageKey)
                Dim lSpec As New RegionSpec()

                lSpec.PageKey = lPageKey
                ' A page key that fails to parse throws, and the message quotes the key.
                lSpec.Pages = ParseTargetPages(lPageKey, aPageCount)
                lSpec.Regions = New List(Of BelvoRo.TextRecognition.TextRegion)

                For Each lItemKey As String In lPageData.Key
                    If lPageData.DataType(lItemKey) = DataClass.eDataType.Thread Then
                        ' The item key becomes the region name, which RegionsOfPage and WritePage
                        ' use for matching.
                        lSpec.Regions.Add(ParseRegion(lPageData.Thread(lItemKey), lPageKey, lItemKey))
                    End If
                Next

                ' A spec is kept even when it has no regions; it then adds nothing to any page.
                lSpecs.Add(lSpec)
            End If
        Next

        Return lSpecs
    End Function

    ''' <summary>
    ''' 指定ページに適用される領域一覧を取り出す。同名項目が複数の領域指定データ依存から指定されている場合は後勝ちとする
    ''' </summary>
    ''' <param name="aSpecs">紐付けの一覧</param>
    ''' <param name="aPageNo">ページ番号</param>
    ''' <returns>適用される領域の一覧</returns>
    Public Shared Function RegionsOfPage(ByVal aSpecs As List(Of RegionSpec), ByVal aPageNo As Integer) As List(Of BelvoRo.TextRecognition.TextRegion)
        Dim lList As New List(Of BelvoRo.TextRecognition.TextRegion)

        For Each lSpec As RegionSpec In aSpecs
            If lSpec.Pages.Contains(aPageNo) Then
                For Each lRegion As BelvoRo.TextRecognition.TextRegion In lSpec.Regions
                    ' Names match ordinally and case-sensitively. If spec A (all pages) and spec B
                    ' (page 2) both define "Title", page 2 gets B's "Title". Because the old entry
                    ' is removed and the new one appended, list order follows each name's last
                    ' occurrence.
                    lList.RemoveAll(Function(r) String.Equals(r.Name, lRegion.Name, StringComparison.Ordinal))
                    lList.Add(lRegion)
                Next
            End If
        Next

        Return lList
    End Function

    ''' <summary>
    ''' ターゲットページの指定文字列から対象ページ番号の一覧を生成する
    ''' </summary>
    ''' <param name="aTargetPage">ターゲットページの指定（1, 3-5, 7-, 2x, all 等）</param>
    ''' <param name="aPageCount">XDWファイルのページ数（不正なページ番号の補正に用いる）</param>
    ''' <returns>対象ページ番号の一覧。存在しないページ番号は含まれない</returns>
    Public Shared Function ParseTargetPages(ByVal aTargetPage As String, ByVal aPageCount As Integer) As HashSet(Of Integer)
        Dim lPageList As New HashSet(Of Integer)

        ' "all" is matched case-insensitively and selects 1 through aPageCount; a count of 0
        ' yields an empty set.
        If aTargetPage.ToLower() = "all" Then
            For i As Integer = 1 To aPageCount Step 1
                lPageList.Add(i)
            Next
            Return lPageList
        End If

        ' The string is split on runs of any character other than digits, x, X and '-'. For
        ' example, "1, 3-5,7-" splits into "1", "3-5" and "7-". A leading or trailing separator
        ' produces an empty part, which reaches the last branch and throws.
        Dim lPartList() As String = Regex.Split(aTargetPage, "[^\dxX-]+")

        For Each lPart As String In lPartList
            ' The patterns are not anchored, so the order of tests matters. "3-5" also contains
            ' "-5" and "3-", so m-n must be tried before -n and m-.
            Dim lMatch As Match = Regex.Match(lPart, "(\d+)-(\d+)")

            If lMatch.Success Then          'm-n
                Dim lFrom As Integer
                Dim lTo As Integer

                If Integer.TryParse(lMatch.Groups(1).Value, lFrom) = False OrElse lFrom <= 0 OrElse
                    Integer.TryParse(lMatch.Groups(2).Value, lTo) = False OrElse lTo <= 0 Then
                    Throw New Exception(String.Format("ページの解析に失敗しました。ページ: {0}", aTargetPage))
                End If

                ' With 10 pages, "8-20" becomes 8..10, and "15-20" collapses to {10}. Reversed
                ' bounds are swapped, so "5-3" gives 3..5.
                If aPageCount < lFrom Then
                    lFrom = aPageCount
                End If
                If aPageCount < lTo Then
                    lTo = aPageCount
                End If

                If lTo < lFrom Then
                    Dim lTemp As Integer = lFrom
                    lFrom = lTo
                    lTo = lTemp
                End If

                For i As Integer = lFrom To lTo Step 1
                    lPageList.Add(i)
                Next
            Else
                ' "-4" selects pages 1 through 4; with 3 pages it selects 1 through 3.
                lMatch = Regex.Match(lPart, "-(\d+)")

                If lMatch.Success Then          ' -n
                    Dim lTo As Integer

                    If Integer.TryParse(lMatch.Groups(1).Value, lTo) = False OrElse lTo <= 0 Then
                        Throw New Exception(String.Format("ページの解析に失敗しました。ページ: {0}", aTargetPage))
                    End If

                    If aPageCount < lTo Then
                        lTo = aPageCount
                    End If

                    For i As Integer = 1 To lTo Step 1
                        lPageList.Add(i)
                    Next
                Else
                    ' With 10 pages, "7-" selects 7..10, and "12-" is clamped to {10}.
                    lMatch = Regex.Match(lPart, "(\d+)-")

                    If lMatch.Success Then          'm-
                        Dim lFrom As Integer

                        If Integer.TryParse(lMatch.Groups(1).Value, lFrom) = False OrElse lFrom <= 0 Then
                            Throw New Exception(String.Format("ページの解析に失敗しました。ページ: {0}", aTargetPage))
                        End If

                        If aPageCount < lFrom Then
                            lFrom = aPageCount
                        End If

                        For i As Integer = lFrom To aPageCount Step 1
                            lPageList.Add(i)
                        Next
                    Else
                        ' "2x" selects every second page starting at 1, so 7 pages give {1, 3, 5,
                        ' 7}.
                        lMatch = Regex.Match(lPart, "(\d+)(?i:x)")

                        If lMatch.Success Then          'nx
                            Dim lRepeat As Integer

                            If Integer.TryParse(lMatch.Groups(1).Value, lRepeat) = False OrElse lRepeat <= 0 Then
                                Throw New Exception(String.Format("ページの解析に失敗しました。ページ: {0}", aTargetPage))
                            End If

                            ' A Long counter stops the final step from overflowing Integer when
                            ' lRepeat is very large.
                            For i As Long = 1 To aPageCount Step lRepeat
                                lPageList.Add(CInt(i))
                            Next
                        Else
                            Dim lPageNo As Integer              'n
                            ' A single page number above the page count is silently skipped rather
                            ' than clamped. "0" and non-numbers throw.
                            If Integer.TryParse(lPart, lPageNo) AndAlso 0 < lPageNo Then
                                If lPageNo <= aPageCount Then
                                    lPageList.Add(lPageNo)
                                End If
                            Else
                                Throw New Exception(String.Format("ページの解析に失敗しました。ページ: {0}", aTargetPage))
                            End If
                        End If
                    End If
                End If
            End If
        Next

        Return lPageList
    End Function

    ''' <summary>
    ''' 領域定義識別スレッドを解析して TextRegion に変換する
    ''' </summary>
    ''' <param name="aItem">領域定義識別スレッド</param>
    ''' <param name="aPageKey">領域定義が紐づいているページ（ログ出力用）</param>
    ''' <param name="aItemKey">領域定義識別キー（ログ出力用）</param>
    ''' <returns>解析された領域</returns>
    Private Shared Function ParseRegion(ByVal aItem As DataClass, ByVal aPageKey As String, ByVal aItemKey As String) As BelvoRo.TextRecognition.TextRegion
        Dim lX As String = StringValue(aItem, "X")
        Dim lY As String = StringValue(aItem, "Y")
        Dim lWidth As String = StringValue(aItem, "Width")
        Dim lHeight As String = StringValue(aItem, "Height")
        Dim lBottomRightX As String = StringValue(aItem, "BottomRightX")
        Dim lBottomRightY As String = StringValue(aItem, "BottomRightY")

        ' X and Y are required, plus at least one complete pair: Width/Height or
        ' BottomRightX/BottomRightY.
        If lX Is Nothing OrElse lY Is Nothing OrElse
            ((lWidth Is Nothing OrElse lHeight Is Nothing) AndAlso (lBottomRightX Is Nothing OrElse lBottomRightY Is Nothing)) Then
            Throw New Exception(String.Format("領域指定の解析に失敗しました。X, Y, Width, Height または X, Y, BottomRightX, BottomRightY を指定してください。 ページ: {0} 項目名: {1}", aPageKey, aItemKey))
        End If

        Dim lLeft As Double = ParseNumber(lX, "X", aPageKey, aItemKey)
        Dim lTop As Double = ParseNumber(lY, "Y", aPageKey, aItemKey)
        Dim lRegionWidth As Double = 0
        Dim lRegionHeight As Double = 0

        If Not (lWidth Is Nothing OrElse lHeight Is Nothing) Then
            lRegionWidth = ParseNumber(lWidth, "Width", aPageKey, aItemKey)
            lRegionHeight = ParseNumber(lHeight, "Height", aPageKey, aItemKey)
        End If

        ' If both pairs are given, the bottom-right corner wins because it is applied last. For
        ' example, X 10 with BottomRightX 60 gives a width of 50.
        If Not (lBottomRightX Is Nothing OrElse lBottomRightY Is Nothing) Then
            lRegionWidth = ParseNumber(lBottomRightX, "BottomRightX", aPageKey, aItemKey) - lLeft
            lRegionHeight = ParseNumber(lBottomRightY, "BottomRightY", aPageKey, aItemKey) - lTop
        End If

        Return New BelvoRo.TextRecognition.TextRegion(aItemKey, lLeft, lTop, lRegionWidth, lRegionHeight)
    End Function

    ''' <summary>
    ''' 数値として解析できる文字列を Double に変換する。不正な場合はエラーをスローする
    ''' </summary>
    Private Shared Function ParseNumber(ByVal aText As String, ByVal aName As String, ByVal aPageKey As String, ByVal aItemKey As String) As Double
        Dim lOut As Double

        ' Parsing follows the current culture's number format.
        If Double.TryParse(aText, lOut) Then
            Return lOut
        Else
            Throw New Exception(String.Format("領域指定の解析に失敗しました。{0} は数値を指定してください。 ページ: {1} 項目名: {2}", aName, aPageKey, aItemKey))
        End If
    End Function

    ''' <summary>
    ''' 指定キーの文字列値を取り出す。存在しない、文字列でない場合は Nothing を返す
    ''' </summary>
    Private Shared Function StringValue(ByVal aItem As DataClass, ByVal aKey As String) As String
        ' A key that holds a thread instead of a value is treated as absent.
        If aItem.Exists(aKey) AndAlso aItem.DataType(aKey) = DataClass.eDataType.Data Then
            Return aItem.DataValue(aKey)
        Else
            Return Nothing
        End If
    End Function
End Class
