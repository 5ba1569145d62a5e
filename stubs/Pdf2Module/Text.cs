// Stand-in for the PDF core (BelvoRo.Pdf2.Module.exe): text_extract reads the characters of a page with PDFium,
// text_build takes them from the caller; both join them into blocks (lines) the same way.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace BelvoRo.Pdf2.Module
{
    /// <summary>1 字と、その矩形（左上が原点）。</summary>
    internal sealed class Glyph
    {
        public string Text;
        public double X, Y, W, H;
        public bool LineEnd;

        public double Right { get { return X + W; } }
        public double Bottom { get { return Y + H; } }
        public bool IsSpace { get { return Text.Trim().Length == 0; } }
    }

    /// <summary>
    /// 字を並べた向き（ページの /Rotate を戻した向き）と、表示の向きとの間の写し。Turns は時計回りに 90 度ずつの回数、
    /// W・H は戻した向きでのページの幅と高さ。
    /// </summary>
    internal sealed class Frame
    {
        public int Turns;
        public double W, H;

        /// <summary>矩形 [x, y, 幅, 高さ] を、表示の向きへ（back なら表示の向きから）写す。</summary>
        public double[] Map(double x, double y, double w, double h, bool back)
        {
            double[] a = Point(x, y, back), b = Point(x + w, y + h, back);
            return new[] { Math.Min(a[0], b[0]), Math.Min(a[1], b[1]), Math.Abs(b[0] - a[0]), Math.Abs(b[1] - a[1]) };
        }

        private double[] Point(double x, double y, bool back)
        {
            switch (Turns)
            {
                case 1: return back ? new[] { y, H - x } : new[] { H - y, x };
                case 2: return new[] { W - x, H - y };
                case 3: return back ? new[] { W - y, x } : new[] { y, W - x };
                default: return new[] { x, y };
            }
        }
    }

    internal sealed partial class Core
    {
        private const int MethodVer2 = 2;

        private object ExtractText(Doc doc, Dictionary<string, object> a)
        {
            List<int> indexes = Indexes(doc, a, "indexes");
            int method = (int)Args.Long(a, "method", 1);
            var pages = new List<object>();
            for (int n = 0; n < indexes.Count; n++)
            {
                Program.ThrowIfCanceled();
                Frame frame;
                List<Glyph> glyphs = PageGlyphs(doc, indexes[n], out frame);
                bool unreadable = glyphs.Count > 0 && glyphs.All(g => g.IsSpace || g.Text == "\uFFFD");
                Dictionary<string, object> page = TextPage(glyphs, method, Args.List(a, "regions"), frame);
                page["index"] = indexes[n];
                page["unreadable"] = unreadable;
                pages.Add(page);
                Program.Progress(n + 1, indexes.Count);
            }
            return new Dictionary<string, object> { { "pages", pages } };
        }

        private static object BuildText(Dictionary<string, object> a)
        {
            var glyphs = new List<Glyph>();
            foreach (object item in Args.List(a, "chars") ?? new List<object>())
            {
                var c = item as Dictionary<string, object>;
                List<object> box = Args.List(c, "box");
                if (box == null || box.Count < 4) throw new CoreException(PdfErrorCode.InvalidArgument, "字の矩形（box）がありません。");
                glyphs.Add(new Glyph { Text = Args.String(c, "text") ?? "", X = Args.Double(box[0]), Y = Args.Double(box[1]), W = Args.Double(box[2]), H = Args.Double(box[3]) });
            }
            Dictionary<string, object> page = TextPage(glyphs, (int)Args.Long(a, "method", MethodVer2), Args.List(a, "regions"), new Frame());
            page["index"] = 0;
            page["unreadable"] = false;
            return new Dictionary<string, object> { { "pages", new object[] { page } } };
        }

        /// <summary>ページ全体のかたまりと、領域ごとの（領域の中に中心がある字だけで組んだ）かたまり。</summary>
        private static Dictionary<string, object> TextPage(List<Glyph> glyphs, int method, List<object> regions, Frame frame)
        {
            var regionResults = new List<object>();
            foreach (object item in regions ?? new List<object>())
            {
                var region = item as Dictionary<string, object>;
                List<object> rect = Args.List(region, "rect");
                double[] m = frame.Map(Args.Double(rect[0]), Args.Double(rect[1]), Args.Double(rect[2]), Args.Double(rect[3]), true);
                double x = m[0], y = m[1], r = x + m[2], b = y + m[3];
                List<Glyph> inside = glyphs.FindAll(g => g.X + g.W / 2 >= x && g.X + g.W / 2 <= r && g.Y + g.H / 2 >= y && g.Y + g.H / 2 <= b);
                regionResults.Add(new Dictionary<string, object> { { "name", Args.String(region, "name") ?? "" }, { "blocks", Blocks(inside, method, frame) } });
            }
            return new Dictionary<string, object> { { "method", method }, { "blocks", Blocks(glyphs, method, frame) }, { "regions", regionResults } };
        }

        /// <summary>
        /// 字を行のかたまり [字, x, y, 幅, 高さ] にする。Ver1 は字の並びのまま、Ver2 は先に上から下・左から右へ並べ直す。
        /// 行は横（右へ）か縦（下へ）で、2 字目で決まる。行の向きに直角に半分以上重ならない字、戻る字、字の大きさの 2 倍より
        /// 離れた字で、かたまりを分ける。空白は字の間にあるときだけ入れる。
        /// </summary>
        private static List<object> Blocks(List<Glyph> glyphs, int method, Frame frame)
        {
            IEnumerable<Glyph> order = method == MethodVer2 ? ReadingOrder(glyphs) : glyphs;
            var blocks = new List<object>();
            var text = new StringBuilder();
            Glyph line = null;
            int direction = 0;
            bool space = false;
            foreach (Glyph g in order)
            {
                if (g.LineEnd)
                {
                    Flush(blocks, text, ref line, frame);
                    continue;
                }
                if (g.IsSpace || g.W <= 0 || g.H <= 0)
                {
                    space = line != null && g.IsSpace;
                    continue;
                }
                int next = line == null ? 0 : direction != 2 && Follows(line.Y, line.H, line.X, line.W, g.Y, g.H, g.X) ? 1
                    : direction != 1 && Follows(line.X, line.W, line.Y, line.H, g.X, g.W, g.Y) ? 2 : 0;
                if (next == 0)
                {
                    Flush(blocks, text, ref line, frame);
                    line = new Glyph { X = g.X, Y = g.Y, W = g.W, H = g.H };
                    direction = 0;
                }
                else
                {
                    if (space) text.Append(' ');
                    double right = Math.Max(line.Right, g.Right), bottom = Math.Max(line.Bottom, g.Bottom);
                    line.X = Math.Min(line.X, g.X);
                    line.Y = Math.Min(line.Y, g.Y);
                    line.W = right - line.X;
                    line.H = bottom - line.Y;
                    direction = next;
                }
                text.Append(g.Text);
                space = false;
            }
            Flush(blocks, text, ref line, frame);
            return blocks;
        }

        /// <summary>
        /// 字が行に続くか（横の行なら across は縦、along は横の位置と長さ）：行に直角の向きに半分以上重なり、
        /// 行の終わりから戻らず、字の大きさの 2 倍より離れていない。
        /// </summary>
        private static bool Follows(double lineAcross, double lineSize, double lineAlong, double lineLength, double across, double size, double along)
        {
            double least = Math.Min(lineSize, size);
            double end = lineAlong + lineLength;
            return Math.Min(lineAcross + lineSize, across + size) - Math.Max(lineAcross, across) >= least / 2
                && along >= end - least / 2
                && along - end <= Math.Max(lineSize, size) * 2;
        }

        private static void Flush(List<object> blocks, StringBuilder text, ref Glyph line, Frame frame)
        {
            if (line != null && text.Length > 0)
            {
                double[] r = frame.Map(line.X, line.Y, line.W, line.H, false);
                blocks.Add(new object[] { text.ToString(), Math.Round(r[0], 3), Math.Round(r[1], 3), Math.Round(r[2], 3), Math.Round(r[3], 3) });
            }
            text.Clear();
            line = null;
        }

        /// <summary>字の中心の高さで行に分け、行を上から、行の中を左から並べる（同じ位置の字は元の順のまま）。</summary>
        private static IEnumerable<Glyph> ReadingOrder(List<Glyph> glyphs)
        {
            // A space without a box of its own stands just after the character before it.
            Glyph previous = null;
            foreach (Glyph g in glyphs)
            {
                if (g.IsSpace && (g.W <= 0 || g.H <= 0) && previous != null) { g.X = previous.Right; g.Y = previous.Y; g.H = previous.H; }
                if (!g.IsSpace && !g.LineEnd) previous = g;
            }
            var rows = new List<List<Glyph>>();
            foreach (Glyph g in glyphs.Where(x => !x.LineEnd).OrderBy(x => x.Y + x.H / 2))
            {
                List<Glyph> row = rows.Count > 0 ? rows[rows.Count - 1] : null;
                Glyph first = row?.FirstOrDefault(x => !x.IsSpace && x.H > 0);
                if (row == null || (first != null && !g.IsSpace && Math.Abs(g.Y + g.H / 2 - (first.Y + first.H / 2)) > Math.Min(first.H, g.H) / 2))
                {
                    rows.Add(row = new List<Glyph>());
                }
                row.Add(g);
            }
            foreach (List<Glyph> row in rows)
            {
                foreach (Glyph g in row.OrderBy(x => x.X)) yield return g;
                yield return new Glyph { Text = "", LineEnd = true };
            }
        }

        /// <summary>ページの字を PDFium から読み、/Rotate を戻した向きの mm（左上が原点）の矩形にする。</summary>
        private static List<Glyph> PageGlyphs(Doc doc, int index, out Frame frame)
        {
            var glyphs = new List<Glyph>();
            IntPtr page = Pdfium.FPDF_LoadPage(doc.Handle, index);
            IntPtr textPage = Pdfium.FPDFText_LoadPage(page);
            try
            {
                // A device of 100 units per point keeps FPDF_PageToDevice's whole numbers precise.
                const int Scale = 100;
                int turns = Pdfium.FPDFPage_GetRotation(page);
                double shownWidth = Pdfium.FPDF_GetPageWidthF(page), shownHeight = Pdfium.FPDF_GetPageHeightF(page);
                frame = new Frame { Turns = turns, W = (turns % 2 == 0 ? shownWidth : shownHeight) * MmPerPoint, H = (turns % 2 == 0 ? shownHeight : shownWidth) * MmPerPoint };
                int width = (int)Math.Round(frame.W / MmPerPoint * Scale), height = (int)Math.Round(frame.H / MmPerPoint * Scale);
                int back = (4 - turns) % 4;
                int count = Pdfium.FPDFText_CountChars(textPage);
                for (int i = 0; i < count; i++)
                {
                    uint code = Pdfium.FPDFText_GetUnicode(textPage, i);
                    if (code == '\r' || code == '\n')
                    {
                        glyphs.Add(new Glyph { Text = "", LineEnd = true });
                        continue;
                    }
                    string text = code > 0xFFFF && code <= 0x10FFFF ? char.ConvertFromUtf32((int)code) : ((char)code).ToString();
                    Glyph last = glyphs.Count > 0 ? glyphs[glyphs.Count - 1] : null;
                    if (last != null && last.Text.Length == 1 && char.IsHighSurrogate(last.Text[0]) && char.IsLowSurrogate(text[0]))
                    {
                        last.Text += text;
                        continue;
                    }
                    Pdfium.RectF box;
                    if (Pdfium.FPDFText_GetLooseCharBox(textPage, i, out box) == 0) box = new Pdfium.RectF();
                    int x1, y1, x2, y2;
                    Pdfium.FPDF_PageToDevice(page, 0, 0, width, height, back, box.Left, box.Top, out x1, out y1);
                    Pdfium.FPDF_PageToDevice(page, 0, 0, width, height, back, box.Right, box.Bottom, out x2, out y2);
                    double k = MmPerPoint / Scale;
                    glyphs.Add(new Glyph { Text = text, X = Math.Min(x1, x2) * k, Y = Math.Min(y1, y2) * k, W = Math.Abs(x2 - x1) * k, H = Math.Abs(y2 - y1) * k });
                }
            }
            finally
            {
                Pdfium.FPDFText_ClosePage(textPage);
                Pdfium.FPDF_ClosePage(page);
            }
            return glyphs;
        }
    }
}
