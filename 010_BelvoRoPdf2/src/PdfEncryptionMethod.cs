/*
 * Encryption method: None (0, the default), Rc4 or Aes.
 */
namespace BelvoRo.Pdf2
{
    /// <summary>暗号化の方式。</summary>
    public enum PdfEncryptionMethod
    {
        None,
        Rc4,
        Aes,
    }
}
