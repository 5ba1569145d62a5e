namespace BelvoRo.Pdf2
{
    /// <summary>文字起こしの方式。番号のままコアへ渡る。</summary>
    public enum PdfTextMethod
    {
        Ver1 = 1,
        Ver2 = 2,
        /// <summary><see cref="Ver1"/> の別名（字の並びのまま）。</summary>
        Glyphs = Ver1,
        /// <summary><see cref="Ver1"/> の別名。</summary>
        Plain = Ver1,
        /// <summary><see cref="Ver2"/> の別名（かたまりに組み立てる）。</summary>
        Structured = Ver2,
        /// <summary><see cref="Ver2"/> の別名。</summary>
        Layered = Ver2,
    }
}
