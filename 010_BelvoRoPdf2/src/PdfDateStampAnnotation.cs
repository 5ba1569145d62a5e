/*
 * Exposes a date-stamp annotation as typed properties, each reading or writing one named value
 * through the base class's GetText, GetColor, GetNumber and SetJson helpers. Content bundles the
 * three text rows into one PdfDateStampContent and writes them back in a single SetJsonValues
 * call. ApplyStyle does the same for the formatting values carried by a PdfDateStampStyle. Both
 * bulk setters reject null with an InvalidArgument PdfException before anything is written.
 */
using System.IO;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 日付印の注釈（PdfDateStampAnnotation）。
    /// 受信日時印・決裁印などの、文面入りの丸印／四角印です。
    /// 作成は <see cref="PdfPage.CreateDateStampAnnotation"/> から行います。
    /// </summary>
    public sealed class PdfDateStampAnnotation : PdfAnnotation
    {
        /// <summary>中身（上段、日付、下段）を、まとめて受け取る／差し替える</summary>
        /// <remarks>
        /// 上段・日付・下段を、まとめて差し替えるときに使います。
        /// 日付も含めて差し替えるため、
        /// 日付が無い（null）ものに差し替えると、その日付は消えます。
        /// </remarks>
        public PdfDateStampContent Content
        {
            get
            {
                // A new object is built from the three row getters on each read, and it holds only
                // strings, so editing it changes nothing until it is assigned back.
                return new PdfDateStampContent(
                    this.StampTop, this.StampDate, this.StampBottom);
            }
            set
            {
                // Checked here so that the caller gets the library's own InvalidArgument error
                // instead of a NullReferenceException from value.Values() below.
                if (value == null)
                {
                    throw PdfException.Create(
                        PdfErrorCode.InvalidArgument, "日付印の中身が null です。");
                }

                // All three rows are written in one call, and the date is included, so content
                // whose date is null clears a stored date rather than keeping the old one.
                SetJsonValues(value.Values());
            }
        }

        /// <summary>書式（文字色・線・書体・大きさ）を、まとめて適用する</summary>
        /// <remarks>
        /// スタイルが表す書式を反映します。
        /// 中身の日付の有無は変わりません。
        /// </remarks>
        public void ApplyStyle(PdfDateStampStyle style)
        {
            if (style == null)
            {
                throw PdfException.Create(
                    PdfErrorCode.InvalidArgument, "日付印の書式が null です。");
            }

            SetJsonValues(style.Values());
        }

        /// <summary>
        /// Internal, so code outside this assembly cannot construct one and must go through the
        /// page's create method.
        /// </summary>
        internal PdfDateStampAnnotation()
        {
        }

        // ---------------------------------------------------------------
        // 書体・色
        // ---------------------------------------------------------------

        /// <summary>書体の名前</summary>
        public string FontName
        {
            get { return GetText("FontName"); }
            set { SetJson("FontName", AnnotJson.Text(value)); }
        }

        /// <summary>線と文字の色</summary>
        public PdfColor? Color
        {
            get { return GetColor("Color"); }
            set { SetJson("Color", AnnotJson.Color(value)); }
        }

        /// <summary>線の太さ（pt）</summary>
        public double LineWidth
        {
            get { return GetNumber("LineWidth"); }
            set { SetJson("LineWidth", AnnotJson.Number(value)); }
        }

        // ---------------------------------------------------------------
        // 文面
        // ---------------------------------------------------------------

        /// <summary>上段の文面（受信、決裁、受領などの文言）</summary>
        public string StampTop
        {
            // Each row has its own key, which is how Content can rebuild and replace the rows
            // apart from the style values.
            get { return GetText("StampTop"); }
            set { SetJson("StampTop", AnnotJson.Text(value)); }
        }

        /// <summary>中段の日付</summary>
        public string StampDate
        {
            get { return GetText("StampDate"); }
            set { SetJson("StampDate", AnnotJson.Text(value)); }
        }

        /// <summary>下段の文面（上段と対になる文言）</summary>
        public string StampBottom
        {
            get { return GetText("StampBottom"); }
            set { SetJson("StampBottom", AnnotJson.Text(value)); }
        }
    }
}
