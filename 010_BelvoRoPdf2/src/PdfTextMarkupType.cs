namespace BelvoRo.Pdf2
{
    /// <summary>文字のマーカーの種類（ハイライト・下線・取り消し線・波線）。</summary>
    public enum PdfTextMarkupType
    {
        Highlight,
        Underline,
        StrikeOut,
        Squiggly,
    }
}
