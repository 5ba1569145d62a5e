namespace BelvoRo.Pdf2
{
    /// <summary>警告の番号（「W-番号」）。コアから届いた番号のまま持つ。</summary>
    public enum PdfWarningCode
    {
    }
}
