namespace BelvoRo.Pdf2
{
    /// <summary>文書の開き方。</summary>
    public enum PdfOpenMode
    {
        Read,
        ReadWrite,
        /// <summary><see cref="Read"/> の別名。</summary>
        ReadOnly = Read,
    }
}
