/*
 * Defines the link annotation, a clickable area with a border and a destination. It also defines
 * PdfOtherAnnotation, an empty subclass for annotations that have no typed properties here. Link
 * properties read and write named values through the base helpers. The destination is held under
 * two keys, Uri and TargetPage, and per the summaries TargetPage wins when both are set.
 */
using System;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// リンクの注釈（PdfLinkAnnotation）。
    /// 開くと URI を開く、または指定のページへ跳ぶクリック領域です。
    /// 作成は <see cref="PdfPage.CreateLinkAnnotation"/> から行います。
    /// </summary>
    public sealed class PdfLinkAnnotation : PdfAnnotation
    {
        internal PdfLinkAnnotation()
        {
        }

        // ---------------------------------------------------------------
        // 枠線
        // ---------------------------------------------------------------

        /// <summary>枠線の色</summary>
        public PdfColor? LineColor
        {
            get { return GetColor("LineColor"); }
            set { SetJson("LineColor", AnnotJson.Color(value)); }
        }

        /// <summary>枠線の太さ（pt）</summary>
        public double LineWidth
        {
            get { return GetNumber("LineWidth"); }
            set { SetJson("LineWidth", AnnotJson.Number(value)); }
        }

        /// <summary>枠線の種類（実線・点線・一点鎖線・二点鎖線）</summary>
        public PdfLineStyle LineStyle
        {
            get { return GetEnum<PdfLineStyle>("LineStyle"); }
            set { SetJson("LineStyle", AnnotJson.Enum(value)); }
        }

        // ---------------------------------------------------------------
        // 飛ぶ先
        // ---------------------------------------------------------------

        /// <summary>開く URI（<see cref="TargetPage"/> が指定されている場合は無視されます）</summary>
        public string Uri
        {
            // Setting Uri does not clear TargetPage, so while a page is set, this URI is ignored
            // as the summary says.
            get { return GetText("Uri"); }
            set { SetJson("Uri", AnnotJson.Text(value)); }
        }

        /// <summary>開くページ（これが指定されている場合、<see cref="Uri"/> は無視されます）</summary>
        public PdfPage TargetPage
        {
            get { return GetPage("TargetPage"); }
            // A page is encoded with the base class's PageJson rather than an AnnotJson helper,
            // and GetPage turns the stored value back into a PdfPage.
            set { SetJson("TargetPage", PageJson(value)); }
        }
    }

    /// <summary>
    /// それ以外の注釈（PdfOtherAnnotation）。
    /// </summary>
    public sealed class PdfOtherAnnotation : PdfAnnotation
    {
        /// <summary>
        /// Adds nothing to PdfAnnotation, so only the base-class members apply to these
        /// annotations.
        /// </summary>
        internal PdfOtherAnnotation()
        {
        }
    }
}
