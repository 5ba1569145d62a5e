/*
 * Line end shapes: None (0, the default) or OpenArrow (1).
 */
namespace BelvoRo.Pdf2
{
    /// <summary>線の端の形。名前のままコアへ渡る。</summary>
    public enum PdfLineEnding
    {
        None,
        OpenArrow,
    }
}
