/*
 * Defines the two plain value types for millimetre geometry. PdfPoint is an X,Y pair with value
 * equality, and PdfRect is a top-left corner with a width and height. Neither type validates its
 * input, and PdfRect's Bottom being Y plus Height shows that Y grows downward.
 */
using System;
using System.Globalization;

namespace BelvoRo.Pdf2
{
    /// <summary>点。単位は mm。</summary>
    public struct PdfPoint : IEquatable<PdfPoint>
    {
        private readonly double mX, mY;

        public PdfPoint(double x, double y)
        {
            mX = x;
            mY = y;
        }

        public double X => mX;
        public double Y => mY;

        /// <summary>
        /// Each coordinate is printed with up to four decimals and trailing zeros dropped, so
        /// (1.23456, 2) prints as 1.2346,2.
        /// </summary>
        public override string ToString() =>
            mX.ToString("0.####", CultureInfo.InvariantCulture) + "," +
            mY.ToString("0.####", CultureInfo.InvariantCulture);

        public bool Equals(PdfPoint other) => mX == other.mX && mY == other.mY;
        public override bool Equals(object obj) => obj is PdfPoint && Equals((PdfPoint)obj);
        /// <summary>
        /// Multiplication binds first, so the hash is X's hash XOR (Y's hash times 31).
        /// </summary>
        public override int GetHashCode() => mX.GetHashCode() ^ mY.GetHashCode() * 31;
    }

    /// <summary>矩形。単位は mm。左上の点と幅・高さ。</summary>
    public struct PdfRect
    {
        private readonly double mX, mY, mWidth, mHeight;

        public PdfRect(double x, double y, double width, double height)
        {
            mX = x;
            mY = y;
            mWidth = width;
            mHeight = height;
        }

        public double X => mX;
        public double Y => mY;
        public double Width => mWidth;
        public double Height => mHeight;

        /// <summary>右端（X + Width）。</summary>
        public double Right => mX + mWidth;

        /// <summary>下端（Y + Height）。</summary>
        public double Bottom => mY + mHeight;

        /// <summary>
        /// Each value is printed with at most two decimals, so (10.5, 20, 30.256, 40) prints as
        /// "10.5, 20, 30.26 × 40 mm".
        /// </summary>
        public override string ToString() =>
            FormattableString.Invariant($"{mX:0.##}, {mY:0.##}, {mWidth:0.##} × {mHeight:0.##} mm");
    }
}
