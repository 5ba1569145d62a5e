/*
 * Flags for bits one through eight. All = 0xFF sets every flag at once, and Print | Copy gives
 * 0x05.
 */
using System;

namespace BelvoRo.Pdf2
{
    /// <summary>文書の権限（下の 8 ビット）。</summary>
    [Flags]
    public enum PdfPermissions
    {
        None = 0,
        Print = 0x01,
        Modify = 0x02,
        Copy = 0x04,
        Annotate = 0x08,
        FillForms = 0x10,
        Accessibility = 0x20,
        Assemble = 0x40,
        PrintHighQuality = 0x80,
        All = 0xFF,
    }
}
