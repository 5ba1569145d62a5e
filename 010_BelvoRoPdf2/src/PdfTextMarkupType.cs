/*
 * Text markup kind, with Highlight (value 0) as its only member.
 */
namespace BelvoRo.Pdf2
{
    /// <summary>文字のマーカーの種類。</summary>
    public enum PdfTextMarkupType
    {
        Highlight,
    }
}
