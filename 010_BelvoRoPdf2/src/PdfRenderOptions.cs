/*
 * Holds rendering settings and turns them into core command arguments. Args resolves the output
 * folder, checks the dpi and the format, maps the format to a lowercase name, rejects negative
 * page indexes and writes every setting into one JsonArgs. FromReply reads the reply's pages list
 * back into PdfRenderedPage objects with file paths and pixel sizes.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Threading;
using BelvoRo.Pdf2.Core;

namespace BelvoRo.Pdf2
{
    /// <summary>ページを画像に書き出すときの指定です。</summary>
    public sealed class PdfRenderOptions
    {
        /// <summary>文字をなめらかにするか。</summary>
        public bool SmoothText { get; set; }

        /// <summary>画像をなめらかにするか。</summary>
        public bool SmoothImage { get; set; }

        /// <summary>線をなめらかにするか。</summary>
        public bool SmoothPath { get; set; }

        /// <summary>注釈も描くか。</summary>
        public bool Annotations { get; set; }

        /// <summary>書き出す形。</summary>
        public PdfRenderFormat Format { get; set; }

        /// <summary>同じ名前のファイルがあるときに上書きするか。</summary>
        public bool Overwrite { get; set; }

        /// <summary>進み具合の知らせ先。</summary>
        public IProgress<PdfProgress>? Progress { get; set; }

        /// <summary>取り消しの合図。</summary>
        public CancellationToken CancellationToken { get; set; }

        /// <summary>解像度（dpi。既定は 144）。</summary>
        public double Dpi { get; set; } = 144d;
    }

    /// <summary>画像に書き出したページです。</summary>
    public sealed class PdfRenderedPage
    {
        internal PdfRenderedPage(int index, string path, int width, int height)
        {
            Index = index;
            Path = path;
            Width = width;
            Height = height;
        }

        /// <summary>ページの番号（0 始まり）。</summary>
        public int Index { get; }

        /// <summary>書き出したファイル。</summary>
        public string Path { get; }

        /// <summary>画像の幅（ピクセル）。</summary>
        public int Width { get; }

        /// <summary>画像の高さ（ピクセル）。</summary>
        public int Height { get; }

        /// <summary>「3 ページ目 → ファイル（幅 × 高さ）」のような読み方を返します。</summary>
        public override string ToString()
        {
            // Formats with the invariant culture, so numbers print the same on every machine.
            return string.Format(CultureInfo.InvariantCulture, "{0} ページ目 → {1}（{2} × {3}）", Index + 1, Path, Width, Height);
        }

        // 書き出しの指定の組み立てと点検。
        internal static JsonArgs Args(IEnumerable<int>? indexes, string folder, PdfRenderOptions options)
        {
            string full = PdfSession.FullPath(folder, "書き出し先のフォルダがありません。");
            // Only NaN and infinity are rejected in this method.
            if (double.IsNaN(options.Dpi) || double.IsInfinity(options.Dpi)) throw PdfException.Create(PdfErrorCode.InvalidArgument, "dpi は 0 より大きく 2400 以下で指定してください。指定された値 [" + options.Dpi.ToString(CultureInfo.InvariantCulture) + "]");
            string format;
            switch (options.Format)
            {
                case PdfRenderFormat.Png:
                    format = "png";
                    break;
                case PdfRenderFormat.Bgra:
                    format = "bgra";
                    break;
                case PdfRenderFormat.Tiff:
                    format = "tiff";
                    break;
                // Any value outside the three listed formats, for example one cast from an
                // integer, throws InvalidArgument.
                default:
                    throw PdfException.Create(PdfErrorCode.InvalidArgument, "書き出す形が正しくありません。指定された値 [" + options.Format + "]");
            }
            JsonArgs args = new JsonArgs();
            // Null indexes leave the key out of the arguments entirely.
            if (indexes != null)
            {
                List<long> ids = new List<long>();
                foreach (int i in indexes) { ids.Add(i); }
                // Indexes are checked only after all have been copied, so one negative value
                // anywhere throws and nothing is sent.
                if (ids.Exists(i => i < 0)) throw PdfException.Create(PdfErrorCode.IndexOutOfRange, "（ページの番号は 0 始まり）");
                args.AddNumbers("indexes", ids);
            }
            // Written raw with the round-trip "R" format and invariant culture, so a value like
            // 150.5 goes out as a JSON number with a dot, whatever the current culture.
            args.AddRaw("dpi", options.Dpi.ToString("R", CultureInfo.InvariantCulture));
            args.Add("smooth_text", options.SmoothText);
            args.Add("smooth_image", options.SmoothImage);
            args.Add("smooth_path", options.SmoothPath);
            args.Add("annotations", options.Annotations);
            args.Add("format", format);
            args.Add("folder", full);
            args.Add("overwrite", options.Overwrite);
            return args;
        }

        // コアの応答（pages）から書き出したページの並びを作る。
        internal static IReadOnlyList<PdfRenderedPage> FromReply(Dictionary<string, object?> reply)
        {
            List<PdfRenderedPage> pages = new List<PdfRenderedPage>();
            // Each entry is cast to a dictionary. Index, width and height are narrowed from long
            // to int.
            foreach (Dictionary<string, object?> p in Json.List(reply, "pages"))
            {
                pages.Add(new PdfRenderedPage(
                    (int)Json.Long(p, "index"),
                    Json.String(p, "path"),
                    (int)Json.Long(p, "width"),
                    (int)Json.Long(p, "height")));
            }
            return pages;
        }
    }
}
