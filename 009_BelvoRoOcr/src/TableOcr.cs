/*
 * Reads a form image in two passes with the same engine. The first pass reads the page with every
 * detected cell painted white. The second reads each non-empty cell separately, cropped from the
 * deskewed image when there is one. Run gives a grayscale copy to TableCellSplitter, reads the
 * masked page, then reads each cell through ReadCell, which pads, scales and maps the coordinates
 * back. When FieldCheck finds an item in a cell's text that fails, the cell is read again with
 * each retry padding and scale until FieldCheck.Accept takes one. The Result holds the page lines
 * first, then the cell lines tagged by table, row and column, along with each table's cell texts
 * and the timings.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;

namespace BelvoRo.Ocr
{
	// 表組を読む。罫線で閉じた枠（TableCellSplitter）を探し、枠の外は頁として、枠の中は枠ごとに
	// 切り出して読む。枠の文字が日付・郵便番号・3桁区切りの前提（FieldCheck）に合わなければ、
	// 余白と倍率を変えて白地に置き直して読み直し、前提に合う方を採る。
	internal static class TableOcr
	{
		public sealed class TableCell
		{
			public int Row;
			public int Col;
			public int RowSpan;
			public int ColSpan;
			public bool Empty;
			public string Text = "";
			public Pt[] Quad;
		}

		public sealed class TableText
		{
			public int Index;
			public int Rows;
			public int Cols;
			public List<TableCell> Cells = new List<TableCell>();
		}

		public sealed class Result
		{
			// 頁の行と枠の行（枠の行は Cell に「表,行,列」）。座標は元の絵のもの。
			public List<PaddleOcrEngine.Line> Lines = new List<PaddleOcrEngine.Line>();
			public List<TableText> Tables = new List<TableText>();
			public long DetMs;
			public long RecMs;
			public long SplitMs;
			public long CellsMs;
			public long PageMs;
			public int CellsRead;        // 枠ごとに読んだ数（空の枠は読まない）
			public int CellsRechecked;   // 前提に合わず読み直した枠の数
			public int CellsRetried;     // 読み直しの結果を採った枠の数
			public double SkewDeg;
		}

		// 初めに枠を読むときの白い余白（px）。読み直しは FieldCheck.RetryPx / RetryScale の順に試す。
		private const int CellPad = 10;

		public static Result Run(PaddleOcrEngine aEngine, BgrImage aImage, int aDpi, PaddleOcrEngine.Options aOpt)
		{
			var r = new Result();
			var sw = Stopwatch.StartNew();
			SplitResult split = TableCellSplitter.Run(ToGray(aImage), aDpi, new SplitOptions { Dpi = aDpi });
			r.SplitMs = sw.ElapsedMilliseconds;
			r.SkewDeg = split.SkewDeg;
			// 傾きを直したときは枠の座標が直した絵のものなので、枠はその絵から切り出す
			BgrImage src = split.SkewDeg != 0 ? FromGray(split.Gray) : aImage;

			// 頁：枠の中を白く塗り、枠の外の文字だけを読む
			sw.Restart();
			// Cells are painted with QuadSrc because this mask is drawn over aImage, not over the
			// deskewed src.
			BgrImage page = aImage.Clone();
			foreach (Table t in split.Tables)
				foreach (Cell c in t.Cells) page.FillQuad(ToPt(c.QuadSrc), 255);
			long det, rec;
			List<PaddleOcrEngine.Line> pageLines = aEngine.Run(page, aOpt, out det, out rec);
			r.DetMs += det;
			r.RecMs += rec;
			r.PageMs = sw.ElapsedMilliseconds;

			sw.Restart();
			foreach (Table t in split.Tables)
			{
				var tt = new TableText { Index = t.Index, Rows = t.Rows, Cols = t.Cols };
				foreach (Cell c in t.Cells)
				{
					// Every cell gets a TableCell, including empty ones, so the table keeps its
					// full grid; an empty cell keeps Text as the empty string.
					var tc = new TableCell { Row = c.Row, Col = c.Col, RowSpan = c.RowSpan, ColSpan = c.ColSpan, Empty = c.Empty, Quad = ToPt(c.QuadSrc) };
					tt.Cells.Add(tc);
					if (c.Empty) continue;
					List<PaddleOcrEngine.Line> lines = ReadCell(aEngine, src, split, c.Inner, CellPad, 1.0, aOpt, r);
					r.CellsRead++;
					string text = FieldCheck.OrderText(lines, " ");
					List<FieldCheck.Item> items = FieldCheck.Check(text);
					// A cell is reread only when its first text fails a check. The retries run in
					// FieldCheck.RetryPx order, and RetryScale is read with the same i. The first
					// accepted retry wins; if none is accepted, the first reading stays.
					if (FieldCheck.AnyBad(items))
					{
						r.CellsRechecked++;
						for (int i = 0; i < FieldCheck.RetryPx.Length; i++)
						{
							List<PaddleOcrEngine.Line> again = ReadCell(aEngine, src, split, c.Inner, FieldCheck.RetryPx[i], FieldCheck.RetryScale[i], aOpt, r);
							string againText = FieldCheck.OrderText(again, " ");
							if (!FieldCheck.Accept(items, FieldCheck.Check(againText))) continue;
							lines = again;
							text = againText;
							r.CellsRetried++;
							break;
						}
					}
					tc.Text = text;
					// Example: table 0, row 2, column 1 gives the key "0,2,1".
					string key = t.Index + "," + c.Row + "," + c.Col;
					foreach (PaddleOcrEngine.Line l in lines)
					{
						l.Cell = key;
						r.Lines.Add(l);
					}
				}
				r.Tables.Add(tt);
			}
			r.CellsMs = sw.ElapsedMilliseconds;
			// The page lines go to the front, so r.Lines holds the page lines first, then the cell
			// lines in table and cell order.
			r.Lines.InsertRange(0, pageLines);
			return r;
		}

		// 枠の内側を白地に余白 aPad px で置き、aScale 倍して読む。座標は元の絵に戻す。
		private static List<PaddleOcrEngine.Line> ReadCell(PaddleOcrEngine aEngine, BgrImage aSrc, SplitResult aSplit, Rectangle aInner,
			int aPad, double aScale, PaddleOcrEngine.Options aOpt, Result aResult)
		{
			BgrImage img = aSrc.Crop(aInner.X, aInner.Y, aInner.Width, aInner.Height).PadWhite(aPad);
			// Example: an 80x30 inner rectangle with pad 10 becomes 100x50, and at scale 1.5 it
			// becomes 150x75. sx and sy come from the rounded sizes rather than from aScale, so
			// the mapping back matches the pixels actually read.
			int w = Math.Max(1, (int)Math.Round(img.Width * aScale)), h = Math.Max(1, (int)Math.Round(img.Height * aScale));
			double sx = (double)w / img.Width, sy = (double)h / img.Height;
			// At scale 1.0 the sizes already match, so no resize is done.
			if (w != img.Width || h != img.Height) img = img.ResizePilBicubic(w, h);
			long det, rec;
			List<PaddleOcrEngine.Line> lines = aEngine.Run(img, aOpt, out det, out rec);
			aResult.DetMs += det;
			aResult.RecMs += rec;
			Func<double, double, Pt> back = (x, y) =>
			{
				// Undoes the scale, then the padding, then the crop offset, before ToSource.
				// Example: with sx 2, pad 10 and aInner.X 100, x = 60 gives 60/2 - 10 + 100 = 120.
				PointF p = TableCellSplitter.ToSource(x / sx - aPad + aInner.X, y / sy - aPad + aInner.Y, aSplit.Width, aSplit.Height, aSplit.SkewDeg);
				return new Pt(p.X, p.Y);
			};
			foreach (PaddleOcrEngine.Line l in lines)
			{
				var q = new Pt[l.Quad.Length];
				for (int i = 0; i < q.Length; i++) q[i] = back(l.Quad[i].X, l.Quad[i].Y);
				l.Quad = q;
				foreach (PaddleOcrEngine.Char ch in l.Chars)
				{
					// Maps all four corners of each character box and keeps their bounding box,
					// because after a skew the mapped corners need not form an axis-aligned
					// rectangle.
					Pt a = back(ch.X, ch.Y), b = back(ch.X + ch.W, ch.Y), c = back(ch.X + ch.W, ch.Y + ch.H), d = back(ch.X, ch.Y + ch.H);
					ch.X = Math.Min(Math.Min(a.X, b.X), Math.Min(c.X, d.X));
					ch.Y = Math.Min(Math.Min(a.Y, b.Y), Math.Min(c.Y, d.Y));
					ch.W = Math.Max(Math.Max(a.X, b.X), Math.Max(c.X, d.X)) - ch.X;
					ch.H = Math.Max(Math.Max(a.Y, b.Y), Math.Max(c.Y, d.Y)) - ch.Y;
				}
			}
			return lines;
		}

		private static Pt[] ToPt(PointF[] aQuad)
		{
			var q = new Pt[aQuad.Length];
			for (int i = 0; i < q.Length; i++) q[i] = new Pt(aQuad[i].X, aQuad[i].Y);
			return q;
		}

		// BGR → 灰色（ITU-R BT.601 の重み）
		private static GrayImage ToGray(BgrImage aImg)
		{
			var g = new GrayImage(aImg.Width, aImg.Height);
			// Data is read as B, G, R triples, and +500 rounds the division. Example: B=0, G=0,
			// R=255 gives (255*299+500)/1000 = 76.
			for (int i = 0; i < g.Px.Length; i++)
				g.Px[i] = (byte)((aImg.Data[i * 3] * 114 + aImg.Data[i * 3 + 1] * 587 + aImg.Data[i * 3 + 2] * 299 + 500) / 1000);
			return g;
		}

		private static BgrImage FromGray(GrayImage aGray)
		{
			var img = new BgrImage(aGray.W, aGray.H);
			// Copies each gray value into all three channels, so the deskewed gray image can be
			// cropped and read like a color one.
			for (int i = 0; i < aGray.Px.Length; i++) img.Data[i * 3] = img.Data[i * 3 + 1] = img.Data[i * 3 + 2] = aGray.Px[i];
			return img;
		}
	}
}
