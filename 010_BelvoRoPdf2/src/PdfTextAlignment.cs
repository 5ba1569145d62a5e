namespace BelvoRo.Pdf2
{
    /// <summary>行の寄せ（左・中央・右）。</summary>
    public enum PdfTextAlignment
    {
        Left,
        Center,
        Right,
    }
}
