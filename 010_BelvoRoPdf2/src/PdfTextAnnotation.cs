/*
 * Wraps a text callout annotation: a box holding rotated, formatted text, with an optional leader
 * line that ends in an arrow. Every property maps to one named value through the base class
 * helpers, and setters encode through the matching AnnotJson method. ApplyStyle writes a
 * PdfTextStyle's formatting values in one SetJsonValues call. It leaves the text, position and
 * leader line as they are, so one style can be applied to many annotations without overwriting
 * their content.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 文字入り吹き出しの注釈（PdfTextAnnotation）。
    /// 矩形の中に、向きの付いた文字列と、引き出し線・矢印を持ちます。
    /// 作成は <see cref="PdfPage.CreateTextAnnotation"/> から行います。
    /// </summary>
    public sealed class PdfTextAnnotation : PdfAnnotation
    {
        /// <summary>書式（書体・大きさ・向き・色・枠線）を、まとめて適用する</summary>
        /// <remarks>
        /// スタイルが表す書式を反映します。
        /// 文字・位置・引き出し線の有無は変わりません。
        /// </remarks>
        public void ApplyStyle(PdfTextStyle style)
        {
            // Rejects null with the library's InvalidArgument error before style.Values() is
            // reached.
            if (style == null)
            {
                throw PdfException.Create(
                    PdfErrorCode.InvalidArgument, "テキストの書式が null です。");
            }

            // Per the remarks, this changes formatting only, so Text, the position and
            // CalloutPoints keep their values.
            SetJsonValues(style.Values());
        }

        internal PdfTextAnnotation()
        {
        }

        // ---------------------------------------------------------------
        // テキスト・書式
        // ---------------------------------------------------------------

        /// <summary>表示する文字</summary>
        public string Text
        {
            get { return GetText("Text"); }
            set { SetJson("Text", AnnotJson.Text(value)); }
        }

        /// <summary>書体の名前</summary>
        public string FontName
        {
            get { return GetText("FontName"); }
            set { SetJson("FontName", AnnotJson.Text(value)); }
        }

        /// <summary>文字の大きさ（pt）</summary>
        public double FontSize
        {
            get { return GetNumber("FontSize"); }
            set { SetJson("FontSize", AnnotJson.Number(value)); }
        }

        /// <summary>文字の色</summary>
        public PdfColor? TextColor
        {
            get { return GetColor("TextColor"); }
            set { SetJson("TextColor", AnnotJson.Color(value)); }
        }

        /// <summary>太字</summary>
        public bool Bold
        {
            get { return GetBool("Bold"); }
            set { SetJson("Bold", AnnotJson.Bool(value)); }
        }

        /// <summary>斜体</summary>
        public bool Italic
        {
            get { return GetBool("Italic"); }
            set { SetJson("Italic", AnnotJson.Bool(value)); }
        }

        /// <summary>行の中での横位置</summary>
        public PdfTextAlignment Alignment
        {
            get { return GetEnum<PdfTextAlignment>("Alignment"); }
            set { SetJson("Alignment", AnnotJson.Enum(value)); }
        }

        /// <summary>行送り（フォントサイズに対する倍率）</summary>
        public double LineSpacing
        {
            // A multiplier, not points: with FontSize 10 and LineSpacing 1.5, lines are 15 pt
            // apart.
            get { return GetNumber("LineSpacing"); }
            set { SetJson("LineSpacing", AnnotJson.Number(value)); }
        }

        /// <summary>枠とテキストの余白（pt）</summary>
        public double Padding
        {
            get { return GetNumber("Padding"); }
            set { SetJson("Padding", AnnotJson.Number(value)); }
        }

        /// <summary>矩形に収まるよう、右端で折り返す</summary>
        public bool WordWrap
        {
            // Wrapping keeps the box width and breaks lines at its right edge, whereas AutoSize
            // below lets the text decide the box size.
            get { return GetBool("WordWrap"); }
            set { SetJson("WordWrap", AnnotJson.Bool(value)); }
        }

        /// <summary>文字数に合わせて、矩形の大きさを自動で決める</summary>
        public bool AutoSize
        {
            get { return GetBool("AutoSize"); }
            set { SetJson("AutoSize", AnnotJson.Bool(value)); }
        }

        /// <summary>テキストの向き——0／90／180／270 のいずれか</summary>
        public int Rotation
        {
            // Quarter turns in degrees: per the summary, only 0, 90, 180 or 270 are expected, and
            // the value is read back with GetInteger.
            get { return GetInteger("Rotation"); }
            set { SetJson("Rotation", AnnotJson.Integer(value)); }
        }

        // ---------------------------------------------------------------
        // 引き出し線・矢印
        // ---------------------------------------------------------------

        /// <summary>
        /// 引き出し線の頂点（2点なら直線、3点以上なら折れ線）。
        /// 矢印の先端はここに来ます。
        /// </summary>
        public IReadOnlyList<PdfPoint> CalloutPoints
        {
            // The whole list is replaced on assignment. To move one vertex, read the list, build a
            // new one with the change and assign that.
            get { return GetPoints("CalloutPoints"); }
            set { SetJson("CalloutPoints", AnnotJson.Points(value)); }
        }

        /// <summary>先端の矢印</summary>
        public PdfLineEnding CalloutArrow
        {
            // The arrow is drawn at the leader line's tip, so it has no effect unless
            // CalloutPoints holds at least two points.
            get { return GetEnum<PdfLineEnding>("CalloutArrow"); }
            set { SetJson("CalloutArrow", AnnotJson.Enum(value)); }
        }

        // ---------------------------------------------------------------
        // 吹き出し本体の線と塗り
        // ---------------------------------------------------------------

        /// <summary>枠線の色</summary>
        public PdfColor? LineColor
        {
            get { return GetColor("LineColor"); }
            set { SetJson("LineColor", AnnotJson.Color(value)); }
        }

        /// <summary>枠線・引き出し線の太さ（pt）</summary>
        public double LineWidth
        {
            // One width covers both the box border and the leader line, so the two cannot be set
            // apart.
            get { return GetNumber("LineWidth"); }
            set { SetJson("LineWidth", AnnotJson.Number(value)); }
        }

        /// <summary>枠線の種類（実線・点線・一点鎖線・二点鎖線）</summary>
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
}
