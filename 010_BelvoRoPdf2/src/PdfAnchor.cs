/*
 * Anchor point for moves; TopLeft is its only member.
 */
namespace BelvoRo.Pdf2
{
    /// <summary>動かすときに合わせる点。名前のままコアへ渡る。</summary>
    public enum PdfAnchor
    {
        TopLeft,
    }
}
