/*
 * Settings for writing a document and the result returned afterwards. PdfSaveResult always exposes
 * a non-null Warnings list, using an empty one when none is given. NotWritten describes a save
 * that wrote nothing: no mode and size zero.
 */
using System;
using System.Collections.Generic;
using System.Threading;

namespace BelvoRo.Pdf2
{
    /// <summary>文書を書き出すときの指定です。</summary>
    public sealed class PdfSaveOptions
    {
        /// <summary>書き出しの形。</summary>
        public PdfSaveMode Mode { get; set; }

        /// <summary>同じ名前のファイルがあるときに上書きするか。</summary>
        public bool Overwrite { get; set; }

        /// <summary>進み具合の知らせ先。</summary>
        public IProgress<PdfProgress>? Progress { get; set; }

        /// <summary>取り消しの合図。</summary>
        public CancellationToken CancellationToken { get; set; }

        /// <summary>更新の日時を書き換えるか（既定は true）。</summary>
        public bool UpdateModifiedDate { get; set; } = true;
    }

    /// <summary>文書を書き出した結果です。</summary>
    public sealed class PdfSaveResult
    {
        /// <summary>書き出したか。</summary>
        public bool Written { get; }

        /// <summary>書き出しの形（書き出さなかったときは null）。</summary>
        public PdfSaveMode? Mode { get; }

        /// <summary>書き出したファイルの大きさ（バイト）。</summary>
        public long Size { get; }

        /// <summary>書き出しのときの警告。</summary>
        public IReadOnlyList<PdfWarning> Warnings { get; }

        internal PdfSaveResult(bool written, PdfSaveMode? mode, long size, IReadOnlyList<PdfWarning>? warnings)
        {
            Written = written;
            Mode = mode;
            Size = size;
            // Callers can enumerate Warnings, as Import does with AddWarnings, without checking
            // for null.
            Warnings = warnings ?? new List<PdfWarning>();
        }

        internal static PdfSaveResult NotWritten()
        {
            return new PdfSaveResult(false, null, 0L, null);
        }
    }
}
