/*
 * Defines the rectangle, ellipse and polygon annotations, which share four appearance properties
 * (line colour, width, dash style and fill) stored under identical key names. Each property reads
 * its value with the base helper for its type and writes it by encoding through AnnotJson and
 * calling SetJson. The polygon adds an ordered vertex list, a closed flag and two arrow ends. The
 * closed flag decides whether the last vertex joins the first, and when it is set the arrows are
 * not drawn.
 */
using System;
using System.Collections.Generic;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 矩形の注釈（PdfRectangleAnnotation）。
    /// 作成は <see cref="PdfPage.CreateRectangleAnnotation"/> から行います。
    /// </summary>
    public sealed class PdfRectangleAnnotation : PdfAnnotation
    {
        /// <summary>
        /// Internal, so code outside the assembly obtains instances through the page's create
        /// method.
        /// </summary>
        internal PdfRectangleAnnotation()
        {
        }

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
            get { return GetColor("FillColor"); }
            // Null is a valid value here and means the shape is outlined only.
            set { SetJson("FillColor", AnnotJson.Color(value)); }
        }
    }

    /// <summary>
    /// 円の注釈（PdfEllipseAnnotation）。
    /// 矩形に内接する楕円として描きます。
    /// 作成は <see cref="PdfPage.CreateEllipseAnnotation"/> から行います。
    /// </summary>
    public sealed class PdfEllipseAnnotation : PdfAnnotation
    {
        /// <summary>
        /// Uses the same members and keys as the rectangle. The shape drawn is the ellipse
        /// inscribed in the annotation's rectangle, so a square rectangle gives a circle.
        /// </summary>
        internal PdfEllipseAnnotation()
        {
        }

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
            get { return GetColor("FillColor"); }
            set { SetJson("FillColor", AnnotJson.Color(value)); }
        }
    }

    /// <summary>
    /// 多角形の注釈（PdfPolygonAnnotation）。
    /// 最後の点と最初の点をつなぐかどうかを <see cref="IsClosed"/> で決めます。
    /// 指定すると閉じた図形、指定しないと折れ線になります。
    /// 作成は <see cref="PdfPage.CreatePolygonAnnotation"/> から行います。
    /// </summary>
    public sealed class PdfPolygonAnnotation : PdfAnnotation
    {
        internal PdfPolygonAnnotation()
        {
        }

        // ---------------------------------------------------------------
        // 矢印
        // ---------------------------------------------------------------

        /// <summary>
        /// 始点（最初の点）の矢印。
        /// <see cref="IsClosed"/> が指定されている場合、矢印は描かれません。
        /// </summary>
        public PdfLineEnding StartArrow
        {
            // The setter stores the value whatever IsClosed holds; per the summary, the flag
            // affects only whether the arrow is drawn.
            get { return GetEnum<PdfLineEnding>("StartArrow"); }
            set { SetJson("StartArrow", AnnotJson.Enum(value)); }
        }

        /// <summary>
        /// 終点（最後の点）の矢印。
        /// <see cref="IsClosed"/> が指定されている場合、矢印は描かれません。
        /// </summary>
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
            get { return GetColor("FillColor"); }
            set { SetJson("FillColor", AnnotJson.Color(value)); }
        }

        /// <summary>頂点（3点以上）</summary>
        public IReadOnlyList<PdfPoint> Points
        {
            // Per the summary, at least three vertices are expected. The list order sets the
            // drawing path, and when IsClosed is off, the first and last points are where
            // StartArrow and EndArrow go.
            get { return GetPoints("Points"); }
            set { SetJson("Points", AnnotJson.Points(value)); }
        }

        /// <summary>最後の点と最初の点をつなぐ（閉じた図形にする）</summary>
        public bool IsClosed
        {
            // False gives an open polyline whose ends can carry arrows. True joins the last vertex
            // to the first and suppresses both arrows.
            get { return GetBool("IsClosed"); }
            set { SetJson("IsClosed", AnnotJson.Bool(value)); }
        }
    }
}
