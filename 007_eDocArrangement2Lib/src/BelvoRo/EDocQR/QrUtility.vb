Imports System.Drawing
Imports System.Drawing.Imaging
Imports ZXing
Imports ZXing.QrCode.Internal

Namespace Global.BelvoRo

    ''' <summary>
    ''' QRコードの画像を作る（ZXing.Net の符号化による）
    ''' </summary>
    Public Class QrUtility

        ''' <summary>読み取り時の文字コード</summary>
        Public Enum TextEncoding
            Auto = 0
            SHIFT_JIS = 1
            UTF8 = 2
        End Enum

        Public Class QrUtilityAPI
            ''' <summary>誤り訂正レベル</summary>
            Public Enum QR_LEVEL
                L = 0
                M = 1
                Q = 2
                H = 3
            End Enum
        End Class

        ''' <param name="aLicenseKey">呼び出し側の設定値（符号化に使うライブラリは鍵を必要としない）</param>
        Public Sub New(aLicenseKey As String)
        End Sub

        ''' <summary>
        ''' テキストをQRコードにしてビットマップファイルに書く。文字は Shift_JIS で符号化する。
        ''' </summary>
        ''' <param name="aFileName">出力するBMPファイル</param>
        ''' <param name="aText">テキスト</param>
        ''' <param name="aCellSize">1モジュールのピクセル数（1未満は1）</param>
        ''' <param name="aLevel">誤り訂正レベル</param>
        ''' <param name="aVersion">型番（最小の型番）</param>
        ''' <param name="aAutoVersion">True ならテキストが入る型番まで大きくする</param>
        ''' <param name="aMargin">余白（モジュール数）</param>
        ''' <param name="aDpi">画像の解像度</param>
        Public Sub EncodeBitmap(aFileName As String, aText As String, aCellSize As Integer, aLevel As QrUtilityAPI.QR_LEVEL,
                                aVersion As Integer, aAutoVersion As Boolean, aMargin As Integer, aDpi As Integer)
            Dim hints As New Dictionary(Of EncodeHintType, Object) From {
                {EncodeHintType.CHARACTER_SET, "Shift_JIS"},
                {EncodeHintType.DISABLE_ECI, True},
                {EncodeHintType.MARGIN, aMargin},
                {EncodeHintType.ERROR_CORRECTION, {ErrorCorrectionLevel.L, ErrorCorrectionLevel.M, ErrorCorrectionLevel.Q, ErrorCorrectionLevel.H}(CInt(aLevel))}}
            If Not aAutoVersion Then hints(EncodeHintType.QR_VERSION) = aVersion
            Dim matrix As ZXing.Common.BitMatrix = New ZXing.QrCode.QRCodeWriter().encode(aText, BarcodeFormat.QR_CODE, 0, 0, hints)
            Dim cell As Integer = Math.Max(1, aCellSize)
            Using bmp As New Bitmap(matrix.Width * cell, matrix.Height * cell, PixelFormat.Format24bppRgb)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    For y As Integer = 0 To matrix.Height - 1
                        For x As Integer = 0 To matrix.Width - 1
                            If matrix(x, y) Then g.FillRectangle(Brushes.Black, x * cell, y * cell, cell, cell)
                        Next
                    Next
                End Using
                bmp.SetResolution(aDpi, aDpi)
                bmp.Save(aFileName, ImageFormat.Bmp)
                Global.eDocArrangement2Lib.AppConvertPdfClass.WriteResolution(aFileName, bmp)
            End Using
        End Sub

    End Class

End Namespace
