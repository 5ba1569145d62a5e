/*
 * Defines the text-extraction settings, input and result types, plus static helpers that turn them
 * into core arguments and parse the replies back. Args and BuildArgs validate the method and write
 * the region list. BuildArgs also serialises caller-supplied characters by hand, with
 * invariant-culture G17 numbers. FromReply rebuilds each page: the page-wide blocks come first.
 * Then it rebuilds the per-region blocks, each either a full row or an index into those page
 * blocks. Each region's rectangle is taken from the options by position.
 */
using System;
using System.Collections.Generic;
using BelvoRo.Pdf2.Core;

namespace BelvoRo.Pdf2
{
    /// <summary>文字起こしの設定。</summary>
    public sealed class PdfTextOptions
    {
        /// <summary>
        /// 文字起こしに使う方式。
        /// </summary>
        public PdfTextMethod Method { get; set; } = PdfTextMethod.Ver1;

        /// <summary>
        /// 文字起こしの領域の一覧。PdfPageText.Blocks だけが要る場合は空のままにしてください。
        /// </summary>
        public IList<PdfTextRegion> Regions { get { return mRegions; } }

        /// <summary>
        /// 処理中メモを受け取る先（null のときは受け取りません）。
        /// </summary>
        public IProgress<PdfProgress> Progress { get; set; }

        /// <summary>
        /// 中止チェッカー。
        /// </summary>
        public System.Threading.CancellationToken CancellationToken { get; set; }

        /// <summary>
        /// Callers add regions to this list directly. Their order matters, because FromReply pairs
        /// reply regions with these by index.
        /// </summary>
        private readonly List<PdfTextRegion> mRegions = new List<PdfTextRegion>();
    }

    /// <summary>文字起こしの領域1件分の名前と矩形。</summary>
    public sealed class PdfTextRegion
    {
        /// <summary>
        /// 領域1件分の文字起こしの領域を作ります。
        /// </summary>
        public PdfTextRegion()
        {
        }

        /// <summary>
        /// 領域1件分の文字起こしの領域を作ります。
        /// </summary>
        /// <param name="name">名前。</param>
        /// <param name="rect">矩形。</param>
        public PdfTextRegion(string name, PdfRect rect)
        {
            Name = name;
            Rect = rect;
        }

        /// <summary>
        /// 矩形につける名前。この名前で結果を読みます。
        /// </summary>
        public string Name { get; set; }
        /// <summary>
        /// 矩形。
        /// </summary>
        public PdfRect Rect { get; set; }

        /// <summary>
        /// 指定のオブジェクトを文字にして返します。
        /// </summary>
        public override string ToString()
        {
            // A null Name contributes an empty string before the bracketed rectangle.
            return Name + "（" + Rect.ToString() + "）";
        }
    }

    /// <summary>文章を組み立てるもとになる1字とその矩形。</summary>
    public sealed class PdfTextChar
    {
        /// <summary>
        /// 1字を作ります。
        /// </summary>
        public PdfTextChar()
        {
        }

        /// <summary>
        /// 1字を作ります。
        /// </summary>
        /// <param name="text">字。</param>
        /// <param name="box">字の外接矩形。</param>
        public PdfTextChar(string text, PdfRect box)
        {
            Text = text;
            Box = box;
        }

        /// <summary>
        /// 字。
        /// </summary>
        public string Text { get; set; }

        /// <summary>
        /// 字の外接矩形。
        /// </summary>
        public PdfRect Box { get; set; }

        /// <summary>
        /// 字送りの矩形。わからないときは null です。
        /// </summary>
        public PdfRect? AdvanceBox { get; set; }

        /// <summary>
        /// 字の大きさ（pt）。わからないときは 0 です。
        /// </summary>
        public double FontSize { get; set; }

        /// <summary>
        /// 字の向き（度）。
        /// </summary>
        public double Angle { get; set; }

        /// <summary>
        /// 指定のオブジェクトを文字にして返します。
        /// </summary>
        public override string ToString()
        {
            return Text + "（" + Box.ToString() + "）";
        }
    }

    /// <summary>文章のかたまり1件。</summary>
    public sealed class PdfTextBlock
    {
        /// <summary>
        /// 文章のかたまり1件のインスタンスを作ります。
        /// </summary>
        /// <param name="text">文章の字。</param>
        /// <param name="rect">かたまりの四角。</param>
        internal PdfTextBlock(string text, PdfRect rect)
        {
            Text = text;
            Rect = rect;
        }

        /// <summary>
        /// 文章の字。
        /// </summary>
        public string Text { get; }

        /// <summary>
        /// かたまりの四角。
        /// </summary>
        public PdfRect Rect { get; }

        /// <summary>
        /// 指定のオブジェクトを文字にして返します。
        /// </summary>
        public override string ToString()
        {
            return Text + "（" + Rect.ToString() + "）";
        }
    }

    /// <summary>文章の領域1件。</summary>
    public sealed class PdfTextRegionResult
    {
        /// <summary>
        /// 領域1件分のインスタンスを作ります。
        /// </summary>
        /// <param name="name">名前。</param>
        /// <param name="rect">領域。</param>
        /// <param name="blocks">領域内のかたまり。</param>
        internal PdfTextRegionResult(string name, PdfRect rect, PdfTextBlock[] blocks)
        {
            Name = name;
            Rect = rect;
            Blocks = blocks;
            // Texts is built once here as a parallel array, so Texts[i] equals Blocks[i].Text.
            string[] texts = new string[blocks.Length];
            for (int i = 0; i < blocks.Length; i++) { texts[i] = blocks[i].Text; }
            Texts = texts;
        }

        /// <summary>
        /// 名前。
        /// </summary>
        public string Name { get; }

        /// <summary>
        /// 領域。
        /// </summary>
        public PdfRect Rect { get; }

        /// <summary>
        /// 領域内に入るかたまり。
        /// </summary>
        public IReadOnlyList<PdfTextBlock> Blocks { get; }

        /// <summary>
        /// 領域内のかたまりの文章の字の配列。
        /// </summary>
        public IReadOnlyList<string> Texts { get; }
    }

    /// <summary>1ページ分の文字起こしの結果。</summary>
    public sealed class PdfPageText
    {
        /// <summary>
        /// ページの文章1件のインスタンスを作ります。
        /// </summary>
        /// <param name="pageIndex">0 始まりのページの番号。</param>
        /// <param name="method">方式。</param>
        /// <param name="isUnreadable">文章が読めなかったなら true。</param>
        /// <param name="blocks">文章のかたまり。</param>
        /// <param name="regions">領域の結果。</param>
        internal PdfPageText(int pageIndex, PdfTextMethod method, bool isUnreadable, PdfTextBlock[] blocks, PdfTextRegionResult[] regions)
        {
            PageIndex = pageIndex;
            Method = method;
            IsUnreadable = isUnreadable;
            Blocks = blocks;
            Regions = regions;
        }

        /// <summary>
        /// 0 始まりのページの番号。
        /// </summary>
        public int PageIndex { get; }
        /// <summary>
        /// 方式。
        /// </summary>
        public PdfTextMethod Method { get; }
        /// <summary>
        /// 文章が読めなかったなら true。
        /// </summary>
        public bool IsUnreadable { get; }
        /// <summary>
        /// 文章のかたまりの一覧（ページ全体）。
        /// </summary>
        public IReadOnlyList<PdfTextBlock> Blocks { get; }
        /// <summary>
        /// 領域の結果。
        /// </summary>
        public IReadOnlyList<PdfTextRegionResult> Regions { get; }

        internal static JsonArgs Args(IEnumerable<int> indexes, PdfTextOptions options)
        {
            var args = new JsonArgs();
            // Indexes are copied and checked before anything is sent, and any negative index
            // throws, so {0, -1} fails. A null sequence sends no index list, while an empty one
            // sends an empty list.
            if (indexes != null)
            {
                var list = new List<long>();
                foreach (int i in indexes) { list.Add(i); }
                if (list.Exists(delegate (long i) { return i < 0; }))
                {
                    throw PdfException.Create(PdfErrorCode.IndexOutOfRange, "（ページの番号は 0 始まり）");
                }
                args.AddNumbers("indexes", list);
            }
            // The method is checked after the indexes, so a bad index is reported first.
            if (options.Method != PdfTextMethod.Ver1 && options.Method != PdfTextMethod.Ver2)
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument,
                    "方式が正しくありません。指定された値 [" + options.Method.ToString() + "]");
            }
            // The enum's numeric value is sent, not its name.
            args.Add("method", (long)options.Method);
            AddRegions(args, options);
            return args;
        }

        internal static JsonArgs BuildArgs(IEnumerable<PdfTextChar> chars, PdfTextOptions options)
        {
            var args = new JsonArgs();
            // Characters are serialised before the method is checked, so a missing text or a NaN
            // coordinate is reported ahead of a bad method.
            args.AddRaw("chars", CharsJson(chars));
            if (options.Method != PdfTextMethod.Ver1 && options.Method != PdfTextMethod.Ver2)
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument,
                    "方式が正しくありません。指定された値 [" + options.Method.ToString() + "]");
            }
            args.Add("method", (long)options.Method);
            AddRegions(args, options);
            return args;
        }

        /// <summary>字の並びを core の引数の JSON にします。数値はカルチャーに依らない書き方にします。</summary>
        internal static string CharsJson(IEnumerable<PdfTextChar> chars)
        {
            if (chars == null)
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument, "字の並び（chars）がありません。");
            }
            var builder = new System.Text.StringBuilder("[");
            int count = 0;
            foreach (PdfTextChar c in chars)
            {
                count++;
                // count is one-based in the message, so a null third item reports 3. An empty text
                // is rejected just like a null one.
                if (c == null || string.IsNullOrEmpty(c.Text))
                {
                    throw PdfException.Create(PdfErrorCode.InvalidArgument,
                        count.ToString(System.Globalization.CultureInfo.InvariantCulture) + " 番目の字に文字がありません。");
                }
                if (count > 1) { builder.Append(','); }
                builder.Append("{\"text\":").Append(MiniJson.Quote(c.Text))
                    .Append(",\"box\":").Append(RectJson(c.Box));
                // Optional keys appear only when they carry information: advance when set, size
                // when positive, angle when nonzero. A size of 0 or an angle of 0 leaves the key
                // out.
                if (c.AdvanceBox.HasValue)
                {
                    builder.Append(",\"advance\":").Append(RectJson(c.AdvanceBox.Value));
                }
                if (c.FontSize > 0) { builder.Append(",\"size\":").Append(Number(c.FontSize)); }
                if (c.Angle != 0) { builder.Append(",\"angle\":").Append(Number(c.Angle)); }
                builder.Append('}');
            }
            return builder.Append(']').ToString();
        }

        private static string RectJson(PdfRect r)
        {
            // Rectangles go out as a four-number array in the order x, y, width, height.
            return "[" + Number(r.X) + "," + Number(r.Y) + "," + Number(r.Width) + "," + Number(r.Height) + "]";
        }

        private static void AddRegions(JsonArgs args, PdfTextOptions options)
        {
            // With no regions the key is omitted altogether.
            if (options.Regions.Count > 0)
            {
                var builder = new System.Text.StringBuilder("[");
                for (int i = 0; i < options.Regions.Count; i++)
                {
                    PdfTextRegion r = options.Regions[i];
                    // Only a null region or a null name is rejected; an empty name is sent as is.
                    // The position in the message is one-based.
                    if (r == null || r.Name == null)
                    {
                        throw PdfException.Create(PdfErrorCode.InvalidArgument,
                            (i + 1).ToString(System.Globalization.CultureInfo.InvariantCulture) + " 番目の領域に名前がありません。");
                    }
                    if (i > 0) { builder.Append(','); }
                    builder.Append("{\"name\":").Append(MiniJson.Quote(r.Name))
                        .Append(",\"rect\":[").Append(Number(r.Rect.X)).Append(',')
                        .Append(Number(r.Rect.Y)).Append(',').Append(Number(r.Rect.Width)).Append(',')
                        .Append(Number(r.Rect.Height)).Append("]}");
                }
                args.AddRaw("regions", builder.Append(']').ToString());
            }
        }

        private static string Number(double v)
        {
            // NaN and infinities throw because JSON has no number form for them.
            if (double.IsNaN(v) || double.IsInfinity(v))
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument,
                    "矩形・字の大きさ・向きが数ではありません。指定された値 [" + v.ToString(System.Globalization.CultureInfo.InvariantCulture) + "]");
            }
            // G17 gives enough digits to round-trip the double, and the invariant culture fixes
            // the dot as the decimal separator, so 0.1 is written as 0.10000000000000001.
            return v.ToString("G17", System.Globalization.CultureInfo.InvariantCulture);
        }

        internal static PdfPageText[] FromReply(Dictionary<string, object> r, PdfTextOptions options)
        {
            var pages = Json.List(r, "pages");
            var result = new PdfPageText[pages.Count];
            for (int i = 0; i < pages.Count; i++)
            {
                var page = pages[i] as Dictionary<string, object>;
                var raw = Json.List(page, "blocks");
                var blocks = new PdfTextBlock[raw.Count];
                for (int k = 0; k < raw.Count; k++)
                {
                    blocks[k] = BlockOf(raw[k]);
                }
                var regionsRaw = Json.List(page, "regions");
                var regions = new PdfTextRegionResult[regionsRaw.Count];
                for (int x = 0; x < regionsRaw.Count; x++)
                {
                    var one = regionsRaw[x] as Dictionary<string, object>;
                    var rawBlocks = Json.List(one, "blocks");
                    var indexed = new PdfTextBlock[rawBlocks.Count];
                    for (int k = 0; k < rawBlocks.Count; k++)
                    {
                        // A region entry is either a full row, parsed like a page block, or a
                        // number indexing the page's blocks. A non-long entry, or an index outside
                        // 0 to blocks.Length-1, becomes an empty block at 0,0,0,0; for example,
                        // index 5 with three page blocks gives an empty block.
                        if (rawBlocks[k] is List<object>) { indexed[k] = BlockOf(rawBlocks[k]); }
                        else
                        {
                            long n = rawBlocks[k] is long ? (long)rawBlocks[k] : -1;
                            indexed[k] = n >= 0 && n < blocks.Length ? blocks[n] : new PdfTextBlock("", new PdfRect(0, 0, 0, 0));
                        }
                    }
                    // The rectangle is not read from the reply but from options.Regions at the
                    // same position, and regions beyond that count get an empty rectangle. The
                    // name comes from the reply.
                    PdfRect rect = x < options.Regions.Count ? options.Regions[x].Rect : new PdfRect(0, 0, 0, 0);
                    regions[x] = new PdfTextRegionResult(Json.String(one, "name"), rect, indexed);
                }
                // Index, method and unreadable come from the page object, and the method number is
                // cast straight to PdfTextMethod.
                result[i] = new PdfPageText(
                    (int)Json.Long(page, "index"),
                    (PdfTextMethod)Json.Long(page, "method"),
                    Json.Bool(page, "unreadable"),
                    blocks, regions);
            }
            return result;
        }

        private static PdfTextBlock BlockOf(object item)
        {
            // Expects a row of text, x, y, width and height. Anything that is not a list of at
            // least five items gives an empty block, a non-string text becomes an empty string,
            // and items past the fifth are ignored.
            var row = item as List<object>;
            if (row == null || row.Count < 5)
            {
                return new PdfTextBlock("", new PdfRect(0, 0, 0, 0));
            }
            return new PdfTextBlock(row[0] as string ?? "",
                new PdfRect(Json.Double(row[1]), Json.Double(row[2]), Json.Double(row[3]), Json.Double(row[4])));
        }
    }

    /// <summary>文章の層を付ける・黒塗りする結果。</summary>
    public sealed class PdfTextLayerResult
    {
        /// <summary>
        /// 文章の層を付ける結果1件のインスタンスを作ります。
        /// </summary>
        /// <param name="chars">付けた字数。</param>
        /// <param name="spaces">見えない空白として入れた空白の数。</param>
        /// <param name="blocks">文章のかたまりの数。</param>
        internal PdfTextLayerResult(int chars, int spaces, int blocks)
        {
            Chars = chars;
            Spaces = spaces;
            Blocks = blocks;
        }

        /// <summary>付けた字数。</summary>
        public int Chars { get; }
        /// <summary>見えない空白として入れた空白の数。</summary>
        public int Spaces { get; }
        /// <summary>文章のかたまりの数。</summary>
        public int Blocks { get; }

        /// <summary>
        /// 指定のオブジェクトを文字にして返します。
        /// </summary>
        public override string ToString()
        {
            // Counts are formatted with the invariant culture, so the digits do not depend on the
            // current culture.
            return "字 " + Chars.ToString(System.Globalization.CultureInfo.InvariantCulture)
                + "・空白 " + Spaces.ToString(System.Globalization.CultureInfo.InvariantCulture)
                + "・かたまり " + Blocks.ToString(System.Globalization.CultureInfo.InvariantCulture);
        }
    }
}
