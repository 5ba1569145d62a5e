/*
 * An immutable pair of done and total counts sent to IProgress sinks during long operations,
 * filled by the internal constructor.
 */
namespace BelvoRo.Pdf2
{
    /// <summary>時間のかかる操作の進み具合です。</summary>
    public struct PdfProgress
    {
        /// <summary>済んだ数。</summary>
        public long Done { get; }

        /// <summary>全体の数。</summary>
        public long Total { get; }

        internal PdfProgress(long done, long total)
        {
            Done = done;
            Total = total;
        }
    }
}
