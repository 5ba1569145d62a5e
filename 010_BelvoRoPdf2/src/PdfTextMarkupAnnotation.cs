/*
 * Describes a text-markup annotation whose covered text is a flat list of points, four per quad.
 * Colour, markup kind and the quad points are stored as named values through the base helpers.
 * QuadBounds derives one axis-aligned rectangle from Quads for each complete group of four points.
 */
using System;
using System.Collections.Generic;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// テキストマークアップの注釈（PdfTextMarkupAnnotation）。
    /// 対象文字列の範囲につく、蛍光ペン・下線・取消線・波下線です。
    /// 作成は <see cref="PdfPage.CreateTextMarkupAnnotation"/> から行います。
    /// </summary>
    public sealed class PdfTextMarkupAnnotation : PdfAnnotation
    {
        /// <summary>範囲（quad）を、外接する長方形の並びで受け取る</summary>
        /// <remarks>
        /// 4点ずつを1つの帯として、それぞれに外接する長方形を返します。
        /// </remarks>
        public IReadOnlyList<PdfRect> QuadBounds
        {
            get
            {
                // Reads Quads once, so the loop works on one list rather than decoding the stored
                // value on every access.
                IReadOnlyList<PdfPoint> points = this.Quads;
                var rects = new List<PdfRect>();
                // The test index + 3 < Count keeps only whole groups. With 10 points, groups start
                // at 0 and 4 and the last 2 points are ignored; fewer than 4 points gives an empty
                // list.
                for (int index = 0; index + 3 < points.Count; index += 4)
                {
                    // quad のままでは向きが入り混じるため、外接する長方形に均します。
                    var topLeft = points[index];
                    var topRight = points[index + 1];
                    var bottomLeft = points[index + 2];
                    var bottomRight = points[index + 3];

                    // Taking the min and max over all four corners makes the result independent of
                    // corner order. For example, corners (10,20), (50,22), (10,8) and (50,10) give
                    // left 10, bottom 8, right 50 and top 22.
                    double left = Math.Min(
                        Math.Min(topLeft.X, topRight.X), Math.Min(bottomLeft.X, bottomRight.X));
                    double bottom = Math.Min(
                        Math.Min(topLeft.Y, topRight.Y), Math.Min(bottomLeft.Y, bottomRight.Y));
                    double right = Math.Max(
                        Math.Max(topLeft.X, topRight.X), Math.Max(bottomLeft.X, bottomRight.X));
                    double top = Math.Max(
                        Math.Max(topLeft.Y, topRight.Y), Math.Max(bottomLeft.Y, bottomRight.Y));

                    // The rectangle gets left, bottom, width and height, so the example above
                    // gives width 40 and height 14.
                    rects.Add(new PdfRect(left, bottom, right - left, top - bottom));
                }
                return rects;
            }
        }

        internal PdfTextMarkupAnnotation()
        {
        }

        /// <summary>線と塗りの色</summary>
        public PdfColor? Color
        {
            get { return GetColor("Color"); }
            set { SetJson("Color", AnnotJson.Color(value)); }
        }

        /// <summary>マークアップの種類</summary>
        public PdfTextMarkupType MarkupType
        {
            get { return GetEnum<PdfTextMarkupType>("MarkupType"); }
            set { SetJson("MarkupType", AnnotJson.Enum(value)); }
        }

        /// <summary>範囲（quad の並び。4つで1つの帯）</summary>
        public IReadOnlyList<PdfPoint> Quads
        {
            // Assigning this replaces every quad, and QuadBounds is recomputed from it on each
            // read.
            get { return GetPoints("Quads"); }
            set { SetJson("Quads", AnnotJson.Points(value)); }
        }

    }
}
