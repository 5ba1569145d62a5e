/*
 * Presents a straight-line annotation as typed properties over named values held by the base
 * annotation. The geometry values (Start, End and the two arrow ends) and the appearance values
 * (colour, width, dash style, fill) each use a key of their own. Each getter decodes its value
 * with the helper for its type. Each setter encodes with the matching AnnotJson method before
 * SetJson stores it.
 */
using System;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 直線の注釈（PdfLineAnnotation）。始点と終点に矢印を付けられます。
    /// 作成は <see cref="PdfPage.CreateLineAnnotation"/> から行います。
    /// </summary>
    public sealed class PdfLineAnnotation : PdfAnnotation
    {
        internal PdfLineAnnotation()
        {
        }

        // ---------------------------------------------------------------
        // 形
        // ---------------------------------------------------------------

        /// <summary>始点</summary>
        public PdfPoint Start
        {
            get { return GetPoint("Start"); }
            set { SetJson("Start", AnnotJson.Point(value)); }
        }

        /// <summary>終点</summary>
        public PdfPoint End
        {
            get { return GetPoint("End"); }
            set { SetJson("End", AnnotJson.Point(value)); }
        }

        /// <summary>始点の矢印</summary>
        public PdfLineEnding StartArrow
        {
            // Enums are written with AnnotJson.Enum and read with GetEnum, so the generic argument
            // must match the property type for the value to round-trip.
            get { return GetEnum<PdfLineEnding>("StartArrow"); }
            set { SetJson("StartArrow", AnnotJson.Enum(value)); }
        }

        /// <summary>終点の矢印</summary>
        public PdfLineEnding EndArrow
        {
            get { return GetEnum<PdfLineEnding>("EndArrow"); }
            set { SetJson("EndArrow", AnnotJson.Enum(value)); }
        }

        // ---------------------------------------------------------------
        // 線・塗り
        // ---------------------------------------------------------------

        /// <summary>線の色</summary>
        public PdfColor? LineColor
        {
            get { return GetColor("LineColor"); }
            set { SetJson("LineColor", AnnotJson.Color(value)); }
        }

        /// <summary>線の太さ（pt）</summary>
        public double LineWidth
        {
            get { return GetNumber("LineWidth"); }
            set { SetJson("LineWidth", AnnotJson.Number(value)); }
        }

        /// <summary>線の種類（実線・点線・一点鎖線・二点鎖線）</summary>
        public PdfLineStyle LineStyle
        {
            get { return GetEnum<PdfLineStyle>("LineStyle"); }
            set { SetJson("LineStyle", AnnotJson.Enum(value)); }
        }

        /// <summary>中を塗る色。無色（null）なら線だけ</summary>
        public PdfColor? FillColor
        {
            // Null is passed to AnnotJson.Color like any other value, and per the summary it means
            // only the stroke is drawn.
            get { return GetColor("FillColor"); }
            set { SetJson("FillColor", AnnotJson.Color(value)); }
        }
    }
}
