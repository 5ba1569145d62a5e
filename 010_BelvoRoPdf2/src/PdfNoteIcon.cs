/*
 * Note icon shape, with Note (value 0) as its only member.
 */
namespace BelvoRo.Pdf2
{
    /// <summary>ノートのアイコンの形。</summary>
    public enum PdfNoteIcon
    {
        Note,
    }
}
