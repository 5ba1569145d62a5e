/*
 * An immutable RGB colour with byte components that converts to and from #RRGGBB text. The
 * constructor checks that each component is in 0–255, and TryParse rebuilds a colour from six hex
 * digits through that constructor. Equality compares the three components, and the default value
 * is black.
 */
using System;
using System.Globalization;
using BelvoRo.Pdf2.Core;

namespace BelvoRo.Pdf2
{
    /// <summary>色。各成分は 0〜255。#RRGGBB の文字列との間で変換できる。</summary>
    public struct PdfColor : IEquatable<PdfColor>
    {
        private readonly byte mR, mG, mB;

        public PdfColor(int r, int g, int b)
        {
            if (r < 0 || r > 255 || g < 0 || g > 255 || b < 0 || b > 255)
                throw PdfException.Create(PdfErrorCode.InvalidArgument,
                    $"色は 0〜255 で指定してください。指定された値 [{r}, {g}, {b}]");
            // The range check above keeps every component within a byte, so these casts never
            // wrap.
            mR = (byte)r; mG = (byte)g; mB = (byte)b;
        }

        public byte R => mR;
        public byte G => mG;
        public byte B => mB;

        /// <summary>
        /// Each access builds a new struct value, which involves no heap allocation.
        /// </summary>
        public static PdfColor Black => new PdfColor(0, 0, 0);
        public static PdfColor White => new PdfColor(255, 255, 255);
        public static PdfColor Red => new PdfColor(255, 0, 0);
        public static PdfColor Blue => new PdfColor(0, 0, 255);
        public static PdfColor Yellow => new PdfColor(255, 255, 0);

        /// <summary>#RRGGBB。</summary>
        public override string ToString() =>
            FormattableString.Invariant($"#{mR:X2}{mG:X2}{mB:X2}");

        /// <summary>#RRGGBB の文字列から。</summary>
        public static PdfColor Parse(string text)
        {
            // Parse wraps TryParse and turns a failure into InvalidArgument, quoting the rejected
            // text.
            if (!TryParse(text, out var color))
                throw PdfException.Create(PdfErrorCode.InvalidArgument,
                    "色は #RRGGBB の形で指定してください。指定された値 [" + text + "]");
            return color;
        }

        public static bool TryParse(string text, out PdfColor color)
        {
            color = default(PdfColor);
            // Exactly a '#' followed by six characters is required, so short forms such as #FFF
            // are refused.
            if (text == null || text.Length != 7 || text[0] != '#')
                return false;
            // AllowHexSpecifier allows no sign, prefix or white space, so "-", "0x" or " " fail;
            // six hex digits never go above 0xFFFFFF, so the int cannot overflow.
            if (!int.TryParse(text.Substring(1), NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture, out var value))
                return false;
            // Shifting and masking split the 24-bit value: #FF8000 gives 0xFF8000, so r=255, g=128
            // and b=0. Lowercase digits parse too, but ToString always writes uppercase.
            color = new PdfColor((value >> 16) & 0xFF, (value >> 8) & 0xFF, value & 0xFF);
            return true;
        }

        public bool Equals(PdfColor other) => mR == other.mR && mG == other.mG && mB == other.mB;
        public override bool Equals(object obj) => obj is PdfColor && Equals((PdfColor)obj);
        /// <summary>
        /// The components are packed into 24 bits, so distinct colours never share a hash.
        /// </summary>
        public override int GetHashCode() => (mR << 16) | (mG << 8) | mB;
        public static bool operator ==(PdfColor a, PdfColor b) => a.Equals(b);
        public static bool operator !=(PdfColor a, PdfColor b) => !a.Equals(b);
    }
}
