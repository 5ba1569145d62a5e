/*
 * Provides a packed 8-bit BGR image type and the pixel operations an OCR pipeline needs: load,
 * clone, polygon fill, crop, white padding, rotation, two resize methods and a perspective warp.
 * Load decodes a file through System.Drawing and composites it on white. Every operation except
 * FillQuad builds and returns a new BgrImage, but Resize returns the same instance when the size
 * does not change. Resize is bilinear with float row buffers, ResizePilBicubic is a two-pass
 * fixed-point bicubic, and Warp maps each output pixel back through an inverse matrix. Pt carries
 * the vertex coordinates used by FillQuad.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;

namespace BelvoRo.Ocr
{
    /// <summary>BGR 8bit の最小画像。並びは [h, w, 3] と同じ。</summary>
    internal sealed class BgrImage
    {
        public readonly int Width;
        public readonly int Height;
        /// <summary>
        /// Pixel (x, y) channel c is at (y * Width + x) * 3 + c, with channel 0 blue. Rows are
        /// packed with no padding.
        /// </summary>
        public readonly byte[] Data;

        public BgrImage(int aWidth, int aHeight)
        {
            Width = aWidth;
            Height = aHeight;
            // The product is taken in long, so the arithmetic does not overflow int before the
            // allocation.
            Data = new byte[(long)aWidth * aHeight * 3];
        }

        public static BgrImage Load(string aPath)
        {
            using (Bitmap lBmp = new Bitmap(aPath))
            {
                int lW = lBmp.Width, lH = lBmp.Height;
                BgrImage lImg = new BgrImage(lW, lH);
                // GDI+ stores Format24bppRgb as B, G, R in memory, which matches Data's channel
                // order.
                using (Bitmap lDst = new Bitmap(lW, lH, PixelFormat.Format24bppRgb))
                {
                    // 透過 PNG のアルファは白で合成する
                    using (Graphics lG = Graphics.FromImage(lDst))
                    {
                        lG.Clear(Color.White);
                        // Giving both rectangles in pixels maps source pixels one-to-one, whatever
                        // resolution metadata the file carries.
                        lG.DrawImage(lBmp, new Rectangle(0, 0, lW, lH), 0, 0, lW, lH, GraphicsUnit.Pixel);
                    }
                    BitmapData lData = lDst.LockBits(new Rectangle(0, 0, lW, lH), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb);
                    try
                    {
                        // Rows are copied one at a time because Stride is padded to a multiple of
                        // 4. For example, width 5 has 15 data bytes per row but a stride of 16.
                        int lRow = lW * 3;
                        for (int y = 0; y < lH; y++)
                        {
                            Marshal.Copy(IntPtr.Add(lData.Scan0, y * lData.Stride), lImg.Data, y * lRow, lRow);
                        }
                    }
                    finally
                    {
                        lDst.UnlockBits(lData);
                    }
                }
                return lImg;
            }
        }

        public BgrImage Clone()
        {
            BgrImage lImg = new BgrImage(Width, Height);
            // A deep copy: the new image shares no buffer with this one.
            Buffer.BlockCopy(Data, 0, lImg.Data, 0, Data.Length);
            return lImg;
        }

        /// <summary>
        /// 四角形の内側（辺上を含む）の画素を値で塗る。
        /// </summary>
        public void FillQuad(Pt[] aQuad, byte aValue)
        {
            double lMinY = double.MaxValue, lMaxY = double.MinValue;
            foreach (Pt lP in aQuad)
            {
                lMinY = Math.Min(lMinY, lP.Y);
                lMaxY = Math.Max(lMaxY, lP.Y);
            }
            // Scanline fill: only integer rows between the lowest and highest vertex are visited,
            // clipped to the image.
            int lYs = Math.Max(0, (int)Math.Ceiling(lMinY));
            int lYe = Math.Min(Height - 1, (int)Math.Floor(lMaxY));
            for (int y = lYs; y <= lYe; y++)
            {
                double lMinX = double.MaxValue, lMaxX = double.MinValue;
                int n = aQuad.Length;
                for (int i = 0; i < n; i++)
                {
                    Pt lA = aQuad[i], lB = aQuad[(i + 1) % n];
                    // Edges whose vertical range does not include y are skipped; both endpoints
                    // count as included.
                    if (y < Math.Min(lA.Y, lB.Y) || y > Math.Max(lA.Y, lB.Y)) continue;
                    // A horizontal edge lying on this row adds both endpoints and avoids a
                    // division by zero.
                    if (lA.Y == lB.Y)
                    {
                        lMinX = Math.Min(lMinX, Math.Min(lA.X, lB.X));
                        lMaxX = Math.Max(lMaxX, Math.Max(lA.X, lB.X));
                    }
                    else
                    {
                        // The x where the edge crosses row y, by linear interpolation along the
                        // edge.
                        double lX = lA.X + (lB.X - lA.X) * (y - lA.Y) / (lB.Y - lA.Y);
                        lMinX = Math.Min(lMinX, lX);
                        lMaxX = Math.Max(lMaxX, lX);
                    }
                }
                // No edge crossed this row, so nothing is painted.
                if (lMinX > lMaxX) continue;
                // Fills the integer columns between the outermost crossings. Example: crossings at
                // 0.5 and 3.2 fill x = 1..3.
                int lXs = Math.Max(0, (int)Math.Ceiling(lMinX));
                int lXe = Math.Min(Width - 1, (int)Math.Floor(lMaxX));
                for (int x = lXs; x <= lXe; x++)
                {
                    int lIdx = (y * Width + x) * 3;
                    // All three channels get the same value, so the fill is gray.
                    Data[lIdx] = aValue;
                    Data[lIdx + 1] = aValue;
                    Data[lIdx + 2] = aValue;
                }
            }
        }

        /// <summary>[y:y+h, x:x+w] と同じ切り出し（範囲はあらかじめ収めてあること）。</summary>
        public BgrImage Crop(int aX, int aY, int aW, int aH)
        {
            BgrImage lDst = new BgrImage(aW, aH);
            int lRow = aW * 3;
            for (int y = 0; y < aH; y++)
            {
                // Each row is one block copy; there is no bounds check, so out-of-range arguments
                // fail or read the wrong rows.
                Buffer.BlockCopy(Data, ((aY + y) * Width + aX) * 3, lDst.Data, y * lRow, lRow);
            }
            return lDst;
        }

        /// <summary>
        /// 双線形リサイズ（cv2 INTER_LINEAR 相当）。
        /// 座標対応は cv2 と同じ (dst+0.5)*scale-0.5。値は四捨五入して 0..255 に収める。
        /// 同じ大きさなら自身を返す。
        /// </summary>
        public BgrImage Resize(int aW, int aH)
        {
            // Because the same instance comes back, changing the result (for example with
            // FillQuad) also changes the source.
            if (aW == Width && aH == Height) return this;
            BgrImage lDst = new BgrImage(aW, aH);
            int[] lX0, lX1;
            float[] lFx;
            Coefs(Width, aW, out lX0, out lX1, out lFx);
            int[] lY0, lY1;
            float[] lFy;
            Coefs(Height, aH, out lY0, out lY1, out lFy);

            int lSrcRow = Width * 3;
            int lDstRow = aW * 3;
            float[] lRowA = new float[lDstRow];
            float[] lRowB = new float[lDstRow];
            // lCachedY is the source row held in lRowA and lNextY the row held in lRowB; -1 means
            // nothing is cached yet.
            int lCachedY = -1, lNextY = -1;

            for (int yd = 0; yd < aH; yd++)
            {
                int sy0 = lY0[yd], sy1 = lY1[yd];
                // This step must run before lRowB is refilled below, so the copy still sees the
                // previous lower row.
                if (sy0 != lCachedY)
                {
                    // 直前の下側の行と同じなら再計算しない
                    if (sy0 == lNextY)
                    {
                        Array.Copy(lRowB, lRowA, lDstRow);
                    }
                    else
                    {
                        HLine(sy0 * lSrcRow, lX0, lX1, lFx, lRowA);
                    }
                    lCachedY = sy0;
                }
                // When sy0 equals sy1 at the bottom edge, lRowB is still computed separately and
                // matches lRowA.
                if (sy1 != lNextY)
                {
                    HLine(sy1 * lSrcRow, lX0, lX1, lFx, lRowB);
                    lNextY = sy1;
                }
                float lFY = lFy[yd];
                float lCY = 1.0f - lFY;
                int lDstIdx = yd * lDstRow;
                for (int x = 0; x < lDstRow; x++)
                {
                    float lV = lRowA[x] * lCY + lRowB[x] * lFY;
                    // Blends the two rows, rounds half up and clamps to 0..255.
                    lDst.Data[lDstIdx + x] = (byte)(lV <= 0f ? 0 : (lV >= 255f ? 255 : (int)(lV + 0.5f)));
                }
            }
            return lDst;
        }

        private void HLine(int aOff, int[] x0, int[] x1, float[] fx, float[] aOut)
        {
            // Interpolates one source row horizontally into a float buffer, with three floats per
            // destination pixel.
            for (int xd = 0; xd < x0.Length; xd++)
            {
                int i0 = aOff + x0[xd] * 3;
                int i1 = aOff + x1[xd] * 3;
                float lF = fx[xd];
                float lCf = 1.0f - lF;
                int lIdx = xd * 3;
                aOut[lIdx] = Data[i0] * lCf + Data[i1] * lF;
                aOut[lIdx + 1] = Data[i0 + 1] * lCf + Data[i1 + 1] * lF;
                aOut[lIdx + 2] = Data[i0 + 2] * lCf + Data[i1 + 2] * lF;
            }
        }

        // 双線形補間の近傍2点と重み。画像の外に出る位置は端の画素で止める。
        private static void Coefs(int aSrc, int aDst, out int[] a0, out int[] a1, out float[] af)
        {
            // Example: 4 → 2 gives scale 2, so d=0 maps to 0.5 (rows 0 and 1, weight 0.5) and d=1
            // maps to 2.5 (rows 2 and 3). For 2 → 4 (scale 0.5), d=0 maps to -0.25 and is clamped
            // to pixel 0 with weight 0.
            double lScale = (double)aSrc / aDst;
            a0 = new int[aDst];
            a1 = new int[aDst];
            af = new float[aDst];
            for (int d = 0; d < aDst; d++)
            {
                double lX = (d + 0.5) * lScale - 0.5;
                int lI0 = (int)Math.Floor(lX);
                lX -= lI0;
                if (lI0 < 0) { lX = 0.0; lI0 = 0; }
                // Positions at or past the last pixel use only that pixel. For 2 → 4, d=3 maps to
                // 1.25 and becomes index 1 with weight 0.
                if (lI0 >= aSrc - 1) { lX = 0.0; lI0 = aSrc - 1; }
                a0[d] = lI0;
                a1[d] = Math.Min(lI0 + 1, aSrc - 1);
                af[d] = (float)lX;
            }
        }

        /// <summary>各辺に aPad px の白い余白を付けた画像を返す（cv2.copyMakeBorder の定数白と同じ）。</summary>
        public BgrImage PadWhite(int aPad)
        {
            BgrImage lPad = new BgrImage(Width + aPad * 2, Height + aPad * 2);
            // The whole buffer starts white; the copy below overwrites only the interior.
            for (int i = 0; i < lPad.Data.Length; i++) lPad.Data[i] = 255;
            int lRow = Width * 3;
            for (int y = 0; y < Height; y++)
            {
                // Each source row lands aPad rows down and aPad pixels in. Example: width 10 with
                // pad 30 gives a 70-pixel-wide image.
                Buffer.BlockCopy(Data, y * lRow, lPad.Data, ((y + aPad) * lPad.Width + aPad) * 3, lRow);
            }
            return lPad;
        }

        /// <summary>
        /// Pillow と同じバイキュービックリサイズ。
        /// 横→縦の 2 パス、係数は 2^22 固定小数点、結果は 0..255 に収める。
        /// 同じ大きさならクローンを返す。
        /// </summary>
        public BgrImage ResizePilBicubic(int aW, int aH)
        {
            BgrImage lSrc = this;
            // Width is resampled first over every row, then height on that intermediate image; a
            // dimension that does not change skips its pass.
            if (aW != Width)
            {
                int lKsize;
                int[] lBounds, lKk;
                PilCoeffs(Width, aW, out lKsize, out lBounds, out lKk);
                BgrImage lDst = new BgrImage(aW, Height);
                for (int y = 0; y < Height; y++)
                {
                    int lSrcRow = y * Width * 3;
                    int lDstRow = y * aW * 3;
                    for (int x = 0; x < aW; x++)
                    {
                        int lXmin = lBounds[x * 2];
                        int lN = lBounds[x * 2 + 1];
                        int lKkOff = x * lKsize;
                        for (int c = 0; c < 3; c++)
                        {
                            // Starting from half of 2^22 makes the shift in Clip8 round to nearest
                            // instead of truncating.
                            long lSum = 1L << (PilBits - 1);
                            for (int i = 0; i < lN; i++) lSum += (long)lSrc.Data[lSrcRow + (lXmin + i) * 3 + c] * lKk[lKkOff + i];
                            lDst.Data[lDstRow + x * 3 + c] = Clip8(lSum);
                        }
                    }
                }
                lSrc = lDst;
            }
            if (aH != Height)
            {
                int lKsize;
                int[] lBounds, lKk;
                PilCoeffs(Height, aH, out lKsize, out lBounds, out lKk);
                BgrImage lDst = new BgrImage(lSrc.Width, aH);
                int lRowBytes = lSrc.Width * 3;
                for (int yy = 0; yy < aH; yy++)
                {
                    int lYmin = lBounds[yy * 2];
                    int lN = lBounds[yy * 2 + 1];
                    int lKkOff = yy * lKsize;
                    for (int xx = 0; xx < lRowBytes; xx++)
                    {
                        long lSum = 1L << (PilBits - 1);
                        for (int i = 0; i < lN; i++) lSum += (long)lSrc.Data[(lYmin + i) * lRowBytes + xx] * lKk[lKkOff + i];
                        lDst.Data[yy * lRowBytes + xx] = Clip8(lSum);
                    }
                }
                lSrc = lDst;
            }
            // Unlike Resize, this always returns a separate image, even when the size is
            // unchanged.
            return lSrc != this ? lSrc : Clone();
        }

        private const int PilBits = 22;

        private static byte Clip8(long aSum)
        {
            // Clamping is needed because the kernel's negative lobes can push sums below 0 or
            // above 255.
            long lV = aSum >> PilBits;
            return (byte)(lV < 0 ? 0 : (lV > 255 ? 255 : lV));
        }

        // Pillow の BICUBIC フィルタ（a=-0.5）。
        private static double PilBicubic(double x)
        {
            if (x < 0) x = -x;
            // Kernel for distances under 1: 1.5|x|³ − 2.5|x|² + 1.
            if (x < 1.0) return ((1.5 * x - 2.5) * x) * x + 1.0;
            // For 1 ≤ |x| < 2 this is −0.5(|x|³ − 5|x|² + 8|x| − 4); it is zero from 2 onward.
            if (x < 2.0) return (((x - 5.0) * x + 8.0) * x - 4.0) * -0.5;
            return 0.0;
        }

        // 出力画素ごとの入力範囲（開始, 個数）と固定小数点の重みを求める。
        private static void PilCoeffs(int aIn, int aOut, out int aKsize, out int[] aBounds, out int[] aKk)
        {
            double lScale = (double)aIn / aOut;
            // When shrinking, the kernel widens by the scale factor so every input pixel
            // contributes. Enlarging keeps the base width of 2.
            double lFilterScale = lScale < 1.0 ? 1.0 : lScale;
            double lSupport = 2.0 * lFilterScale; // BICUBIC filter * filterscale
            // Example: 100 → 50 gives scale 2, support 4 and ksize 9.
            int lKsize = (int)Math.Ceiling(lSupport) * 2 + 1;
            aKsize = lKsize;
            aBounds = new int[aOut * 2];
            aKk = new int[aOut * lKsize];
            double[] lW = new double[lKsize];
            for (int xx = 0; xx < aOut; xx++)
            {
                double lCenter = (xx + 0.5) * lScale;
                double lSs = 0.0;
                double lBubble = 1.0 / lFilterScale;
                // The (int) cast truncates toward zero. Example, 100 → 50 at xx=0: center 1.0,
                // xmin (int)(-2.5) = -2 is clamped to 0, xmax 5, so 5 taps are used.
                int lXmin = (int)(lCenter - lSupport + 0.5);
                if (lXmin < 0) lXmin = 0;
                int lXmax = (int)(lCenter + lSupport + 0.5);
                if (lXmax > aIn) lXmax = aIn;
                lXmax -= lXmin;
                for (int x = 0; x < lXmax; x++)
                {
                    double lW0 = PilBicubic((x + lXmin - lCenter + 0.5) * lBubble);
                    lW[x] = lW0;
                    lSs += lW0;
                }
                for (int x = 0; x < lXmax; x++)
                {
                    // Weights are divided by their sum so they total 1; if the sum is zero they
                    // are kept as they are.
                    double lK = lSs != 0.0 ? lW[x] / lSs : lW[x];
                    // Converts each weight to 2^22 fixed point, rounding half away from zero.
                    aKk[xx * lKsize + x] = lK < 0 ? (int)(-0.5 + lK * (1 << PilBits)) : (int)(0.5 + lK * (1 << PilBits));
                }
                aBounds[xx * 2] = lXmin;
                aBounds[xx * 2 + 1] = lXmax;
            }
        }

        /// <summary>反時計回りに 90°（numpy.rot90(k=1) と同じ）。</summary>
        public BgrImage Rot90()
        {
            // Output width and height are swapped. Output row x is source column Width-1-x, read
            // top to bottom, so the source's right column becomes the top row.
            BgrImage lDst = new BgrImage(Height, Width);
            for (int x = 0; x < lDst.Height; x++)
            {
                int lSx = Width - 1 - x;
                for (int y = 0; y < lDst.Width; y++)
                {
                    int a = (y * Width + lSx) * 3, b = (x * lDst.Width + y) * 3;
                    lDst.Data[b] = Data[a];
                    lDst.Data[b + 1] = Data[a + 1];
                    lDst.Data[b + 2] = Data[a + 2];
                }
            }
            return lDst;
        }

        /// <summary>
        /// 3x3 の逆変換行列で出力画素ごとに入力を引く射影ワープ（cv2.warpPerspective の逆写像と同じ考え方）。
        /// 整数平行移動だけの行列は画素をそのままコピーし、それ以外は双三次補間する。画像外は端の画素で延長する。
        /// </summary>
        public BgrImage Warp(double[] aInv, int aW, int aH)
        {
            BgrImage lDst = new BgrImage(aW, aH);
            // aInv is row-major 3×3 and maps output (x, y, 1) to source coordinates; entries 2 and
            // 5 are the translation.
            double lInv2 = aInv[2], lInv5 = aInv[5];

            // 逆行列が整数の平行移動なら補間せずに画素をコピーする。
            if (Math.Abs(aInv[0] - 1.0) < 1e-9 && Math.Abs(aInv[1]) < 1e-9 && Math.Abs(aInv[3]) < 1e-9 && Math.Abs(aInv[4] - 1.0) < 1e-9 &&
                Math.Abs(aInv[6]) < 1e-12 && Math.Abs(aInv[7]) < 1e-12 && Math.Abs(aInv[8] - 1.0) < 1e-9 &&
                Math.Abs(lInv2 - Math.Round(lInv2)) < 1e-6 && Math.Abs(lInv5 - Math.Round(lInv5)) < 1e-6)
            {
                // Identity linear part with whole-pixel shifts: each output pixel copies source
                // (x+dx, y+dy), clamped to the edge.
                int lDx = (int)Math.Round(lInv2), lDy = (int)Math.Round(lInv5);
                for (int y = 0; y < aH; y++)
                {
                    int lSy = Clamp(y + lDy, Height);
                    for (int x = 0; x < aW; x++)
                    {
                        int lSx = Clamp(x + lDx, Width);
                        int lSrc = (lSy * Width + lSx) * 3, lOff = (y * aW + x) * 3;
                        lDst.Data[lOff] = Data[lSrc];
                        lDst.Data[lOff + 1] = Data[lSrc + 1];
                        lDst.Data[lOff + 2] = Data[lSrc + 2];
                    }
                }
                return lDst;
            }

            // 双三次補間（4×4 近傍、a=-0.75）。
            float[] lCx = new float[4], lCy = new float[4];
            for (int y = 0; y < aH; y++)
            {
                for (int x = 0; x < aW; x++)
                {
                    double lW = aInv[6] * x + aInv[7] * y + aInv[8];
                    // A zero denominator makes the source point (0, 0).
                    lW = lW != 0 ? 1.0 / lW : 0.0;
                    // 1/32 ピクセルに量子化する
                    double lSrcX = (aInv[0] * x + aInv[1] * y + aInv[2]) * lW;
                    double lSrcY = (aInv[3] * x + aInv[4] * y + aInv[5]) * lW;
                    // Rounded to 1/32 pixel: >>5 gives the floor and &31 the fraction, negatives
                    // included. Example: 10.3 → 330 → pixel 10, fraction 10/32; -0.1 → -3 → pixel
                    // -1, fraction 29/32.
                    int lQx = (int)Math.Round(lSrcX * 32.0), lQy = (int)Math.Round(lSrcY * 32.0);
                    int lX = lQx >> 5, lY = lQy >> 5;
                    CubicCoefs((lQx & 31) * (1f / 32), lCx);
                    CubicCoefs((lQy & 31) * (1f / 32), lCy);
                    int lOff = (y * aW + x) * 3;
                    for (int c = 0; c < 3; c++)
                    {
                        float lV = 0;
                        for (int j = 0; j < 4; j++)
                        {
                            // Neighbours outside the image reuse the nearest edge pixel.
                            int ly = Clamp(lY - 1 + j, Height);
                            float lRow = 0;
                            for (int i = 0; i < 4; i++)
                            {
                                int lx = Clamp(lX - 1 + i, Width);
                                lRow += Data[(ly * Width + lx) * 3 + c] * lCx[i];
                            }
                            lV += lRow * lCy[j];
                        }
                        // Same rounding and clamping as Resize, because bicubic weights can
                        // overshoot 0..255.
                        lDst.Data[lOff + c] = (byte)(lV <= 0f ? 0 : (lV >= 255f ? 255 : (int)(lV + 0.5f)));
                    }
                }
            }
            return lDst;
        }

        // 双三次補間の 4 点の重み（a=-0.75）。
        private static void CubicCoefs(float x, float[] c)
        {
            // The four weights are for distances 1+x, x, 1−x and 2−x from the sample. At x = 0
            // they are (0, 1, 0, 0), so a whole-pixel position copies that pixel.
            c[0] = ((-0.75f * (x + 1) + 3.75f) * (x + 1) - 6) * (x + 1) + 3;
            c[1] = ((1.25f * x - 2.25f) * x) * x + 1;
            c[2] = ((1.25f * (1 - x) - 2.25f) * (1 - x)) * (1 - x) + 1;
            c[3] = 1 - c[0] - c[1] - c[2];
        }

        private static int Clamp(int v, int n)
        {
            // Clamps an index into 0..n-1, which repeats the border pixel.
            return v < 0 ? 0 : (v >= n ? n - 1 : v);
        }
    }

    /// <summary>
    /// A point in image pixel coordinates; FillQuad and OrderText read quads as arrays or sequences
    /// of these.
    /// </summary>
    internal struct Pt
    {
        public double X;
        public double Y;

        public Pt(double x, double y)
        {
            X = x;
            Y = y;
        }
    }
}
