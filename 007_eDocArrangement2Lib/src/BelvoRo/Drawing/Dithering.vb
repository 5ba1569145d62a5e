Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace Global.BelvoRo.Drawing.Dithering

    ''' <summary>
    ''' Floyd-Steinberg の誤差拡散による減色
    ''' </summary>
    Public Class FloydSteinbergDithering

        ''' <summary>
        ''' 画像を減色した新しい画像を返す。色数が2以下なら白黒（1bpp）、それ以外はRGB 3-3-2 の256色パレット（8bpp）。
        ''' 解像度は元画像と同じ。
        ''' </summary>
        ''' <param name="source">元画像</param>
        ''' <param name="colors">色数（2 または 256）</param>
        ''' <param name="diffuse">False なら誤差を拡散せず、しきい値で切るだけ</param>
        Public Shared Function Dither(source As Bitmap, colors As Integer, Optional diffuse As Boolean = True) As Bitmap
            Dim w As Integer = source.Width
            Dim h As Integer = source.Height
            Dim mono As Boolean = colors <= 2
            ' 作業用の誤差付き色（R,G,B）
            Dim work(w * h * 3 - 1) As Single
            Using src As New Bitmap(w, h, PixelFormat.Format32bppArgb)
                Using g As Graphics = Graphics.FromImage(src)
                    g.DrawImage(source, 0, 0, w, h)
                End Using
                Dim data As BitmapData = src.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
                Dim raw(data.Stride * h - 1) As Byte
                Marshal.Copy(data.Scan0, raw, 0, raw.Length)
                src.UnlockBits(data)
                For y As Integer = 0 To h - 1
                    For x As Integer = 0 To w - 1
                        Dim o As Integer = y * data.Stride + x * 4
                        Dim i As Integer = (y * w + x) * 3
                        If mono Then
                            Dim l As Single = 0.299F * raw(o + 2) + 0.587F * raw(o + 1) + 0.114F * raw(o)
                            work(i) = l : work(i + 1) = l : work(i + 2) = l
                        Else
                            work(i) = raw(o + 2) : work(i + 1) = raw(o + 1) : work(i + 2) = raw(o)
                        End If
                    Next
                Next
            End Using

            Dim result As New Bitmap(w, h, If(mono, PixelFormat.Format1bppIndexed, PixelFormat.Format8bppIndexed))
            Dim palette As ColorPalette = result.Palette
            If mono Then
                palette.Entries(0) = Color.Black
                palette.Entries(1) = Color.White
            Else
                For n As Integer = 0 To 255
                    palette.Entries(n) = Color.FromArgb(((n >> 5) And 7) * 255 \ 7, ((n >> 2) And 7) * 255 \ 7, (n And 3) * 255 \ 3)
                Next
            End If
            result.Palette = palette

            Dim outData As BitmapData = result.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.WriteOnly, result.PixelFormat)
            Dim outRaw(outData.Stride * h - 1) As Byte
            For y As Integer = 0 To h - 1
                For x As Integer = 0 To w - 1
                    Dim i As Integer = (y * w + x) * 3
                    Dim index As Integer
                    Dim q(2) As Single
                    If mono Then
                        index = If(work(i) >= 128, 1, 0)
                        q(0) = index * 255 : q(1) = q(0) : q(2) = q(0)
                        If index = 1 Then outRaw(y * outData.Stride + (x >> 3)) = outRaw(y * outData.Stride + (x >> 3)) Or CByte(&H80 >> (x And 7))
                    Else
                        Dim r As Integer = Clamp(CInt(Math.Round(work(i) * 7 / 255)), 7)
                        Dim gg As Integer = Clamp(CInt(Math.Round(work(i + 1) * 7 / 255)), 7)
                        Dim b As Integer = Clamp(CInt(Math.Round(work(i + 2) * 3 / 255)), 3)
                        index = (r << 5) Or (gg << 2) Or b
                        q(0) = r * 255 \ 7 : q(1) = gg * 255 \ 7 : q(2) = b * 255 \ 3
                        outRaw(y * outData.Stride + x) = CByte(index)
                    End If
                    For c As Integer = 0 To 2
                        Dim e As Single = If(diffuse, work(i + c) - q(c), 0)
                        Spread(work, w, h, x + 1, y, c, e * 7 / 16)
                        Spread(work, w, h, x - 1, y + 1, c, e * 3 / 16)
                        Spread(work, w, h, x, y + 1, c, e * 5 / 16)
                        Spread(work, w, h, x + 1, y + 1, c, e * 1 / 16)
                    Next
                Next
            Next
            Marshal.Copy(outRaw, 0, outData.Scan0, outRaw.Length)
            result.UnlockBits(outData)
            If source.HorizontalResolution > 0 AndAlso source.VerticalResolution > 0 Then result.SetResolution(source.HorizontalResolution, source.VerticalResolution)
            Return result
        End Function

        Private Shared Sub Spread(work As Single(), w As Integer, h As Integer, x As Integer, y As Integer, c As Integer, e As Single)
            If x >= 0 AndAlso x < w AndAlso y < h Then
                work((y * w + x) * 3 + c) += e
            End If
        End Sub

        Private Shared Function Clamp(v As Integer, max As Integer) As Integer
            Return Math.Max(0, Math.Min(max, v))
        End Function

    End Class

End Namespace
