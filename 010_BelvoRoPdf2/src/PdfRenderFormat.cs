/*
 * Image format for rendered pages: Png (0, the default), Bgra or Tiff.
 */
namespace BelvoRo.Pdf2
{
    /// <summary>ページを書き出す画像の形。</summary>
    public enum PdfRenderFormat
    {
        Png,
        Bgra,
        Tiff,
    }
}
