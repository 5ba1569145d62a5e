/*
 * Which password opened a document: None, User or Owner, numbered 0 to 2.
 */
namespace BelvoRo.Pdf2
{
    /// <summary>文書を開いたパスワードの種類。</summary>
    public enum PdfPasswordKind
    {
        None,
        User,
        Owner,
    }
}
