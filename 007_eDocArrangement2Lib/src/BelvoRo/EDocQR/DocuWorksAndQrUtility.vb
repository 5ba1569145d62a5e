Imports eDocArrangement2Lib
Imports System.Drawing
Imports BelvoRo.EDocQR

Namespace Global.BelvoRo

    ''' <summary>
    ''' DocuWorks文書のページを画像にしてQRコードを読み取る（QrDecoder による）
    ''' </summary>
    Public Class DocuWorksAndQrUtility

        ''' <summary>読み取った1つのQRコード。座標はページ左上からのミリメートル。</summary>
        Public Class DecodeData
            Public Property Dpi As Integer
            Public Property Data As String
            Public Property Version As Integer
            Public Property Level As QrUtility.QrUtilityAPI.QR_LEVEL
            Public Property LeftTopX As Double
            Public Property LeftTopY As Double
            Public Property RightTopX As Double
            Public Property RightTopY As Double
            Public Property RightBottomX As Double
            Public Property RightBottomY As Double
            Public Property LeftBottomX As Double
            Public Property LeftBottomY As Double
            ''' <summary>上辺の傾き（0～359度）</summary>
            Public Property Degree As Double
            ''' <summary>ページを正立させる回転角（0, 90, 180, 270）</summary>
            Public Property DegreeForRotatePage As Integer
            Public Property TotalNumber As Integer
            ''' <summary>1 始まりの連結番号</summary>
            Public Property SequenceNumber As Integer
            Public Property CheckDigit As Byte
        End Class

        ''' <summary>
        ''' 解像度を順に試し、QRコードが見つかった最初の解像度の結果を返す。
        ''' </summary>
        ''' <param name="aPage">ページ</param>
        ''' <param name="aDpis">画像化の解像度の候補</param>
        ''' <param name="aColor">画像化の色（ページの色）</param>
        ''' <param name="aStartX">範囲 X 開始（%）</param>
        ''' <param name="aEndX">範囲 X 終了（%）</param>
        ''' <param name="aStartY">範囲 Y 開始（%）</param>
        ''' <param name="aEndY">範囲 Y 終了（%）</param>
        ''' <param name="aMaxDetection">最大検出数（0 は無制限）</param>
        ''' <param name="aCharSet">文字コード</param>
        Public Shared Function Decode(aPage As DocuWorksPage, aDpis As Integer(), aColor As DocuWorksAPI.XDW_PC,
                                      aStartX As Integer, aEndX As Integer, aStartY As Integer, aEndY As Integer,
                                      aMaxDetection As Integer, aCharSet As QrUtility.TextEncoding) As DecodeData()
            For Each dpi As Integer In aDpis
                Dim options As DecodeOptions = DecodeOptions.Standard()
                options.MaxSymbols = Math.Max(0, aMaxDetection \ 3)
                options.ForcedCharacterSet = If(aCharSet = QrUtility.TextEncoding.SHIFT_JIS, "SHIFT_JIS", If(aCharSet = QrUtility.TextEncoding.UTF8, "UTF-8", Nothing))
                If aStartX <> 0 OrElse aStartY <> 0 OrElse aEndX <> 100 OrElse aEndY <> 100 Then
                    options.Region = New RegionPercent(aStartX, aStartY, aEndX, aEndY)
                End If
                Dim imageOption As New DocuWorksAPI.XDW_IMAGE_OPTION()
                imageOption.Dpi.Value = dpi
                imageOption.Color.Value = aColor
                Dim result As DecodeResult
                Using bmp As Bitmap = aPage.ConvertToBitmap(imageOption)
                    result = New QrDecoder().Decode(bmp, options)
                End Using
                If result.Symbols.Count > 0 Then
                    Return result.Symbols.Select(Function(s) ToDecodeData(s, dpi)).ToArray()
                End If
            Next
            Return New DecodeData() {}
        End Function

        Private Shared Function ToDecodeData(s As QrSymbol, dpi As Integer) As DecodeData
            Dim mm = Function(pixel As Integer) DecodeQrUserDataWriterClass.ConvertPixelToMm(pixel, dpi)
            Dim d As New DecodeData() With {
                .Dpi = dpi, .Data = s.Text, .Version = s.Version, .Level = s.Level,
                .LeftTopX = mm(s.Position.TopLeft.X), .LeftTopY = mm(s.Position.TopLeft.Y),
                .RightTopX = mm(s.Position.TopRight.X), .RightTopY = mm(s.Position.TopRight.Y),
                .RightBottomX = mm(s.Position.BottomRight.X), .RightBottomY = mm(s.Position.BottomRight.Y),
                .LeftBottomX = mm(s.Position.BottomLeft.X), .LeftBottomY = mm(s.Position.BottomLeft.Y)}
            d.Degree = DecodeQrUserDataWriterClass.CalculateDegree(d.LeftTopX, d.LeftTopY, d.RightTopX, d.RightTopY)
            d.DegreeForRotatePage = DecodeQrUserDataWriterClass.CalculateDegreeForRotatePage(d.Degree)
            If s.Concatenation.IsStructuredAppend Then
                d.TotalNumber = s.Concatenation.Count
                d.SequenceNumber = s.Concatenation.Sequence + 1
                d.CheckDigit = s.Concatenation.Parity
            End If
            Return d
        End Function

    End Class

End Namespace
