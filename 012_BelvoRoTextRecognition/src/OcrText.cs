/*
 * Turns a cloud OCR result, given in image pixels with four-corner quads, into page-space text
 * blocks, table structures and raw line and word boxes, dividing every coordinate by the caller's
 * per-axis scale. Compose is the main path: it first records each table cell's rectangle under a
 * "table,row,col" key, then walks the OCR lines, sends each character either to one page-wide list
 * or to a per-cell list, and calls the caller's builder twice, once for the page-wide characters
 * and once for all cell characters with one named region per cell. RawLines skips that builder and
 * reports lines and space-separated words as they came back. TextLayer holds the shared rounding,
 * option and block-conversion helpers, and the remaining classes are result and option holders.
 */
using System;
using System.Collections.Generic;
using System.Text;

using BelvoRo.Pdf2;

namespace BelvoRo.TextRecognition
{
    /// <summary>
    /// クラウド OCR が返した認識結果から、テキストのブロックと表を組み立てます。<br />
    /// OCR 結果は画像ピクセル・クォッド単位で返るので、ここで pt に直し、
    /// クォッドを外接矩形（テーブルセルでは内側の矩形）にします。
    /// </summary>
    public static class OcrText
    {
        /// <summary>
        /// Default crop margin, shared by ReadArea's optional parameter and the OcrPageOptions
        /// constructor, so both start from the same value.
        /// </summary>
        public const double DefaultMargin = 10.0;

        /// <summary>画像サイズ・解像度・囲い・余白から、OCR に送る切り出し範囲（整数）を出します。囲いなしなら null（全体）です。</summary>
        public static int[] ReadArea(double[] aRect, double aW, double aH, double aSx, double aSy, double aMargin = DefaultMargin)
        {
            // With no enclosing rectangle the caller gets null, meaning the whole image is sent.
            if (aRect == null) { return null; }
            // Grows the rectangle by the margin on every side and clamps to 0..aW and 0..aH before
            // scaling, so the crop never starts before the image origin or runs past its size.
            double l = Math.Max(0, aRect[0] - aMargin), t = Math.Max(0, aRect[1] - aMargin);
            double r = Math.Min(aW, aRect[0] + aRect[2] + aMargin), b = Math.Min(aH, aRect[1] + aRect[3] + aMargin);
            // Floors the origin and ceils the size so the pixel crop covers the whole region; e.g.
            // rect {100,50,200,40}, margin 10, aW 595, aH 842, scale 2 gives l=90, t=40, r=310,
            // b=100 and the result {180,80,440,120}.
            return new int[] { (int)Math.Floor(l * aSx), (int)Math.Floor(t * aSy), (int)Math.Ceiling((r - l) * aSx), (int)Math.Ceiling((b - t) * aSy) };
        }

        /// <summary>囲いの左上がページの外なら true。</summary>
        public static bool OutsidePage(double[] aRect, double aW, double aH)
        {
            // Only the top-left corner is tested, so a rectangle that starts inside and runs past
            // the page edge still returns false; a null rectangle also returns false.
            return aRect != null && (aRect[0] >= aW || aRect[1] >= aH);
        }

        /// <summary>
        /// Coordinates from aResult are divided by aSx and aSy; aRect is in the same output space
        /// and, when given, limits both the page-wide build and each cell's region; aTables decides
        /// whether cells are collected at all.
        /// </summary>
        public static OcrPageText Compose(OcrResult aResult, double aSx, double aSy, double[] aRect,
                                          bool aTables, TextBuilder aBuild)
        {
            if (aResult == null) { throw new ArgumentNullException("aResult"); }
            if (aBuild == null) { throw new ArgumentNullException("aBuild"); }
            // Maps each cell key "tableIndex,row,col" to its scaled inner rectangle; OCR lines
            // name their cell with the same string, and the key is later reused as the region name
            // and the TextBlock.Cell value.
            Dictionary<string, double[]> texts = new Dictionary<string, double[]>(StringComparer.Ordinal);
            List<TextTable> tables = null;
            if (aTables)
            {
                tables = new List<TextTable>();
                // A null Tables list is treated as no tables.
                foreach (OcrTable tb in (aResult.Tables ?? new List<OcrTable>()))
                {
                    List<TextCell> cells = new List<TextCell>();
                    foreach (OcrCell c in tb.Cells)
                    {
                        double[] q = QuadBox(c.Quad);
                        // The inner rectangle keeps characters away from ruling lines; when the
                        // quad is short or its inner box is empty, the bounding box is used
                        // instead.
                        double[] inner = QuadInner(c.Quad) ?? q;
                        // A repeated key overwrites the earlier rectangle, so the last cell with
                        // that key wins.
                        texts[tb.Index + "," + c.Row + "," + c.Col] = new double[] { inner[0] / aSx, inner[1] / aSy, inner[2] / aSx, inner[3] / aSy };
                        // The reported cell uses the outer bounding box, rounded to two decimals,
                        // while the key map keeps the unrounded inner box used for placing text.
                        cells.Add(new TextCell { Row = c.Row, Col = c.Col, RowSpan = c.RowSpan, ColSpan = c.ColSpan, Text = c.Text, Empty = c.Empty,
                                                 X = TextLayer.Round2(q[0] / aSx), Y = TextLayer.Round2(q[1] / aSy),
                                                 Width = TextLayer.Round2(q[2] / aSx), Height = TextLayer.Round2(q[3] / aSy) });
                    }
                    tables.Add(new TextTable { Index = tb.Index, Rows = tb.Rows, Cols = tb.Cols, Cells = cells });
                }
            }
            // Characters not in any known cell go into whole; each cell gets its own list in
            // cellChars.
            List<PdfTextChar> whole = new List<PdfTextChar>();
            Dictionary<string, List<PdfTextChar>> cellChars = new Dictionary<string, List<PdfTextChar>>(StringComparer.Ordinal);
            // Both maps are keyed by the list object itself, so lines written into the same list
            // share this state: the last non-space character placed and whether that line was a
            // multi-character horizontal one.
            Dictionary<List<PdfTextChar>, PdfTextChar> cellLast = new Dictionary<List<PdfTextChar>, PdfTextChar>();
            Dictionary<List<PdfTextChar>, bool> cellKeep = new Dictionary<List<PdfTextChar>, bool>();
            int words = 0, symbols = 0;
            foreach (OcrLine l in aResult.Lines)
            {
                bool vertical = l.Vertical;
                string cell = l.Cell;
                double[] cellRect = null;
                // A cell key with no recorded rectangle, which is every key when aTables is false,
                // sends the line to the page-wide list.
                if (cell != null && !texts.TryGetValue(cell, out cellRect)) { cell = null; }
                List<PdfTextChar> lineChars = whole;
                if (cell != null && !cellChars.TryGetValue(cell, out lineChars))
                {
                    lineChars = new List<PdfTextChar>();
                    cellChars[cell] = lineChars;
                }
                // Counts characters that are non-empty, not a single space and have a positive
                // size, to decide whether this line is substantial.
                int real = 0;
                foreach (OcrChar oc in l.Chars)
                {
                    if (String.IsNullOrEmpty(oc.Text) || oc.Text == " " || oc.Width <= 0 || oc.Height <= 0) { continue; }
                    real++;
                }
                // Only horizontal lines with at least two such characters count; e.g. a vertical
                // line or a one-letter line does not.
                bool vital = (!vertical) && (real >= 2);
                bool vitalHad = false;
                bool vitalFirst = true;
                PdfTextChar vitalLast = null;
                foreach (OcrChar c in l.Chars)
                {
                    string t = c.Text;
                    if (String.IsNullOrEmpty(t)) { continue; }
                    // Width and height are scaled too, and a character that ends up with no size
                    // is dropped.
                    double x = c.X / aSx, y = c.Y / aSy, w = c.Width / aSx, h = c.Height / aSy;
                    if (w <= 0 || h <= 0) { continue; }
                    // For cell text, the character is nudged so its centre sits inside the cell.
                    if (cellRect != null) { KeepInside(cellRect, ref x, ref y, w, h); }
                    // Font size comes from the character's height, or its width on vertical lines,
                    // divided by 25.4 and times 72.
                    double sz = (vertical ? w : h) / 25.4 * 72.0;
                    // Runs once per line, on the first character that passed the filters above,
                    // even when that character is a space.
                    if (vitalFirst)
                    {
                        vitalFirst = false;
                        PdfTextChar prev;
                        // Separates this line from the previous line written into the same list
                        // with one space, placed on the previous line's last character, when
                        // either line is substantial; two single-character vertical lines in one
                        // cell are joined with no space.
                        if (cellLast.TryGetValue(lineChars, out prev) && (vital || cellKeep[lineChars]))
                        {
                            lineChars.Add(new PdfTextChar(" ", prev.Box) { FontSize = prev.FontSize });
                        }
                    }
                    // A space ends the current word, so the next non-space character starts a new
                    // one.
                    if (t == " ")
                    {
                        vitalHad = false;
                        lineChars.Add(new PdfTextChar(" ", new PdfRect(x, y, w, h)) { FontSize = sz });
                    }
                    else
                    {
                        // Words counts runs of non-space characters and symbols counts their
                        // characters; e.g. "ab cd" adds 2 words and 4 symbols.
                        if (!vitalHad)
                        {
                            words++;
                            vitalHad = true;
                        }
                        symbols++;
                        vitalLast = new PdfTextChar(t, new PdfRect(x, y, w, h)) { FontSize = sz };
                        lineChars.Add(vitalLast);
                    }
                }
                // A line with no non-space character leaves the previous line's state in place, so
                // the next line still separates against the older last character.
                if (vitalLast != null) { cellLast[lineChars] = vitalLast; cellKeep[lineChars] = vital; }
            }
            List<TextBlock> blocks = new List<TextBlock>();
            if (whole.Count > 0)
            {
                // The builder gets only page-wide characters; with aRect the options carry one
                // region, and Blocks then takes that region's blocks instead of the whole page's.
                PdfPageText built = aBuild(whole, TextLayer.Options(aRect));
                blocks.AddRange(TextLayer.Blocks(built, aRect != null));
            }
            if (cellChars.Count > 0)
            {
                // Second build: one region per cell, named by the cell key, so the builder sorts
                // the combined characters back into cells.
                PdfTextOptions o = new PdfTextOptions { Method = PdfTextMethod.Plain };
                List<PdfTextChar> inCell = new List<PdfTextChar>();
                foreach (KeyValuePair<string, List<PdfTextChar>> kv in cellChars)
                {
                    double[] ct = texts[kv.Key];
                    // Clips the cell rectangle to aRect; a cell left with no area is skipped and
                    // its characters are not passed to the builder.
                    double l = ct[0], t = ct[1], r = ct[0] + ct[2], b = ct[1] + ct[3];
                    if (aRect != null)
                    {
                        l = Math.Max(l, aRect[0]); t = Math.Max(t, aRect[1]);
                        r = Math.Min(r, aRect[0] + aRect[2]); b = Math.Min(b, aRect[1] + aRect[3]);
                    }
                    if (r - l <= 0 || b - t <= 0) { continue; }
                    o.Regions.Add(new PdfTextRegion(kv.Key, new PdfRect(l, t, r - l, b - t)));
                    inCell.AddRange(kv.Value);
                }
                if (o.Regions.Count > 0)
                {
                    // All kept cells' characters go in one call; the per-cell split comes only
                    // from the regions.
                    PdfPageText nat = aBuild(inCell, o);
                    foreach (PdfTextRegionResult res in nat.Regions)
                    {
                        // Each region's blocks carry the region name, which is the cell key.
                        blocks.AddRange(TextLayer.Blocks(res.Blocks, res.Name));
                    }
                }
            }
            // Lines is the raw count of OCR lines, including lines that placed no characters;
            // Tables stays null when aTables is false.
            return new OcrPageText { Blocks = blocks, Tables = tables, Lines = aResult.Lines.Count, Words = words, Symbols = symbols };
        }

        /// <summary>
        /// クラウドが返したテキストの行を、そのままテキスト行の箱（単語の箱付き）にします。<br />
        /// 箱は画素から pt に直して丸めます。
        /// </summary>
        public static List<OcrRawLine> RawLines(OcrResult aResult, double aSx, double aSy)
        {
            // Each OCR line becomes one entry with its words; unlike Compose, characters are not
            // scaled one by one, and sizes are not filtered or nudged.
            List<OcrRawLine> lines = new List<OcrRawLine>();
            foreach (OcrLine l in aResult.Lines)
            {
                List<OcrRawWord> words = new List<OcrRawWord>();
                List<OcrChar> cur = new List<OcrChar>();
                foreach (OcrChar c in l.Chars)
                {
                    // A null, empty or whitespace-only character closes the current word;
                    // consecutive separators create no empty words.
                    if ((c.Text ?? "").Trim().Length == 0)
                    {
                        if (cur.Count > 0) { words.Add(Word(cur, aSx, aSy)); }
                        cur = new List<OcrChar>();
                        continue;
                    }
                    cur.Add(c);
                }
                if (cur.Count > 0) { words.Add(Word(cur, aSx, aSy)); }
                // Lines with no words are left out entirely.
                if (words.Count == 0) { continue; }
                // The line box comes from the line quad, so a short or missing quad gives a zero
                // box even when words exist.
                double[] box = QuadBox(l.Quad);
                lines.Add(new OcrRawLine { X = TextLayer.Round2(box[0] / aSx), Y = TextLayer.Round2(box[1] / aSy),
                                           Width = TextLayer.Round2(box[2] / aSx), Height = TextLayer.Round2(box[3] / aSy),
                                           Text = l.Text, Vertical = l.Vertical, Words = words });
            }
            return lines;
        }

        private static OcrRawWord Word(List<OcrChar> aChars, double sx, double sy)
        {
            // Takes the union of the characters' pixel boxes, then scales and rounds once; the
            // word text is the characters joined without separators.
            double l = double.MaxValue, t = double.MaxValue, r = double.MinValue, b = double.MinValue;
            StringBuilder sb = new StringBuilder();
            foreach (OcrChar c in aChars)
            {
                l = Math.Min(l, c.X);
                t = Math.Min(t, c.Y);
                r = Math.Max(r, c.X + c.Width);
                b = Math.Max(b, c.Y + c.Height);
                sb.Append(c.Text ?? "");
            }
            return new OcrRawWord { Text = sb.ToString(), X = TextLayer.Round2(l / sx), Y = TextLayer.Round2(t / sy),
                                    Width = TextLayer.Round2((r - l) / sx), Height = TextLayer.Round2((b - t) / sy) };
        }

        /// <summary>画像ピクセルのクォッド（左上・右上・右下・左下）から、内側に囲まれた矩形（左, 上, 幅, 高さ）。クォッドでなければ null。</summary>
        private static double[] QuadInner(double[] q)
        {
            if (q == null || q.Length < 8) { return null; }
            // Quad order is TL, TR, BR, BL with x at even indexes; the inner box takes the
            // inner-most edge on each side, e.g. (10,5),(50,7),(52,30),(8,28) gives l=10, r=50,
            // t=7, b=28, so {10,7,40,21}.
            double l = Math.Max(q[0], q[6]), r = Math.Min(q[2], q[4]), t = Math.Max(q[1], q[3]), b = Math.Min(q[5], q[7]);
            if (r <= l || b <= t) { return null; }
            return new[] { l, t, r - l, b - t };
        }

        /// <summary>文字の中心を枠の内側に寄せます。</summary>
        private static void KeepInside(double[] aRect, ref double x, ref double y, double w, double h)
        {
            // The inset is 0.3 or a tenth of the cell size, whichever is smaller, so it never
            // passes the middle of the cell; e.g. cell {10,10,2,1} gives dx=0.2 and dy=0.1.
            double dx = Math.Min(0.3, aRect[2] * 0.1), dy = Math.Min(0.3, aRect[3] * 0.1);
            double cx = x + w / 2, cy = y + h / 2;
            // Only the centre is clamped and the size is kept, so a wide character can still
            // overhang; in the cell above, x=11.9 and w=0.4 give cx=12.1, which is clamped to
            // 11.8, moving x to 11.6.
            double tcx = Math.Max(aRect[0] + dx, Math.Min(aRect[0] + aRect[2] - dx, cx));
            double tcy = Math.Max(aRect[1] + dy, Math.Min(aRect[1] + aRect[3] - dy, cy));
            x += tcx - cx;
            y += tcy - cy;
        }

        /// <summary>クォッドの外接矩形（左, 上, 幅, 高さ）。クォッドが足りなければ 0 の矩形。</summary>
        private static double[] QuadBox(double[] q)
        {
            // A quad with fewer than eight numbers gives an all-zero rectangle.
            if (q == null || q.Length < 8) { return new double[4]; }
            double l = double.MaxValue, t = double.MaxValue, r = double.MinValue, b = double.MinValue;
            // Every x,y pair in the array is taken, so points after the first four also widen the
            // box.
            for (int i = 0; i + 1 < q.Length; i += 2)
            {
                l = Math.Min(l, q[i]);
                t = Math.Min(t, q[i + 1]);
                r = Math.Max(r, q[i]);
                b = Math.Max(b, q[i + 1]);
            }
            return new[] { l, t, r - l, b - t };
        }
    }

    /// <summary>
    /// 文字の箱のひとかたまりです。表セルのテキストなら、そのセルのキーを持ちます。
    /// </summary>
    public sealed class TextBlock
    {
        /// <summary>文字列です。</summary>
        public string Text { get; internal set; }

        /// <summary>文字の箱の左端です（pt）。</summary>
        public double X { get; internal set; }

        /// <summary>文字の箱の上端です（pt）。</summary>
        public double Y { get; internal set; }

        /// <summary>文字の箱の幅です（pt）。</summary>
        public double Width { get; internal set; }

        /// <summary>文字の箱の高さです（pt）。</summary>
        public double Height { get; internal set; }

        /// <summary>セルのテキストなら、そのセルのキーです。そうでなければ null です。</summary>
        public string Cell { get; internal set; }
    }

    /// <summary>
    /// 表の構造です。
    /// </summary>
    public sealed class TextTable
    {
        /// <summary>ページの中の表の番号です。</summary>
        public int Index { get; internal set; }

        /// <summary>行数です。</summary>
        public int Rows { get; internal set; }

        /// <summary>列数です。</summary>
        public int Cols { get; internal set; }

        /// <summary>表のセルです。</summary>
        public IList<TextCell> Cells { get; internal set; }
    }

    /// <summary>
    /// 表のセルです。
    /// </summary>
    public sealed class TextCell
    {
        /// <summary>行の位置です。</summary>
        public int Row { get; internal set; }

        /// <summary>列の位置です。</summary>
        public int Col { get; internal set; }

        /// <summary>縦に何行占めているかです。</summary>
        public int RowSpan { get; internal set; }

        /// <summary>横に何列占めているかです。</summary>
        public int ColSpan { get; internal set; }

        /// <summary>文字列です。</summary>
        public string Text { get; internal set; }

        /// <summary>空のセルなら true です。</summary>
        public bool Empty { get; internal set; }

        /// <summary>セルの左端です（pt）。</summary>
        public double X { get; internal set; }

        /// <summary>セルの上端です（pt）。</summary>
        public double Y { get; internal set; }

        /// <summary>セルの幅です（pt）。</summary>
        public double Width { get; internal set; }

        /// <summary>セルの高さです（pt）。</summary>
        public double Height { get; internal set; }
    }

    /// <summary>
    /// テキスト層の組み立てに使う手助けです。
    /// </summary>
    public static class TextLayer
    {
        /// <summary>テキストの組み立て方です。<paramref name="aRect"/> があれば、その範囲を付けます。</summary>
        public static PdfTextOptions Options(double[] aRect)
        {
            // Plain building; the single region, named "r", is what Blocks(PdfPageText, true)
            // later reads as the first region.
            PdfTextOptions o = new PdfTextOptions { Method = PdfTextMethod.Plain };
            if (aRect != null)
            {
                o.Regions.Add(new PdfTextRegion("r", new PdfRect(aRect[0], aRect[1], aRect[2], aRect[3])));
            }
            return o;
        }

        /// <summary>囲いがなく割合の囲いがあるとき、ページの大きさから pt の囲いにします。それ以外は <paramref name="aRect"/> をそのまま返します。</summary>
        public static double[] Mm(double[] aRect, double[] aFrac, double aW, double aH)
        {
            // An explicit rectangle always wins, and without fractions the input is returned as
            // is.
            if (aRect != null || aFrac == null) { return aRect; }
            // Fractions of the page size are clamped so the box starts inside the page and does
            // not run past its right or bottom edge; e.g. {0.1,0.2,0.5,0.5} on 600 by 800 gives
            // {60,160,300,400}.
            double l = Math.Max(0, aFrac[0] * aW), t = Math.Max(0, aFrac[1] * aH);
            double w = Math.Min(aW - l, aFrac[2] * aW), h = Math.Min(aH - t, aFrac[3] * aH);
            // A box that starts at or past the edge is replaced by a 0.01 square at the unrounded
            // start, not by null.
            if (w <= 0 || h <= 0) { return new[] { l, t, 0.01, 0.01 }; }
            return new[] { Round2(l), Round2(t), Round2(w), Round2(h) };
        }

        /// <summary>
        /// 小数 2 けたに丸めた数です。
        /// </summary>
        public static double Round2(double aValue)
        {
            // Halves round away from zero, e.g. 0.125 becomes 0.13 and -0.125 becomes -0.13.
            return Math.Round(aValue, 2, MidpointRounding.AwayFromZero);
        }

        /// <summary>
        /// 組み立てたページのテキストを <see cref="TextBlock"/> にします。<br />
        /// <paramref name="aRegion"/> が true なら最初の範囲のブロックです。
        /// </summary>
        public static List<TextBlock> Blocks(PdfPageText aText, bool aRegion)
        {
            if (aText == null) { return new List<TextBlock>(); }
            // Falls back to the page-wide blocks when a region was requested but the result has
            // none.
            return Blocks(aRegion && aText.Regions.Count > 0 ? aText.Regions[0].Blocks : aText.Blocks, null);
        }

        /// <summary>組み立てたブロックを <see cref="TextBlock"/> にします。空の文字列は飛ばします。</summary>
        public static List<TextBlock> Blocks(IReadOnlyList<PdfTextBlock> aBlocks, string aCell)
        {
            List<TextBlock> result = new List<TextBlock>();
            if (aBlocks == null) { return result; }
            foreach (PdfTextBlock b in aBlocks)
            {
                // Blocks with null or empty text are dropped, and the rest copy the builder's
                // rectangle unchanged, with no rounding.
                if (String.IsNullOrEmpty(b.Text)) { continue; }
                result.Add(new TextBlock { Text = b.Text, X = b.Rect.X, Y = b.Rect.Y, Width = b.Rect.Width, Height = b.Rect.Height, Cell = aCell });
            }
            return result;
        }
    }

    /// <summary>
    /// 名前の付いた範囲です（pt）。
    /// </summary>
    public sealed class TextRegion
    {
        /// <summary>
        /// Stores the values as given, with no check on size or name.
        /// </summary>
        public TextRegion(string aName, double aX, double aY, double aWidth, double aHeight)
        {
            Name = aName;
            X = aX;
            Y = aY;
            Width = aWidth;
            Height = aHeight;
        }

        /// <summary>範囲の名前です。</summary>
        public string Name { get; private set; }

        /// <summary>範囲の左です（pt）。</summary>
        public double X { get; private set; }

        /// <summary>範囲の上です（pt）。</summary>
        public double Y { get; private set; }

        /// <summary>範囲の幅です（pt）。</summary>
        public double Width { get; private set; }

        /// <summary>範囲の高さです（pt）。</summary>
        public double Height { get; private set; }
    }

    /// <summary>
    /// 範囲の中から取り出した文章です。
    /// </summary>
    public sealed class TextRegionText
    {
        /// <summary>取り出した範囲です。</summary>
        public TextRegion Region { get; internal set; }

        /// <summary>文字の箱のひとかたまりです。</summary>
        public IList<TextBlock> Blocks { get; internal set; }
    }

    /// <summary>
    /// テキストの警告です。
    /// </summary>
    public sealed class TextWarning
    {
        /// <summary>警告のコードです。</summary>
        public TextWarningCode Code { get; internal set; }

        /// <summary>そのコードで見つけた数です。</summary>
        public int Count { get; internal set; }

        /// <summary>人が読む説明です。</summary>
        public string Message { get; internal set; }
    }

    /// <summary>
    /// ページのテキストです。
    /// </summary>
    public sealed class PageText
    {
        /// <summary>読み取った結果の出どころです。</summary>
        public string Source { get; internal set; }

        public string Engine { get; internal set; }

        /// <summary>読み取り方の版です。</summary>
        public int Version { get; internal set; }

        public double Width { get; internal set; }

        public double Height { get; internal set; }

        /// <summary>文字のひとかたまりです。</summary>
        public IList<TextBlock> Blocks { get; internal set; }

        /// <summary>範囲ごとの結果です。</summary>
        public IList<TextRegionText> Regions { get; internal set; }

        /// <summary>警告です。</summary>
        public IList<TextWarning> Warnings { get; internal set; }

        public int Chars { get; internal set; }

        public int Placed { get; internal set; }

        /// <summary>経過時間（ミリ秒）です。</summary>
        public long ElapsedMilliseconds { get; internal set; }
    }

    /// <summary>
    /// テキスト層を作った結果です。
    /// </summary>
    public sealed class PageLayer
    {
        public double Width { get; internal set; }

        public double Height { get; internal set; }

        public double ScaleX { get; internal set; }

        public double ScaleY { get; internal set; }

        /// <summary>警告です。</summary>
        public IList<TextWarning> Warnings { get; internal set; }

        public int Chars { get; internal set; }

        public int Placed { get; internal set; }

        public int Written { get; internal set; }

        public int Spaces { get; internal set; }

        public int Blocks { get; internal set; }

        public long ElapsedMilliseconds { get; internal set; }
    }

    /// <summary>
    /// テキスト認識の受け取り方です。
    /// </summary>
    public sealed class TextRecognizerOptions
    {
        public PdfOptions Pdf { get; set; }
    }

    /// <summary>
    /// クラウド OCR の受け取り方です。
    /// </summary>
    public sealed class OcrPageOptions
    {
        /// <summary>
        /// Sets the defaults so a new instance is usable as is: automatic area choice, the same
        /// margin as ReadArea, and a 180000 ms timeout; Client starts as null.
        /// </summary>
        public OcrPageOptions()
        {
            Area = OcrAreaMode.Auto;
            Margin = OcrText.DefaultMargin;
            TimeoutMilliseconds = 180000;
        }

        /// <summary>切り出し方です。既定は Auto です。</summary>
        public OcrAreaMode Area { get; set; }

        /// <summary>切り出しの余白です（pt）。</summary>
        public double Margin { get; set; }

        /// <summary>クラウド OCR の応答を待つ時間（ミリ秒）です。既定は 3 分です。</summary>
        public int TimeoutMilliseconds { get; set; }

        /// <summary>
        /// OCR に使うクライアントです。
        /// </summary>
        public OcrClient Client { get; set; }
    }
}
