/*
 * Converts annotation values to and from JSON text for MiniJson. Each value shape has one static
 * helper. The writers return JSON fragments that nest into each other: Point feeds Points, Points
 * feeds Strokes, and Object splices any fragment in unchanged as a member value. The readers take
 * the objects a JSON parse yields (lists, dictionaries, strings). When the shape does not match,
 * they fall back to null, an empty array or a zero point instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using BelvoRo.Pdf2.Core;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 注釈の値と MiniJson の相互変換。ロケールを使わない。double は "R"（往復可能な表記）で書く。
    /// 読む方の数は Json.Double を通す。
    /// </summary>
    internal static class AnnotJson
    {
        public static string Number(double v)
        {
            // NaN and the infinities are refused because JSON has no number literal for them.
            // Point relies on this check for both coordinates.
            if (double.IsNaN(v) || double.IsInfinity(v))
                throw PdfException.Create(PdfErrorCode.InvalidArgument,
                    "数ではありません。指定された値 [" + v.ToString(CultureInfo.InvariantCulture) + "]");
            // The round-trip format keeps enough digits to read back the same double, so 0.1 is
            // written as 0.1 and 1.0/3 keeps all its digits.
            return v.ToString("R", CultureInfo.InvariantCulture);
        }

        public static string Integer(int v)
        {
            return v.ToString(CultureInfo.InvariantCulture);
        }

        public static string Bool(bool v)
        {
            return v ? "true" : "false";
        }

        public static string Text(string v)
        {
            // A null string is written as the empty JSON string, never as null.
            return MiniJson.Quote(v ?? "");
        }

        public static string Color(PdfColor? v)
        {
            // Null gives the JSON literal null. Otherwise the colour's #RRGGBB text is quoted, so
            // red becomes "#FF0000".
            return v == null ? "null" : MiniJson.Quote(v.Value.ToString());
        }

        public static string Enum(System.Enum v)
        {
            // Enums are written by member name, not by number.
            return MiniJson.Quote(v.ToString());
        }

        public static string Point(PdfPoint p)
        {
            return "[" + Number(p.X) + "," + Number(p.Y) + "]";
        }

        public static string Points(IEnumerable<PdfPoint> points)
        {
            // A null sequence is an error here, not an empty array. Two points are written as
            // [[1,2],[3,4]].
            if (points == null)
                throw PdfException.Create(PdfErrorCode.InvalidArgument, "点の並びが null です。");
            return "[" + string.Join(",", points.Select(Point)) + "]";
        }

        // [[[x,y],..],..]（折れ線の並び）
        public static string Strokes(IEnumerable<IEnumerable<PdfPoint>> strokes)
        {
            if (strokes == null)
                throw PdfException.Create(PdfErrorCode.InvalidArgument, "線の並びが null です。");
            return "[" + string.Join(",", strokes.Select(Points)) + "]";
        }

        // 日付は名前付きの入れ物。
        public static string Date(DateTimeOffset? v)
        {
            if (v == null)
                return "null";
            var d = v.Value;
            // Each field is written as an integer. The offset is in whole minutes, so +09:00 gives
            // "off":540 and -05:30 gives "off":-330.
            return FormattableString.Invariant(
                $"{{\"y\":{d.Year},\"mo\":{d.Month},\"d\":{d.Day},\"h\":{d.Hour},\"mi\":{d.Minute},\"s\":{d.Second},\"off\":{(long)d.Offset.TotalMinutes}}}");
        }

        // {"名前":値,..} の入れ物（値は JSON のまま）。
        public static string Object(IEnumerable<KeyValuePair<string, string>> values)
        {
            var b = new StringBuilder("{");
            var first = true;
            foreach (var pair in values)
            {
                if (!first)
                    b.Append(',');
                // Keys are quoted, but values are appended as given, so each value must already be
                // valid JSON. An empty sequence gives {}, and duplicate keys are written as they
                // come.
                b.Append(MiniJson.Quote(pair.Key)).Append(':').Append(pair.Value);
                first = false;
            }
            return b.Append('}').ToString();
        }

        /// <summary>
        /// 読む方。#RRGGBB の文字列でなければ null。
        /// </summary>
        public static PdfColor? ReadColor(object v)
        {
            PdfColor color;
            // Anything that is not a string, or a string that PdfColor.TryParse rejects, yields
            // null.
            return v is string && PdfColor.TryParse((string)v, out color) ? (PdfColor?)color : null;
        }

        public static PdfPoint ReadPoint(object v)
        {
            var list = v as List<object>;
            // A non-list, or a list whose length is not exactly 2, becomes the default point (0,0)
            // rather than an error.
            return list == null || list.Count != 2
                ? default(PdfPoint)
                : new PdfPoint(Json.Double(list[0]), Json.Double(list[1]));
        }

        public static IReadOnlyList<PdfPoint> ReadPoints(object v)
        {
            var list = v as List<object>;
            // Each element is read by ReadPoint, so a malformed entry becomes a (0,0) point
            // instead of being dropped, and the count is kept.
            return list == null ? new PdfPoint[0] : list.Select(ReadPoint).ToArray();
        }

        public static IReadOnlyList<IReadOnlyList<PdfPoint>> ReadStrokes(object v)
        {
            var list = v as List<object>;
            return list == null ? new IReadOnlyList<PdfPoint>[0] : list.Select(ReadPoints).ToArray();
        }

        public static DateTimeOffset? ReadDate(object v)
        {
            var obj = v as Dictionary<string, object>;
            // Only a JSON object is handed on to PdfDocumentAttributes.ToDate; anything else gives
            // null.
            return obj == null ? (DateTimeOffset?)null : PdfDocumentAttributes.ToDate(obj);
        }
    }
}
