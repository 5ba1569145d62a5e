/*
 * Holds the three lines of text for a date stamp (top, date and bottom), turning null into empty
 * strings. The two factories format a DateTime for the middle line. Values hands the three lines
 * to the annotation code as quoted JSON under StampTop, StampDate and StampBottom.
 */
using System;
using System.Collections.Generic;
using System.Globalization;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 日付印の文字。3 行は上・日付・下。
    /// </summary>
    public sealed class PdfDateStampContent
    {
        public PdfDateStampContent(string top, string date, string bottom)
        {
            Top = top ?? "";
            Date = date ?? "";
            Bottom = bottom ?? "";
        }

        public string Top { get; private set; }
        public string Date { get; private set; }
        public string Bottom { get; private set; }

        /// <summary>日付を整形して作る（既定は yyyy.MM.dd の形）。</summary>
        public static PdfDateStampContent FromDate(string top, DateTime date, string bottom, string format = "yyyy.MM.dd")
        {
            // The invariant culture makes the formatted text independent of the machine's locale.
            // The format is a standard .NET custom date pattern.
            return new PdfDateStampContent(top, date.ToString(format, CultureInfo.InvariantCulture), bottom);
        }

        /// <summary>
        /// 和暦に整形して作る（既定は ggy.M.d の形）。
        /// </summary>
        public static PdfDateStampContent FromJapaneseEraDate(string top, DateTime date, string bottom, string format = "ggy.M.d")
        {
            var culture = new CultureInfo("ja-JP");
            // Swapping in JapaneseCalendar makes "gg" write the era name and "y" the year within
            // that era. A fresh culture is built on each call, so no shared culture object is
            // changed.
            culture.DateTimeFormat.Calendar = new JapaneseCalendar();
            return new PdfDateStampContent(top, date.ToString(format, culture), bottom);
        }

        public override string ToString() => Top + " / " + Date + " / " + Bottom;

        internal IEnumerable<KeyValuePair<string, string>> Values() =>
            new[]
            {
                new KeyValuePair<string, string>("StampTop", AnnotJson.Text(Top)),
                new KeyValuePair<string, string>("StampDate", AnnotJson.Text(Date)),
                new KeyValuePair<string, string>("StampBottom", AnnotJson.Text(Bottom)),
            };
    }
}
