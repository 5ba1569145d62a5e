Imports System.Drawing
Imports ZXing
Imports ZXing.Common
Imports ZXing.QrCode.Internal

Namespace Global.BelvoRo.EDocQR

    ''' <summary>
    ''' 読み取り範囲（画像の幅・高さに対する 0～100 の百分率）
    ''' </summary>
    Public Class RegionPercent
        Public ReadOnly Property Left As Integer
        Public ReadOnly Property Top As Integer
        Public ReadOnly Property Right As Integer
        Public ReadOnly Property Bottom As Integer

        Public Sub New(aLeft As Integer, aTop As Integer, aRight As Integer, aBottom As Integer)
            Left = aLeft
            Top = aTop
            Right = aRight
            Bottom = aBottom
        End Sub
    End Class

    ''' <summary>
    ''' QRコード読み取りの設定。SpeedPriority / Standard / RecognitionPriority が既定値の組。
    ''' </summary>
    Public Class DecodeOptions
        ''' <summary>文字コードを固定する時の名前（SHIFT_JIS, UTF-8）。Nothing は自動判定。</summary>
        Public Property ForcedCharacterSet As String
        ''' <summary>処理時間の上限（ミリ秒）。0 は無制限。</summary>
        Public Property TimeBudgetMs As Integer
        ''' <summary>固定2値化のしきい値。0 は画像から自動で決める。</summary>
        Public Property BrightnessBorder As Byte
        ''' <summary>これより小さいモジュール（ピクセル）のシンボルは採用しない。</summary>
        Public Property MinimumModuleSize As Byte = 1
        ''' <summary>ファインダーパターンのモジュールがこれより小さい候補は捨てる。</summary>
        Public Property MinFinderModuleSize As Single = 2.5F
        ''' <summary>検出する最大数。0 は無制限。</summary>
        Public Property MaxSymbols As Integer
        ''' <summary>読み取り範囲。Nothing は画像全体。</summary>
        Public Property Region As RegionPercent
        ''' <summary>2値化の方法（順に試す）</summary>
        Friend Property Strategies As String() = {"Hybrid"}
        Friend Property TryHarder As Boolean

        Public Shared Function SpeedPriority() As DecodeOptions
            Return New DecodeOptions() With {.TimeBudgetMs = 3000, .Strategies = {"Hybrid"}, .TryHarder = True}
        End Function

        Public Shared Function Standard() As DecodeOptions
            Return New DecodeOptions() With {.TimeBudgetMs = 8000, .Strategies = {"Hybrid", "GlobalHistogram"}, .TryHarder = True}
        End Function

        Public Shared Function RecognitionPriority() As DecodeOptions
            Return New DecodeOptions() With {.TimeBudgetMs = 30000, .Strategies = {"Hybrid", "GlobalHistogram", "Inverted"}, .TryHarder = True, .MinFinderModuleSize = 1.5F}
        End Function
    End Class

    ''' <summary>シンボルの四隅（ピクセル）</summary>
    Public Class QrPosition
        Public Property TopLeft As Point
        Public Property TopRight As Point
        Public Property BottomRight As Point
        Public Property BottomLeft As Point
    End Class

    ''' <summary>連結（構造的連接）の情報</summary>
    Public Class QrConcatenation
        Public Property IsStructuredAppend As Boolean
        Public Property Count As Integer
        ''' <summary>0 始まりの順番</summary>
        Public Property Sequence As Integer
        Public Property Parity As Byte
    End Class

    ''' <summary>読み取った1つのQRコード</summary>
    Public Class QrSymbol
        Public Property Text As String
        Public Property Version As Integer
        Public Property Level As QrUtility.QrUtilityAPI.QR_LEVEL
        Public Property Position As QrPosition
        Public Property Concatenation As QrConcatenation
        Public Property MaskPattern As Integer
        Public Property CharacterSet As String
        Public Property ErrorsCorrected As Integer
        Public Property DetectorStrategy As String
    End Class

    ''' <summary>ファインダーパターンは見つかったが読み取れなかった範囲（ピクセル）</summary>
    Public Class SuspectedRegion
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Center As Point
        Public Property FinderCount As Integer
        ''' <summary>3つのファインダーパターンの大きさの揃い具合（0～1）</summary>
        Public Property Confidence As Double
    End Class

    Public Class DecodeResult
        Public Property Symbols As New List(Of QrSymbol)
        Public Property SuspectedRegions As New List(Of SuspectedRegion)
        Public Property ElapsedMilliseconds As Long
        Public Property TimedOut As Boolean
    End Class

    ''' <summary>
    ''' 画像から複数のQRコードを読み取る（ZXing.Net の検出器と復号器による）
    ''' </summary>
    Public Class QrDecoder

        Public Function Decode(aBitmap As Bitmap, aOptions As DecodeOptions) As DecodeResult
            Dim result As New DecodeResult()
            Dim sw As Stopwatch = Stopwatch.StartNew()
            Dim offset As New Point(0, 0)
            Dim image As Bitmap = aBitmap
            If aOptions.Region IsNot Nothing Then
                Dim r As RegionPercent = aOptions.Region
                Dim rect As New Rectangle(aBitmap.Width * r.Left \ 100, aBitmap.Height * r.Top \ 100,
                                          Math.Max(1, aBitmap.Width * (r.Right - r.Left) \ 100), Math.Max(1, aBitmap.Height * (r.Bottom - r.Top) \ 100))
                image = aBitmap.Clone(rect, aBitmap.PixelFormat)
                offset = rect.Location
            End If
            Try
                Dim source As LuminanceSource = New BitmapLuminanceSource(image)
                Dim hints As New Dictionary(Of DecodeHintType, Object)
                If aOptions.TryHarder Then hints(DecodeHintType.TRY_HARDER) = True
                If Not String.IsNullOrEmpty(aOptions.ForcedCharacterSet) Then hints(DecodeHintType.CHARACTER_SET) = aOptions.ForcedCharacterSet
                Dim strategies As New List(Of String)(aOptions.Strategies)
                If aOptions.BrightnessBorder > 0 Then strategies.Insert(0, "FixedThreshold")
                Dim failed As New List(Of SuspectedRegion)
                For Each strategy As String In strategies
                    If aOptions.TimeBudgetMs > 0 AndAlso sw.ElapsedMilliseconds > aOptions.TimeBudgetMs Then
                        result.TimedOut = True
                        Exit For
                    End If
                    Dim detections As DetectorResult() = Nothing
                    Try
                        detections = New ZXing.Multi.QrCode.Internal.MultiDetector(Binarize(source, strategy, aOptions.BrightnessBorder)).detectMulti(hints)
                    Catch ex As ReaderException
                    End Try
                    If detections Is Nothing Then Continue For
                    For Each detection As DetectorResult In detections
                        If aOptions.MaxSymbols > 0 AndAlso result.Symbols.Count >= aOptions.MaxSymbols Then Exit For
                        If detection Is Nothing OrElse detection.Points.Length < 3 Then Continue For
                        Dim moduleSize As Single = FinderModuleSize(detection)
                        If moduleSize < aOptions.MinFinderModuleSize Then Continue For
                        Dim symbol As QrSymbol = DecodeSymbol(detection, hints, strategy, offset, aOptions.ForcedCharacterSet)
                        If symbol Is Nothing OrElse moduleSize < aOptions.MinimumModuleSize Then
                            failed.Add(ToRegion(detection, offset))
                        ElseIf Not result.Symbols.Any(Function(s) s.Text = symbol.Text AndAlso Near(s.Position, symbol.Position, moduleSize * 7)) Then
                            result.Symbols.Add(symbol)
                        End If
                    Next
                Next
                For Each region As SuspectedRegion In failed
                    If Not result.Symbols.Any(Function(s) Near(s.Position, region.Center, region.Width)) AndAlso
                       Not result.SuspectedRegions.Any(Function(s) Math.Abs(s.Center.X - region.Center.X) < region.Width \ 2 AndAlso Math.Abs(s.Center.Y - region.Center.Y) < region.Height \ 2) Then
                        result.SuspectedRegions.Add(region)
                    End If
                Next
            Finally
                If image IsNot aBitmap Then image.Dispose()
            End Try
            result.ElapsedMilliseconds = sw.ElapsedMilliseconds
            Return result
        End Function

        Private Shared Function Binarize(source As LuminanceSource, strategy As String, border As Byte) As BitMatrix
            Select Case strategy
                Case "FixedThreshold"
                    Dim matrix As New BitMatrix(source.Width, source.Height)
                    Dim pixels As Byte() = source.Matrix
                    For y As Integer = 0 To source.Height - 1
                        For x As Integer = 0 To source.Width - 1
                            If pixels(y * source.Width + x) < border Then matrix(x, y) = True
                        Next
                    Next
                    Return matrix
                Case "GlobalHistogram"
                    Return New GlobalHistogramBinarizer(source).BlackMatrix
                Case "Inverted"
                    Return New HybridBinarizer(New InvertedLuminanceSource(source)).BlackMatrix
                Case Else
                    Return New HybridBinarizer(source).BlackMatrix
            End Select
        End Function

        Private Shared Function FinderModuleSize(detection As DetectorResult) As Single
            Dim sizes = detection.Points.Take(3).OfType(Of FinderPattern)().Select(Function(p) p.EstimatedModuleSize).ToList()
            Return If(sizes.Count = 0, 0F, sizes.Average())
        End Function

        Private Shared Function DecodeSymbol(detection As DetectorResult, hints As Dictionary(Of DecodeHintType, Object), strategy As String, offset As Point, forcedCharacterSet As String) As QrSymbol
            ' 復号で行列のマスクが外されるので、形式情報は先に読む
            Dim maskPattern As Integer = ReadMaskPattern(detection.Bits)
            Dim decoded As DecoderResult = Nothing
            Try
                decoded = New Decoder().decode(detection.Bits, hints)
            Catch ex As ReaderException
            End Try
            If decoded Is Nothing OrElse decoded.Text Is Nothing Then Return Nothing

            Dim dimension As Integer = detection.Bits.Height
            Dim bytes As New List(Of Byte)
            If decoded.ByteSegments IsNot Nothing Then
                For Each segment As Byte() In decoded.ByteSegments
                    bytes.AddRange(segment)
                Next
            End If
            Dim charset As String = forcedCharacterSet
            If String.IsNullOrEmpty(charset) Then
                charset = If(bytes.Count = 0, "", StringUtils.guessEncoding(bytes.ToArray(), hints))
            End If
            Dim level As QrUtility.QrUtilityAPI.QR_LEVEL
            [Enum].TryParse(decoded.ECLevel, level)
            Dim concatenation As New QrConcatenation()
            If decoded.StructuredAppend Then
                concatenation.IsStructuredAppend = True
                concatenation.Sequence = decoded.StructuredAppendSequenceNumber >> 4
                concatenation.Count = (decoded.StructuredAppendSequenceNumber And &HF) + 1
                concatenation.Parity = CByte(decoded.StructuredAppendParity And &HFF)
            End If
            Return New QrSymbol() With {
                .Text = decoded.Text,
                .Version = (dimension - 17) \ 4,
                .Level = level,
                .Position = Corners(detection, offset),
                .Concatenation = concatenation,
                .MaskPattern = maskPattern,
                .CharacterSet = charset,
                .ErrorsCorrected = decoded.ErrorsCorrected,
                .DetectorStrategy = strategy}
        End Function

        ''' <summary>
        ''' ファインダーパターンの中心（左下・左上・右上）から四隅を求める。中心はシンボルの角から3.5モジュール内側にある。
        ''' </summary>
        Private Shared Function Corners(detection As DetectorResult, offset As Point) As QrPosition
            Dim bl As ResultPoint = detection.Points(0)
            Dim tl As ResultPoint = detection.Points(1)
            Dim tr As ResultPoint = detection.Points(2)
            Dim n As Single = Math.Max(1, detection.Bits.Width - 7)
            Dim ux As New PointF((tr.X - tl.X) / n, (tr.Y - tl.Y) / n)
            Dim uy As New PointF((bl.X - tl.X) / n, (bl.Y - tl.Y) / n)
            Dim corner = Function(x As Single, y As Single, a As Single, b As Single) New Point(CInt(Math.Round(x + a * ux.X + b * uy.X)) + offset.X, CInt(Math.Round(y + a * ux.Y + b * uy.Y)) + offset.Y)
            Return New QrPosition() With {
                .TopLeft = corner(tl.X, tl.Y, -3.5F, -3.5F),
                .TopRight = corner(tr.X, tr.Y, 3.5F, -3.5F),
                .BottomLeft = corner(bl.X, bl.Y, -3.5F, 3.5F),
                .BottomRight = corner(tr.X + bl.X - tl.X, tr.Y + bl.Y - tl.Y, 3.5F, 3.5F)}
        End Function

        Private Shared Function ToRegion(detection As DetectorResult, offset As Point) As SuspectedRegion
            Dim p As QrPosition = Corners(detection, offset)
            Dim xs = {p.TopLeft.X, p.TopRight.X, p.BottomLeft.X, p.BottomRight.X}
            Dim ys = {p.TopLeft.Y, p.TopRight.Y, p.BottomLeft.Y, p.BottomRight.Y}
            Dim sizes = detection.Points.Take(3).OfType(Of FinderPattern)().Select(Function(f) f.EstimatedModuleSize).ToList()
            Return New SuspectedRegion() With {
                .Left = xs.Min(), .Top = ys.Min(), .Width = xs.Max() - xs.Min(), .Height = ys.Max() - ys.Min(),
                .Center = New Point((xs.Min() + xs.Max()) \ 2, (ys.Min() + ys.Max()) \ 2),
                .FinderCount = sizes.Count,
                .Confidence = If(sizes.Count = 0 OrElse sizes.Max() = 0, 0, Math.Round(sizes.Min() / sizes.Max(), 2))}
        End Function

        Private Shared Function Near(p As QrPosition, center As Point, distance As Double) As Boolean
            Dim cx As Double = (p.TopLeft.X + p.TopRight.X + p.BottomLeft.X + p.BottomRight.X) / 4
            Dim cy As Double = (p.TopLeft.Y + p.TopRight.Y + p.BottomLeft.Y + p.BottomRight.Y) / 4
            Return Math.Abs(cx - center.X) <= distance AndAlso Math.Abs(cy - center.Y) <= distance
        End Function

        Private Shared Function Near(a As QrPosition, b As QrPosition, distance As Double) As Boolean
            Return Near(a, New Point((b.TopLeft.X + b.BottomRight.X) \ 2, (b.TopLeft.Y + b.BottomRight.Y) \ 2), distance)
        End Function

        ''' <summary>
        ''' 形式情報（左上ファインダー周りの15ビット）からマスクパターン番号を読む。読めなければ -1。
        ''' </summary>
        Private Shared Function ReadMaskPattern(bits As BitMatrix) As Integer
            Dim read As Integer = 0
            Dim copy = Sub(x As Integer, y As Integer) read = (read << 1) Or If(bits(x, y), 1, 0)
            For i As Integer = 0 To 5 : copy(i, 8) : Next
            copy(7, 8) : copy(8, 8) : copy(8, 7)
            For j As Integer = 5 To 0 Step -1 : copy(8, j) : Next
            Dim best As Integer = -1
            Dim bestDistance As Integer = 4
            For data As Integer = 0 To 31
                Dim v As Integer = data << 10
                For i As Integer = 14 To 10 Step -1
                    If (v And (1 << i)) <> 0 Then v = v Xor (&H537 << (i - 10))
                Next
                Dim code As Integer = ((data << 10) Or v) Xor &H5412
                Dim distance As Integer = 0
                Dim diff As Integer = code Xor read
                While diff <> 0
                    distance += diff And 1
                    diff >>= 1
                End While
                If distance < bestDistance Then
                    bestDistance = distance
                    best = data And 7
                End If
            Next
            Return best
        End Function

    End Class

End Namespace
