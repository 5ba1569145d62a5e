/*
 * Maps each freehand-ink setting to a named value held by the base annotation. Getters read
 * through the base helpers, and setters encode with the matching AnnotJson method and store the
 * result with SetJson.
 */
using System.Collections.Generic;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 手描きの線の注釈（PdfInkAnnotation）。
    /// 作成は <see cref="PdfPage.CreateInkAnnotation"/> から行います。
    /// </summary>
    public sealed class PdfInkAnnotation : PdfAnnotation
    {
        internal PdfInkAnnotation()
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

        /// <summary>筆跡——点の並びを1本として、それの並び</summary>
        public IReadOnlyList<IReadOnlyList<PdfPoint>> Strokes
        {
            // Each inner list is one continuous stroke, and the outer list keeps the strokes in
            // order. The whole nested list is encoded and stored at once, so assigning it replaces
            // every earlier stroke.
            get { return GetStrokes("Strokes"); }
            set { SetJson("Strokes", AnnotJson.Strokes(value)); }
        }

        /// <summary>マーカー（蛍光）として描くか</summary>
        public bool IsMarker
        {
            get { return GetBool("IsMarker"); }
            set { SetJson("IsMarker", AnnotJson.Bool(value)); }
        }
    }
}
