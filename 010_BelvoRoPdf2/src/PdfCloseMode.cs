/*
 * Closing either discards or saves; Discard is 0, the default.
 */
namespace BelvoRo.Pdf2
{
    /// <summary>文書の閉じ方。</summary>
    public enum PdfCloseMode
    {
        Discard,
        Save,
    }
}
