/*
 * Write-out mode: Auto (0, the default), Rewrite or Incremental.
 */
namespace BelvoRo.Pdf2
{
    /// <summary>書き出しの形。</summary>
    public enum PdfSaveMode
    {
        Auto,
        Rewrite,
        Incremental,
    }
}
