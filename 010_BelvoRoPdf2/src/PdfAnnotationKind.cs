/*
 * Twelve annotation kinds; Other is 0, which is the default of an unset value.
 */
namespace BelvoRo.Pdf2
{
    /// <summary>アノテーションの種類。名前のままコアと行き来する。</summary>
    public enum PdfAnnotationKind
    {
        Other,
        Text,
        Note,
        Line,
        Rectangle,
        Ellipse,
        Polygon,
        Ink,
        Stamp,
        Link,
        TextMarkup,
        DateStamp,
    }
}
