namespace BelvoRo.Pdf2
{
    /// <summary>アノテーションの直せる深さ。コアから届いた名前で読む。</summary>
    public enum PdfEditLevel
    {
    }
}
