namespace BelvoRo.Pdf2
{
    /// <summary>線の種類（実線か破線）。</summary>
    public enum PdfLineStyle
    {
        Solid,
        Dashed,
    }
}
