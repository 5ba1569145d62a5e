/*
 * Line style, with Solid (value 0) as its only member.
 */
namespace BelvoRo.Pdf2
{
    /// <summary>線の種類。</summary>
    public enum PdfLineStyle
    {
        Solid,
    }
}
