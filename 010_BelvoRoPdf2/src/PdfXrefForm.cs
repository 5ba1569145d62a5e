/*
 * Cross-reference form: Table, Stream, Hybrid or Rebuilt, numbered 0 to 3.
 */
namespace BelvoRo.Pdf2
{
    /// <summary>相互参照の形。</summary>
    public enum PdfXrefForm
    {
        Table,
        Stream,
        Hybrid,
        Rebuilt,
    }
}
