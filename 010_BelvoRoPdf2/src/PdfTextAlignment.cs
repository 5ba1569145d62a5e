/*
 * Line alignment, with Left (value 0) as its only member.
 */
namespace BelvoRo.Pdf2
{
    /// <summary>行の寄せ。</summary>
    public enum PdfTextAlignment
    {
        Left,
    }
}
