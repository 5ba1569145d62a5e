/*
 * Every failure number is set explicitly, so the E-number sent with a message stays the same even
 * if members are reordered. ModuleNotFound and ModuleTerminated share the values 902 and 904 with
 * CoreMismatch and ModuleCrashed. A received number therefore cannot tell those names apart, and
 * turning it back into text may give either name.
 */
namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 失敗の番号。番号はコアとの間でそのまま行き来する（メッセージの「E-番号」）。
    /// 1〜 は引数と状態、201〜 はファイル、301〜 は PDF、901〜 はコアと子プロセス。
    /// </summary>
    public enum PdfErrorCode
    {
        InvalidArgument = 1,
        IndexOutOfRange = 2,
        InvalidFileName = 3,
        InvalidOperation = 4,
        KeyInUse = 5,
        DocumentClosed = 6,
        Detached = 7,
        PropertyNotFound = 8,
        AttributeNotFound = 9,
        Canceled = 10,

        FileNotFound = 201,
        FileAccessDenied = 202,
        FileLocked = 203,
        FileOpenTimeout = 204,

        InvalidPdf = 301,
        PasswordRequired = 302,
        PermissionDenied = 303,
        PdfiumLoadFailed = 311,
        PdfiumFormatError = 312,
        PdfiumPasswordError = 313,

        /// <summary>コアの応答に使える失敗の中身がないときもこの番号。</summary>
        Internal = 901,
        CoreMismatch = 902,
        ModuleStartFailed = 903,
        ModuleCrashed = 904,
        ModuleStalled = 905,

        /// <summary>互換層（Compat）の名前。子プロセスの exe が見つからない＝<see cref="CoreMismatch"/>。</summary>
        ModuleNotFound = CoreMismatch,
        /// <summary>互換層（Compat）の名前。子プロセスが終わった＝<see cref="ModuleCrashed"/>。</summary>
        ModuleTerminated = ModuleCrashed,
    }
}
