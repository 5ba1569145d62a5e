/*
 * Finds ruled tables in a grayscale page image and returns their cells with row and column
 * positions. Run binarizes the image with a local-mean threshold, can estimate the skew and
 * rotate, then builds horizontal and vertical line masks from runs in the image and in its
 * transpose. It drops line segments that look like text, are broken at crossings or are faint,
 * thickens the rest into a line mask, and labels the enclosed background regions as candidate
 * cells. Cells that touch are merged into tables with union-find, each table gets a grid from
 * clustered edge positions, and cell corners are mapped back to the unrotated image. Most helpers
 * take row-major byte masks of width W and height H, and vertical work reuses the row helpers
 * through Transpose.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;

namespace BelvoRo.Ocr
{
	internal static class TableCellSplitter
	{
		/// <summary>
		/// Order matters: every millimetre option becomes pixels through the chosen dpi, and later
		/// steps read masks built earlier. The result also keeps the intermediate masks (Dark,
		/// HLines, VLines, LineMask).
		/// </summary>
		public static SplitResult Run(GrayImage aGray, double aDpiMeta, SplitOptions o)
		{
			SplitResult result = new SplitResult
			{
				Width = aGray.W,
				Height = aGray.H
			};
			double dpi = ((o.Dpi > 0.0) ? o.Dpi : aDpiMeta);
			// A dpi outside 100..1300, whether taken from o.Dpi or from the metadata, is replaced
			// by 300 and flagged with DpiAssumed. A metadata value of 72 would take this path.
			if (dpi < 100.0 || dpi > 1300.0)
			{
				dpi = 300.0;
				result.DpiAssumed = true;
			}
			result.Dpi = dpi;
			int w = aGray.W;
			int h = aGray.H;
			// OR-ing with 1 makes the window odd so the box is centred on the pixel. For example,
			// 24 becomes 25 and Binarize then uses half = 12.
			int window = ToPx(o.ThreshWindowMm, dpi) | 1;
			GrayImage grayImage = aGray;
			byte[] px = Binarize(grayImage, window, o.ThreshC);
			if (o.Deskew)
			{
				double skew = EstimateSkew(px, w, h, o.MaxSkewDeg);
				// A skew under 0.08 degrees is not applied, so SkewDeg stays 0 and ToSource later
				// returns the coordinates unchanged.
				if (Math.Abs(skew) >= 0.08)
				{
					grayImage = Rotate(aGray, skew);
					// The image is binarized again so px always matches the gray image that the
					// later steps read.
					px = Binarize(grayImage, window, o.ThreshC);
					result.SkewDeg = skew;
				}
			}
			result.Gray = grayImage;
			result.Dark = px;
			// This second binary image comes from the 3x3-smoothed gray. Its only later use is as
			// the ink source for each cell's Ink count.
			byte[] wall = Binarize(grayImage, window, o.ThreshC, smooth: true);
			int minLen = ToPx(o.MinLineMm, dpi);
			int gap = ToPx(o.GapMm, dpi);
			int maxThick = ToPx(o.MaxThickMm, dpi);
			int join = ToPx(o.JoinMm, dpi);
			// This is about 0.15 mm. At 300 dpi ToPx gives round(1.77) = 2, and the floor of 2
			// keeps the probe outside the line itself.
			int sideDist = Math.Max(2, ToPx(0.15, dpi));
			// Horizontal candidates are row runs at least minLen long. Transposing lets
			// ClearLongRuns erase vertical stacks taller than maxThick, which are solid dark areas
			// rather than thin rules, before the mask is turned back.
			byte[] hLines = RowRuns(px, w, h, minLen, gap, o.MinFill);
			byte[] srcT = Transpose(hLines, w, h);
			ClearLongRuns(srcT, h, w, maxThick);
			hLines = Transpose(srcT, h, w);
			// This removes horizontal segments that have dark pixels both above and below at
			// distance sideDist.
			DropTextLike(hLines, px, w, h, sideDist, o.MaxSideDark, result.Debug, "横");
			// The vertical pass mirrors the horizontal one in transposed space. Rows of src are
			// image columns, so RowRuns finds vertical runs.
			byte[] src = Transpose(px, w, h);
			srcT = RowRuns(src, h, w, minLen, gap, o.MinFill);
			byte[] vLines = Transpose(srcT, h, w);
			// In image layout, this clears horizontal spans wider than maxThick inside the
			// vertical mask.
			ClearLongRuns(vLines, w, h, maxThick);
			srcT = Transpose(vLines, w, h);
			// srcT holds vertical lines in transposed layout (w rows of length h), which is the
			// layout AddConnectors expects.
			DropTextLike(srcT, src, h, w, sideDist, o.MaxSideDark, result.Debug, "縦");
			// Short connectors are added only when MinShortMm is positive and shorter than
			// MinLineMm. Otherwise no run length could fall between minShort and minLen.
			if (o.MinShortMm > 0.0 && o.MinShortMm < o.MinLineMm)
			{
				// gap 0 with fill 1.0 means only solid runs qualify, and both ends must reach a
				// horizontal line within 1 row.
				AddConnectors(srcT, src, hLines, w, h, ToPx(o.MinShortMm, dpi), minLen, 0, 1.0, 1, result.Debug);
			}
			vLines = Transpose(srcT, h, w);
			// This clears again because the added connectors may have produced wide spans.
			ClearLongRuns(vLines, w, h, maxThick);
			src = null;
			// A faintDelta of 0 here means only the broken-line test can drop a segment.
			DropBrokenAtCrossings(vLines, hLines, px, grayImage.Px, w, h, 0, result.Debug, "縦");
			byte[] hLinesT = Transpose(hLines, w, h);
			byte[] vLinesT = Transpose(vLines, w, h);
			byte[] darkT = Transpose(px, w, h);
			// The horizontal pass reuses the same routine by transposing every input, so image
			// rows become columns.
			DropBrokenAtCrossings(hLinesT, vLinesT, darkT, Transpose(grayImage.Px, w, h), h, w, 0, result.Debug, "横");
			hLines = Transpose(hLinesT, h, w);
			// DropFaint runs only for a positive FaintDelta. Vertical and horizontal lines are
			// judged against separate medians.
			if (o.FaintDelta > 0)
			{
				DropFaint(vLines, grayImage.Px, w, h, o.FaintDelta, result.Debug, "縦");
				DropFaint(hLines, grayImage.Px, w, h, o.FaintDelta, result.Debug, "横");
			}
			// Each run is extended by join pixels at both ends so rules meet at corners and
			// enclose regions. hLines and vLines themselves stay unextended.
			byte[] lineMask = ExtendRuns(hLines, w, h, join);
			srcT = ExtendRuns(Transpose(vLines, w, h), h, w, join);
			byte[] vMask = Transpose(srcT, h, w);
			srcT = null;
			for (int i = 0; i < lineMask.Length; i++)
			{
				lineMask[i] |= vMask[i];
			}
			vMask = null;
			result.HLines = hLines;
			result.VLines = vLines;
			result.LineMask = lineMask;
			// Each pixel gets the region id (index + 1), or 0 where the line mask is set.
			int[] labels = new int[w * h];
			List<Region> regions = LabelBackground(lineMask, w, h, labels);
			int minCell = ToPx(o.MinCellMm, dpi);
			// This is a band of about 0.4 mm; at 300 dpi round(4.72) gives 5 pixels.
			int tol = Math.Max(2, ToPx(0.40000000000000002, dpi));
			double maxCellArea = o.MaxCellFrac * w * h;
			List<Cell> cells = new List<Cell>();
			for (int j = 0; j < regions.Count; j++)
			{
				Region region = regions[j];
				// Regions that reach the image edge are not enclosed by lines, so they cannot be
				// cells.
				if (region.Border)
				{
					continue;
				}
				int cellW = region.MaxX - region.MinX + 1;
				int cellH = region.MaxY - region.MinY + 1;
				// A region is kept when both sides are at least minCell, its bounding box is no
				// larger than MaxCellFrac of the page, and it fills at least 60% of that box. For
				// example, a 100x50 box needs Area of at least 3000.
				if (cellW >= minCell && cellH >= minCell && !((double)cellW * (double)cellH > maxCellArea) && !((double)region.Area < 0.6 * cellW * cellH))
				{
					// j + 1 is the id LabelBackground wrote for this region, because ids are
					// assigned as regions.Count + 1.
					int id = j + 1;
					// All four sides (0 top, 1 bottom, 2 left, 3 right) must have coverage of at
					// least SideCover.
					if (!(SideCoverage(labels, w, region, id, 0, tol) < o.SideCover) && !(SideCoverage(labels, w, region, id, 1, tol) < o.SideCover) && !(SideCoverage(labels, w, region, id, 2, tol) < o.SideCover) && !(SideCoverage(labels, w, region, id, 3, tol) < o.SideCover))
					{
						cells.Add(new Cell
						{
							Inner = new Rectangle(region.MinX, region.MinY, cellW, cellH)
						});
					}
				}
			}
			labels = null;
			// At 300 dpi ToPx(1.2) is 14. The smaller of that and maxThick, plus 2, is the largest
			// gap two cells may have and still count as neighbours.
			int adjTol = Math.Min(maxThick, ToPx(1.2, dpi)) + 2;
			// This is a union-find forest over the cells. Every pair is tested, so cost grows with
			// the square of the cell count.
			int[] parent = new int[cells.Count];
			for (int k = 0; k < parent.Length; k++)
			{
				parent[k] = k;
			}
			List<int> gaps = new List<int>();
			for (int l = 0; l < cells.Count; l++)
			{
				for (int m = l + 1; m < cells.Count; m++)
				{
					if (Adjacent(cells[l].Inner, cells[m].Inner, adjTol, out int cellGap))
					{
						gaps.Add(cellGap);
						int rootA = Find(parent, l);
						int rootB = Find(parent, m);
						if (rootA != rootB)
						{
							parent[rootB] = rootA;
						}
					}
				}
			}
			gaps.Sort();
			// The median gap between neighbouring cells serves as the line thickness.
			// Rectangle.Right is exclusive, so a gap counts the wall pixels between the cells.
			// With no neighbours it falls back to about 0.25 mm, which is 3 pixels at 300 dpi.
			double thickness = ((gaps.Count > 0) ? gaps[gaps.Count / 2] : Math.Max(2, ToPx(0.25, dpi)));
			result.LineThicknessPx = thickness;
			Dictionary<int, List<Cell>> groups = new Dictionary<int, List<Cell>>();
			for (int n = 0; n < cells.Count; n++)
			{
				int key = Find(parent, n);
				if (!groups.TryGetValue(key, out var members))
				{
					members = new List<Cell>();
					groups[key] = members;
				}
				members.Add(cells[n]);
			}
			// This is the clustering tolerance for grid lines: the larger of 0.8 mm (9 pixels at
			// 300 dpi) and the thickness rounded up plus 2.
			int snap = Math.Max(ToPx(0.80000000000000004, dpi), (int)Math.Ceiling(thickness) + 2);
			int group = 0;
			// minComp is the pixel area of a 0.2 mm square. At 300 dpi 2.36 squared is 5.58, which
			// rounds to 6; the floor is 3.
			int minComp = Math.Max(3, (int)Math.Round(Math.Pow(0.20000000000000001 * dpi / 25.4, 2.0)));
			int nearPx = Math.Max(2, ToPx(0.25, dpi));
			result.NearPx = nearPx;
			List<Table> tables = new List<Table>();
			// Groups come out in dictionary order. The final order is set by the sort below.
			foreach (List<Cell> groupCells in groups.Values)
			{
				if (groupCells.Count >= o.MinCells)
				{
					Table table = new Table
					{
						Cells = groupCells
					};
					BuildGrid(table, thickness, snap);
					if (!(table.Rows < o.MinRows) && !(table.Cols < o.MinCols))
					{
						List<double> touches = new List<double>();
						foreach (Cell cell in groupCells)
						{
							// Ink is measured on the smoothed binary image, while Touch comes from
							// the plain binary pass on the next line.
							cell.Ink = CellInk(wall, lineMask, w, cell.Inner, minComp, nearPx, out var touch);
							CellInk(px, lineMask, w, cell.Inner, minComp, nearPx, out var touchDark);
							cell.Touch = touchDark;
							// A cell with fewer than 8 counted ink pixels is marked empty and left
							// out of the touch median.
							cell.Empty = cell.Ink < 8;
							if (!cell.Empty)
							{
								touches.Add(touchDark);
							}
						}
						// A table whose cells are all empty is dropped entirely.
						if (touches.Count != 0)
						{
							touches.Sort();
							table.Touch = touches[touches.Count / 2];
							// The MaxTouch filter applies only when 0 <= MaxTouch < 1. In that
							// case a table is rejected if its median touch exceeds MaxTouch. The
							// group number is taken before splitting, so every part shares it.
							if (!(o.MaxTouch >= 0.0) || !(o.MaxTouch < 1.0) || !(table.Touch > o.MaxTouch))
							{
								table.Group = group++;
								if (o.SplitBlocks)
								{
									foreach (Table part in SplitBlocks(table, thickness, snap))
									{
										// Parts with fewer than MinCells cells are discarded,
										// while their siblings are kept.
										if (part.Cells.Count >= o.MinCells)
										{
											tables.Add(part);
										}
									}
								}
								else
								{
									tables.Add(table);
								}
							}
						}
					}
				}
			}
			// Tables are sorted by the top of their bounds, then by the left.
			tables.Sort((Table a, Table b) => (a.Bounds.Top != b.Bounds.Top) ? a.Bounds.Top.CompareTo(b.Bounds.Top) : a.Bounds.Left.CompareTo(b.Bounds.Left));
			// Group numbers are rebuilt as 1, 2, ... in the order each group first appears after
			// sorting.
			Dictionary<int, int> groupIds = new Dictionary<int, int>();
			foreach (Table tbl in tables)
			{
				if (!groupIds.TryGetValue(tbl.Group, out var groupId))
				{
					groupId = groupIds.Count + 1;
					groupIds[tbl.Group] = groupId;
				}
				tbl.Group = groupId;
			}
			for (int ti = 0; ti < tables.Count; ti++)
			{
				Table current = tables[ti];
				current.Index = ti + 1;
				// Cells are sorted by row, then by column.
				current.Cells.Sort((Cell a, Cell b) => (a.Row != b.Row) ? a.Row.CompareTo(b.Row) : a.Col.CompareTo(b.Col));
				foreach (Cell cell in current.Cells)
				{
					cell.Table = current.Index;
					Rectangle inner = cell.Inner;
					// The corners run clockwise from top-left. Right and Bottom are exclusive
					// edges, and each corner is mapped back through the skew rotation.
					cell.QuadSrc = new PointF[4]
					{
						ToSource(inner.Left, inner.Top, w, h, result.SkewDeg),
						ToSource(inner.Right, inner.Top, w, h, result.SkewDeg),
						ToSource(inner.Right, inner.Bottom, w, h, result.SkewDeg),
						ToSource(inner.Left, inner.Bottom, w, h, result.SkewDeg)
					};
				}
			}
			result.Tables = tables;
			return result;
		}

		/// <summary>
		/// A pixel is dark when it is below 60 or below the mean of its win x win box minus c. The
		/// box is clipped at the image edges. rowSums holds horizontal window sums, and colSums
		/// slides down the image adding and removing whole rows of them. The test multiplies by the
		/// count and uses long, so no division is needed.
		/// </summary>
		internal static byte[] Binarize(GrayImage g, int win, int c, bool smooth = false)
		{
			int w = g.W;
			int h = g.H;
			int half = win / 2;
			byte[] src = (smooth ? Smooth3(g) : g.Px);
			int[] rowSums = new int[w * h];
			for (int y = 0; y < h; y++)
			{
				int rowBase = y * w;
				int sum = 0;
				// This primes the window for x = 0, which covers columns 0..half only.
				for (int x = 0; x <= Math.Min(half, w - 1); x++)
				{
					sum += src[rowBase + x];
				}
				for (int x = 0; x < w; x++)
				{
					rowSums[rowBase + x] = sum;
					int addX = x + half + 1;
					int subX = x - half;
					if (addX < w)
					{
						sum += src[rowBase + addX];
					}
					if (subX >= 0)
					{
						sum -= src[rowBase + subX];
					}
				}
			}
			int[] colCount = new int[w];
			for (int x = 0; x < w; x++)
			{
				// This is the clipped window width. For example, with w = 100 and half = 12, x = 0
				// gives 13 and x = 50 gives 25.
				colCount[x] = Math.Min(x + half, w - 1) - Math.Max(x - half, 0) + 1;
			}
			int[] colSums = new int[w];
			// This primes the vertical sums with rows 0..half, the clipped window for y = 0.
			for (int y = 0; y <= Math.Min(half, h - 1); y++)
			{
				int rowBase = y * w;
				for (int x = 0; x < w; x++)
				{
					colSums[x] += rowSums[rowBase + x];
				}
			}
			byte[] result = new byte[w * h];
			for (int y = 0; y < h; y++)
			{
				int rowCount = Math.Min(y + half, h - 1) - Math.Max(y - half, 0) + 1;
				int rowBase = y * w;
				for (int x = 0; x < w; x++)
				{
					int count = colCount[x] * rowCount;
					int value = src[rowBase + x];
					// For example, with c = 10, count = 625 and colSums = 125000 (mean 200), the
					// pixel is dark when value * 625 < 118750, that is value < 190.
					if (value < 60 || (long)value * (long)count < (long)colSums[x] - (long)c * (long)count)
					{
						result[rowBase + x] = 1;
					}
				}
				int addY = y + half + 1;
				int subY = y - half;
				if (addY < h)
				{
					int addBase = addY * w;
					for (int x = 0; x < w; x++)
					{
						colSums[x] += rowSums[addBase + x];
					}
				}
				if (subY >= 0)
				{
					int subBase = subY * w;
					for (int x = 0; x < w; x++)
					{
						colSums[x] -= rowSums[subBase + x];
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Each output pixel is the rounded mean of its 3x3 neighbourhood. Edge pixels average only
		/// their in-image neighbours, so a corner uses 4 pixels.
		/// </summary>
		private static byte[] Smooth3(GrayImage g)
		{
			int w = g.W;
			int h = g.H;
			byte[] px = g.Px;
			byte[] result = new byte[w * h];
			for (int i = 0; i < h; i++)
			{
				int y0 = Math.Max(0, i - 1);
				int y1 = Math.Min(h - 1, i + 1);
				for (int j = 0; j < w; j++)
				{
					int x0 = Math.Max(0, j - 1);
					int x1 = Math.Min(w - 1, j + 1);
					int sum = 0;
					int count = 0;
					for (int k = y0; k <= y1; k++)
					{
						int rowBase = k * w;
						for (int l = x0; l <= x1; l++)
						{
							sum += px[rowBase + l];
							count++;
						}
					}
					result[i * w + j] = (byte)((sum + count / 2) / count);
				}
			}
			return result;
		}

		/// <summary>
		/// Finds the skew by testing angles from -maxDeg to +maxDeg in 0.05-degree steps. For each
		/// angle, dark points sampled from every 4th column are projected onto rows along that
		/// slope, and the angle is scored by the sum of squared histogram bins. Aligned rules give
		/// sharp peaks and so a high score.
		/// </summary>
		internal static double EstimateSkew(byte[] dark, int W, int H, double maxDeg)
		{
			int cx = W / 2;
			List<int> xs = new List<int>(65536);
			List<int> ys = new List<int>(65536);
			for (int i = 0; i < H; i++)
			{
				int rowBase = i * W;
				for (int j = 0; j < W; j += 4)
				{
					if (dark[rowBase + j] != 0)
					{
						xs.Add(j - cx);
						ys.Add(i);
					}
				}
			}
			// With fewer than 2000 sampled points, the estimate is not attempted and 0 is
			// returned.
			if (xs.Count < 2000)
			{
				return 0.0;
			}
			// The margin keeps bin indices in range, because |x * slope| is at most cx *
			// tan(maxDeg) for x in -cx..cx.
			int margin = (int)Math.Ceiling((double)cx * Math.Tan(maxDeg * Math.PI / 180.0)) + 2;
			int bins = H + 2 * margin;
			int[] hist = new int[bins];
			// For example, maxDeg = 2 gives steps = 40 and 81 candidate angles.
			int steps = (int)Math.Round(maxDeg / 0.05);
			double[] scores = new double[2 * steps + 1];
			int count = xs.Count;
			for (int k = -steps; k <= steps; k++)
			{
				double slope = Math.Tan((double)k * 0.05 * Math.PI / 180.0);
				Array.Clear(hist, 0, bins);
				for (int l = 0; l < count; l++)
				{
					hist[(int)Math.Floor((double)ys[l] - (double)xs[l] * slope + 0.5) + margin]++;
				}
				double score = 0.0;
				for (int m = 0; m < bins; m++)
				{
					score += (double)hist[m] * (double)hist[m];
				}
				scores[k + steps] = score;
			}
			// The search starts at the zero angle, and only a strictly higher score replaces it,
			// so ties keep 0.
			int best = steps;
			for (int n = 0; n < scores.Length; n++)
			{
				if (scores[n] > scores[best])
				{
					best = n;
				}
			}
			// The best angle must beat the zero-angle score by at least 1%, or no skew is
			// reported.
			if (scores[best] < scores[steps] * 1.01)
			{
				return 0.0;
			}
			double offset = 0.0;
			if (best > 0 && best < scores.Length - 1)
			{
				double left = scores[best - 1];
				double mid = scores[best];
				double right = scores[best + 1];
				// A negative curvature means a true peak. The parabola vertex offset 0.5(left -
				// right)/curve then lies within ±0.5 step.
				double curve = left - 2.0 * mid + right;
				if (curve < 0.0)
				{
					offset = 0.5 * (left - right) / curve;
				}
			}
			// For example, best - steps = 3 with offset 0.2 gives 3.2 * 0.05 = 0.16 degrees.
			return ((double)(best - steps) + offset) * 0.05;
		}

		/// <summary>
		/// Rotation uses inverse mapping: each destination pixel samples the source at its point
		/// rotated by deg about the centre, using bilinear interpolation. Samples that fall outside
		/// the image become white (255).
		/// </summary>
		internal static GrayImage Rotate(GrayImage s, double deg)
		{
			int w = s.W;
			int h = s.H;
			GrayImage grayImage = new GrayImage(w, h);
			double rad = deg * Math.PI / 180.0;
			double cos = Math.Cos(rad);
			double sin = Math.Sin(rad);
			double cx = (double)(w - 1) / 2.0;
			double cy = (double)(h - 1) / 2.0;
			byte[] src = s.Px;
			byte[] dst = grayImage.Px;
			for (int i = 0; i < h; i++)
			{
				double dy = (double)i - cy;
				// These are the source coordinates for column 0 of this row. Each step right then
				// adds (cos, sin).
				double sx = cx - cx * cos - dy * sin;
				double sy = cy - cx * sin + dy * cos;
				int rowBase = i * w;
				for (int j = 0; j < w; j++)
				{
					int ix = (int)Math.Floor(sx);
					int iy = (int)Math.Floor(sy);
					// ix and iy must stay below w - 1 and h - 1 because the interpolation also
					// reads the pixels at +1 in x and y.
					if (ix < 0 || iy < 0 || ix >= w - 1 || iy >= h - 1)
					{
						dst[rowBase + j] = 255;
					}
					else
					{
						double fx = sx - (double)ix;
						double fy = sy - (double)iy;
						int idx = iy * w + ix;
						double value = ((double)src[idx] * (1.0 - fx) + (double)src[idx + 1] * fx) * (1.0 - fy) + ((double)src[idx + w] * (1.0 - fx) + (double)src[idx + w + 1] * fx) * fy;
						dst[rowBase + j] = (byte)(value + 0.5);
					}
					sx += cos;
					sy += sin;
				}
			}
			return grayImage;
		}

		/// <summary>
		/// Applies the same mapping Rotate uses for sampling, so a point in the deskewed image
		/// lands on the source pixel it came from. A deg of 0 returns the point as is.
		/// </summary>
		internal static PointF ToSource(double x, double y, int W, int H, double deg)
		{
			if (deg == 0.0)
			{
				return new PointF((float)x, (float)y);
			}
			double rad = deg * Math.PI / 180.0;
			double cos = Math.Cos(rad);
			double sin = Math.Sin(rad);
			double cx = (double)(W - 1) / 2.0;
			double cy = (double)(H - 1) / 2.0;
			double dx = x - cx;
			double dy = y - cy;
			return new PointF((float)(cx + dx * cos - dy * sin), (float)(cy + dx * sin + dy * cos));
		}

		/// <summary>
		/// Groups the dark pixels of each row into runs that may contain gaps of up to gap missing
		/// pixels. A run is kept when it is at least minLen long and its density reaches minFill,
		/// and the gap pixels inside a kept run are set too. With gap = 2, 11001 forms one run of
		/// length 5, while 10001 splits.
		/// </summary>
		internal static byte[] RowRuns(byte[] m, int W, int H, int minLen, int gap, double minFill)
		{
			byte[] result = new byte[W * H];
			for (int i = 0; i < H; i++)
			{
				int rowBase = i * W;
				int j = 0;
				while (j < W)
				{
					if (m[rowBase + j] == 0)
					{
						j++;
						continue;
					}
					int start = j;
					int end = j;
					int count = 1;
					int next = j + 1;
					while (next < W && next - end <= gap + 1)
					{
						if (m[rowBase + next] != 0)
						{
							end = next;
							count++;
						}
						next++;
					}
					int len = end - start + 1;
					if (len >= minLen && (double)count >= minFill * (double)len)
					{
						for (int k = start; k <= end; k++)
						{
							result[rowBase + k] = 1;
						}
					}
					// The pixels between end and next are all zero, so scanning resumes at next.
					j = next;
				}
			}
			return result;
		}

		/// <summary>
		/// Labels each 8-connected component of m. For each column it finds the top and bottom
		/// pixel and probes the dark image d pixels beyond them. A component is removed when the
		/// share of columns with dark on both sides (the smaller of the two fractions) exceeds
		/// maxSide. Marks mean 1 unvisited, 2 reached, 3 kept and 0 dropped; kept pixels return to
		/// 1 at the end.
		/// </summary>
		internal static void DropTextLike(byte[] m, byte[] dark, int W, int H, int d, double maxSide, List<string> debug, string name)
		{
			Stack<int> stack = new Stack<int>();
			List<int> pixels = new List<int>();
			for (int i = 0; i < m.Length; i++)
			{
				if (m[i] != 1)
				{
					continue;
				}
				pixels.Clear();
				int minX = int.MaxValue;
				int maxX = -1;
				m[i] = 2;
				stack.Push(i);
				while (stack.Count > 0)
				{
					int pixel = stack.Pop();
					pixels.Add(pixel);
					int y = pixel / W;
					int x = pixel - y * W;
					if (x < minX)
					{
						minX = x;
					}
					if (x > maxX)
					{
						maxX = x;
					}
					for (int j = Math.Max(0, y - 1); j <= Math.Min(H - 1, y + 1); j++)
					{
						for (int k = Math.Max(0, x - 1); k <= Math.Min(W - 1, x + 1); k++)
						{
							int idx = j * W + k;
							if (m[idx] == 1)
							{
								m[idx] = 2;
								stack.Push(idx);
							}
						}
					}
				}
				int len = maxX - minX + 1;
				int[] top = new int[len];
				int[] bottom = new int[len];
				for (int l = 0; l < len; l++)
				{
					top[l] = int.MaxValue;
					bottom[l] = -1;
				}
				foreach (int pixel in pixels)
				{
					int py = pixel / W;
					int col = pixel - py * W - minX;
					if (py < top[col])
					{
						top[col] = py;
					}
					if (py > bottom[col])
					{
						bottom[col] = py;
					}
				}
				int columns = 0;
				int above = 0;
				int below = 0;
				for (int n = 0; n < len; n++)
				{
					if (bottom[n] < 0)
					{
						continue;
					}
					columns++;
					int x = minX + n;
					int yAbove = top[n] - d;
					int yBelow = bottom[n] + d;
					if (yAbove >= 0 && dark[yAbove * W + x] != 0)
					{
						above++;
					}
					if (yBelow < H && dark[yBelow * W + x] != 0)
					{
						below++;
					}
				}
				double aboveFrac = ((columns == 0) ? 0.0 : ((double)above / columns));
				double belowFrac = ((columns == 0) ? 0.0 : ((double)below / columns));
				bool drop = Math.Min(aboveFrac, belowFrac) > maxSide;
				// A debug line is written only when the smaller side fraction exceeds 0.15,
				// whether or not the component is dropped.
				if (debug != null && Math.Min(aboveFrac, belowFrac) > 0.15)
				{
					int firstY = pixels[0] / W;
					debug.Add(string.Format(CultureInfo.InvariantCulture, "{0} 長さ {1} 位置 {2},{3} 片側 {4:0.00}/{5:0.00}{6}", name, len, minX, firstY, aboveFrac, belowFrac, drop ? " → 除く" : ""));
				}
				byte mark = (byte)(drop ? 0 : 3);
				foreach (int pixel in pixels)
				{
					m[pixel] = mark;
				}
			}
			for (int i = 0; i < m.Length; i++)
			{
				if (m[i] == 3)
				{
					m[i] = 1;
				}
			}
		}

		/// <summary>
		/// For each 8-connected vertical component, this finds bands of rows where the crossing
		/// mask has pixels within its x span. For each interior crossing it checks whether dark
		/// pixels continue directly above and below. If there are at least two interior crossings
		/// and fewer than half are connected, the component is dropped. With faintDelta &gt; 0, it
		/// is also dropped when it is faintDelta lighter than the crossing lines.
		/// </summary>
		internal static void DropBrokenAtCrossings(byte[] v, byte[] h, byte[] dark, byte[] gray, int W, int H, int faintDelta, List<string> debug, string name)
		{
			Stack<int> stack = new Stack<int>();
			List<int> pixels = new List<int>();
			for (int i = 0; i < v.Length; i++)
			{
				if (v[i] != 1)
				{
					continue;
				}
				pixels.Clear();
				int minX = int.MaxValue;
				int maxX = -1;
				int minY = int.MaxValue;
				int maxY = -1;
				long sum = 0L;
				v[i] = 2;
				stack.Push(i);
				while (stack.Count > 0)
				{
					int pixel = stack.Pop();
					pixels.Add(pixel);
					sum += gray[pixel];
					int y = pixel / W;
					int x = pixel - y * W;
					if (x < minX)
					{
						minX = x;
					}
					if (x > maxX)
					{
						maxX = x;
					}
					if (y < minY)
					{
						minY = y;
					}
					if (y > maxY)
					{
						maxY = y;
					}
					for (int j = Math.Max(0, y - 1); j <= Math.Min(H - 1, y + 1); j++)
					{
						for (int k = Math.Max(0, x - 1); k <= Math.Min(W - 1, x + 1); k++)
						{
							int idx = j * W + k;
							if (v[idx] == 1)
							{
								v[idx] = 2;
								stack.Push(idx);
							}
						}
					}
				}
				List<int[]> crossings = new List<int[]>();
				int row;
				for (row = minY; row <= maxY; row++)
				{
					if (!RowHasH(h, W, row, minX, maxX))
					{
						continue;
					}
					int start = row;
					while (row <= maxY && RowHasH(h, W, row, minX, maxX))
					{
						row++;
					}
					crossings.Add(new int[2]
					{
						start,
						row - 1
					});
				}
				int crossCount = 0;
				int connected = 0;
				long crossSum = 0L;
				long crossPixels = 0L;
				for (int ci = 0; ci < crossings.Count; ci++)
				{
					int top = crossings[ci][0];
					int bottom = crossings[ci][1];
					// Crossings at the component's ends are skipped. For example, with minY = 10 a
					// crossing must start at row 13 or below.
					if (top - 1 <= minY + 1 || bottom + 1 >= maxY - 1)
					{
						continue;
					}
					crossCount++;
					bool darkAbove = RowHasDark(dark, W, top - 1, minX, maxX);
					bool darkBelow = RowHasDark(dark, W, bottom + 1, minX, maxX);
					if (darkAbove && darkBelow)
					{
						connected++;
					}
					else if (darkAbove && ci + 1 < crossings.Count && crossings[ci + 1][0] - bottom <= 12)
					{
						connected++;
					}
					else if (darkBelow && ci > 0 && top - crossings[ci - 1][1] <= 12)
					{
						connected++;
					}
					for (int yy = top; yy <= bottom; yy++)
					{
						int rowBase = yy * W;
						for (int off = 3; off <= 8; off++)
						{
							int leftX = minX - off;
							int rightX = maxX + off;
							if (leftX >= 0 && h[rowBase + leftX] != 0)
							{
								crossSum += gray[rowBase + leftX];
								crossPixels++;
							}
							if (rightX < W && h[rowBase + rightX] != 0)
							{
								crossSum += gray[rowBase + rightX];
								crossPixels++;
							}
						}
					}
				}
				double brightness = (double)sum / pixels.Count;
				// With no samples, crossBrightness equals brightness, so the faint test cannot
				// fire.
				double crossBrightness = ((crossPixels == 0L) ? brightness : ((double)crossSum / crossPixels));
				// For example, 4 crossings with 1 connected is broken (2 < 4), while 2 connected
				// is kept (4 < 4 is false).
				bool broken = crossCount >= 2 && connected * 2 < crossCount;
				bool faint = faintDelta > 0 && crossCount >= 2 && brightness - crossBrightness >= (double)faintDelta;
				bool drop = broken || faint;
				byte mark = (byte)(drop ? 0 : 3);
				foreach (int pixel in pixels)
				{
					v[pixel] = mark;
				}
				if (drop && debug != null)
				{
					debug.Add(string.Format(CultureInfo.InvariantCulture, "{0} 位置 {1},{2} 長さ {3} 交わり {4} つながり {5} 明るさ {6:0}／交わる線 {7:0} → 除く（{8}）", name, minX, minY, maxY - minY + 1, crossCount, connected, brightness, crossBrightness, broken ? "途切れ" : "薄い補助線"));
				}
			}
			for (int i = 0; i < v.Length; i++)
			{
				if (v[i] == 3)
				{
					v[i] = 1;
				}
			}
		}

		/// <summary>
		/// Collects 8-connected segments with their mean gray and takes a pixel-weighted median:
		/// the mean of the segment where the running pixel count first reaches half the total.
		/// Segments at least delta brighter than that median are erased. With fewer than 3 segments
		/// nothing is removed.
		/// </summary>
		internal static void DropFaint(byte[] m, byte[] gray, int W, int H, int delta, List<string> debug, string name)
		{
			List<KeyValuePair<List<int>, double>> segments = new List<KeyValuePair<List<int>, double>>();
			Stack<int> stack = new Stack<int>();
			for (int i = 0; i < m.Length; i++)
			{
				if (m[i] != 1)
				{
					continue;
				}
				List<int> pixels = new List<int>();
				long sum = 0L;
				m[i] = 2;
				stack.Push(i);
				while (stack.Count > 0)
				{
					int pixel = stack.Pop();
					pixels.Add(pixel);
					sum += gray[pixel];
					int y = pixel / W;
					int x = pixel - y * W;
					for (int j = Math.Max(0, y - 1); j <= Math.Min(H - 1, y + 1); j++)
					{
						for (int k = Math.Max(0, x - 1); k <= Math.Min(W - 1, x + 1); k++)
						{
							int idx = j * W + k;
							if (m[idx] == 1)
							{
								m[idx] = 2;
								stack.Push(idx);
							}
						}
					}
				}
				segments.Add(new KeyValuePair<List<int>, double>(pixels, (double)sum / pixels.Count));
			}
			// The visit marks are reset to 1 before the early return, so the mask is left intact
			// in every case.
			for (int l = 0; l < m.Length; l++)
			{
				if (m[l] == 2)
				{
					m[l] = 1;
				}
			}
			if (segments.Count < 3)
			{
				return;
			}
			List<KeyValuePair<List<int>, double>> sorted = new List<KeyValuePair<List<int>, double>>(segments);
			sorted.Sort((KeyValuePair<List<int>, double> a, KeyValuePair<List<int>, double> b) => a.Value.CompareTo(b.Value));
			long total = 0L;
			long acc = 0L;
			foreach (KeyValuePair<List<int>, double> seg in sorted)
			{
				total += seg.Key.Count;
			}
			// For example, segments of 100 px (mean 80), 50 px (90) and 30 px (200) give a total
			// of 180. The first step reaches 100 * 2 >= 180, so the median is 80. With delta = 40
			// only the 200 segment goes.
			double median = sorted[sorted.Count - 1].Value;
			foreach (KeyValuePair<List<int>, double> seg in sorted)
			{
				acc += seg.Key.Count;
				if (acc * 2 >= total)
				{
					median = seg.Value;
					break;
				}
			}
			int removed = 0;
			foreach (KeyValuePair<List<int>, double> seg in segments)
			{
				if (!(seg.Value < median + (double)delta))
				{
					foreach (int pixel in seg.Key)
					{
						m[pixel] = 0;
					}
					removed++;
				}
			}
			if (debug != null)
			{
				debug.Add(string.Format(CultureInfo.InvariantCulture, "{0} の線の明るさの中央値 {1:0}・薄い補助線として除いた {2}", name, median, removed));
			}
		}

		/// <summary>
		/// Reports whether any pixel of row y between x0 and x1, inclusive, is set.
		/// </summary>
		private static bool RowHasH(byte[] h, int W, int y, int x0, int x1)
		{
			int rowBase = y * W;
			for (int i = x0; i <= x1; i++)
			{
				if (h[rowBase + i] != 0)
				{
					return true;
				}
			}
			return false;
		}

		private static bool RowHasDark(byte[] dark, int W, int y, int x0, int x1)
		{
			int rowBase = y * W;
			for (int i = x0; i <= x1; i++)
			{
				if (dark[rowBase + i] != 0)
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Works in transposed layout: darkT and t have W rows (image columns) of length H, while h
		/// is the horizontal mask in image layout. Runs are grouped as in RowRuns. Runs with
		/// minShort &lt;= len &lt; minLen whose both ends touch a horizontal line are written into
		/// t. added counts runs, not columns.
		/// </summary>
		internal static void AddConnectors(byte[] t, byte[] darkT, byte[] h, int W, int H, int minShort, int minLen, int gap, double minFill, int tol, List<string> debug)
		{
			int added = 0;
			for (int i = 0; i < W; i++)
			{
				int colBase = i * H;
				int j = 0;
				while (j < H)
				{
					if (darkT[colBase + j] == 0)
					{
						j++;
						continue;
					}
					int start = j;
					int end = j;
					int count = 1;
					int next = j + 1;
					while (next < H && next - end <= gap + 1)
					{
						if (darkT[colBase + next] != 0)
						{
							end = next;
							count++;
						}
						next++;
					}
					int len = end - start + 1;
					if (len >= minShort && len < minLen && (double)count >= minFill * (double)len && TouchesH(h, W, H, i, start, tol) && TouchesH(h, W, H, i, end, tol))
					{
						for (int k = start; k <= end; k++)
						{
							t[colBase + k] = 1;
						}
						added++;
					}
					j = next;
				}
			}
			if (debug != null && added > 0)
			{
				debug.Add("短い縦線を足した列の数 " + added);
			}
		}

		/// <summary>
		/// Looks for a horizontal-mask pixel within tol rows of y and one column either side of x.
		/// </summary>
		private static bool TouchesH(byte[] h, int W, int H, int x, int y, int tol)
		{
			for (int i = Math.Max(0, y - tol); i <= Math.Min(H - 1, y + tol); i++)
			{
				for (int j = Math.Max(0, x - 1); j <= Math.Min(W - 1, x + 1); j++)
				{
					if (h[i * W + j] != 0)
					{
						return true;
					}
				}
			}
			return false;
		}

		/// <summary>
		/// Zeroes every row run of consecutive set pixels longer than maxLen, with no gap
		/// tolerance. With maxLen = 5, a run of 6 is cleared and a run of 5 kept.
		/// </summary>
		internal static void ClearLongRuns(byte[] m, int W, int H, int maxLen)
		{
			for (int i = 0; i < H; i++)
			{
				int rowBase = i * W;
				int j = 0;
				while (j < W)
				{
					if (m[rowBase + j] == 0)
					{
						j++;
						continue;
					}
					int start = j;
					while (j < W && m[rowBase + j] != 0)
					{
						j++;
					}
					if (j - start > maxLen)
					{
						for (int k = start; k < j; k++)
						{
							m[rowBase + k] = 0;
						}
					}
				}
			}
		}

		/// <summary>
		/// Returns a new mask where each row run is widened by ext on both sides, clipped to the
		/// row. Gaps of up to 2 * ext between runs close up. With ext = 3, a run at 10..19 becomes
		/// 7..22.
		/// </summary>
		internal static byte[] ExtendRuns(byte[] m, int W, int H, int ext)
		{
			byte[] result = new byte[W * H];
			for (int i = 0; i < H; i++)
			{
				int rowBase = i * W;
				int j = 0;
				while (j < W)
				{
					if (m[rowBase + j] == 0)
					{
						j++;
						continue;
					}
					int start = j;
					while (j < W && m[rowBase + j] != 0)
					{
						j++;
					}
					int from = Math.Max(0, start - ext);
					int to = Math.Min(W, j + ext);
					for (int k = from; k < to; k++)
					{
						result[rowBase + k] = 1;
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Moves the element at (x, y) to index x * H + y, giving an H-wide mask. The copy works in
		/// 64x64 tiles for cache locality. Calling it with (W, H) and then (H, W) restores the
		/// original.
		/// </summary>
		internal static byte[] Transpose(byte[] m, int W, int H)
		{
			byte[] result = new byte[W * H];
			for (int i = 0; i < H; i += 64)
			{
				for (int j = 0; j < W; j += 64)
				{
					int yEnd = Math.Min(H, i + 64);
					int xEnd = Math.Min(W, j + 64);
					for (int k = i; k < yEnd; k++)
					{
						int rowBase = k * W;
						for (int l = j; l < xEnd; l++)
						{
							result[l * H + k] = m[rowBase + l];
						}
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Scanline flood fill of the zero pixels of the wall mask, 4-connected because neighbour
		/// rows are searched only within the current span. Each region gets id regions.Count + 1,
		/// and Area counts its labelled pixels. Border is set once any span touches the image edge.
		/// </summary>
		private static List<Region> LabelBackground(byte[] wall, int W, int H, int[] lab)
		{
			List<Region> regions = new List<Region>();
			int[] stack = new int[65536];
			int top = 0;
			for (int i = 0; i < H; i++)
			{
				for (int j = 0; j < W; j++)
				{
					int idx = i * W + j;
					if (wall[idx] != 0 || lab[idx] != 0)
					{
						continue;
					}
					int id = regions.Count + 1;
					Region region = new Region
					{
						MinX = j,
						MaxX = j,
						MinY = i,
						MaxY = i
					};
					// The stack array is shared by all regions and grows by doubling.
					top = 0;
					stack[top++] = idx;
					while (top > 0)
					{
						int seed = stack[--top];
						// A seed can be pushed before another span labels it, so already-labelled
						// seeds are skipped.
						if (lab[seed] != 0)
						{
							continue;
						}
						int y = seed / W;
						int x = seed - y * W;
						int rowBase = y * W;
						int left = x;
						int right = x;
						while (left > 0 && wall[rowBase + left - 1] == 0 && lab[rowBase + left - 1] == 0)
						{
							left--;
						}
						while (right < W - 1 && wall[rowBase + right + 1] == 0 && lab[rowBase + right + 1] == 0)
						{
							right++;
						}
						for (int k = left; k <= right; k++)
						{
							lab[rowBase + k] = id;
						}
						region.Area += right - left + 1;
						if (left < region.MinX)
						{
							region.MinX = left;
						}
						if (right > region.MaxX)
						{
							region.MaxX = right;
						}
						if (y < region.MinY)
						{
							region.MinY = y;
						}
						if (y > region.MaxY)
						{
							region.MaxY = y;
						}
						if (left == 0 || right == W - 1 || y == 0 || y == H - 1)
						{
							region.Border = true;
						}
						for (int ny = y - 1; ny <= y + 1; ny += 2)
						{
							if (ny < 0 || ny >= H)
							{
								continue;
							}
							int nRowBase = ny * W;
							// Only the first open pixel of each contiguous open stretch on the
							// neighbouring row is pushed.
							bool inRun = false;
							for (int xx = left; xx <= right; xx++)
							{
								int nIdx = nRowBase + xx;
								if (wall[nIdx] == 0 && lab[nIdx] == 0)
								{
									if (!inRun)
									{
										if (top == stack.Length)
										{
											Array.Resize(ref stack, stack.Length * 2);
										}
										stack[top++] = nIdx;
										inRun = true;
									}
								}
								else
								{
									inRun = false;
								}
							}
						}
					}
					regions.Add(region);
				}
			}
			return regions;
		}

		/// <summary>
		/// Returns the share of columns (top or bottom) or rows (left or right) across the box
		/// where the region's id appears within band pixels of that side. For example, band = 5 on
		/// the top side with 90 of 100 columns hit gives 0.9.
		/// </summary>
		private static double SideCoverage(int[] lab, int W, Region g, int id, int side, int band)
		{
			int hit = 0;
			int total = 0;
			if (side <= 1)
			{
				int y0 = ((side == 0) ? g.MinY : Math.Max(g.MinY, g.MaxY - band + 1));
				int y1 = ((side == 0) ? Math.Min(g.MaxY, g.MinY + band - 1) : g.MaxY);
				for (int i = g.MinX; i <= g.MaxX; i++)
				{
					total++;
					for (int j = y0; j <= y1; j++)
					{
						if (lab[j * W + i] == id)
						{
							hit++;
							break;
						}
					}
				}
			}
			else
			{
				int x0 = ((side == 2) ? g.MinX : Math.Max(g.MinX, g.MaxX - band + 1));
				int x1 = ((side == 2) ? Math.Min(g.MaxX, g.MinX + band - 1) : g.MaxX);
				for (int k = g.MinY; k <= g.MaxY; k++)
				{
					total++;
					int rowBase = k * W;
					for (int l = x0; l <= x1; l++)
					{
						if (lab[rowBase + l] == id)
						{
							hit++;
							break;
						}
					}
				}
			}
			if (total != 0)
			{
				return (double)hit / total;
			}
			return 0.0;
		}

		/// <summary>
		/// Marks each pixel of rc that has a wall pixel within Chebyshev distance r, using a
		/// horizontal sliding count over rc widened by r and then a vertical sliding count. Wall
		/// outside the image is never counted.
		/// </summary>
		internal static byte[] NearWall(byte[] wall, int W, Rectangle rc, int r)
		{
			int imageH = wall.Length / W;
			int x0 = Math.Max(0, rc.Left - r);
			int y0 = Math.Max(0, rc.Top - r);
			int x1 = Math.Min(W, rc.Right + r);
			int y1 = Math.Min(imageH, rc.Bottom + r);
			int bw = x1 - x0;
			int bh = y1 - y0;
			byte[] rowNear = new byte[bw * bh];
			for (int i = 0; i < bh; i++)
			{
				int rowBase = (y0 + i) * W + x0;
				int count = 0;
				for (int j = 0; j < Math.Min(r, bw); j++)
				{
					count += ((wall[rowBase + j] != 0) ? 1 : 0);
				}
				for (int k = 0; k < bw; k++)
				{
					int addX = k + r;
					int subX = k - r - 1;
					if (addX < bw && wall[rowBase + addX] != 0)
					{
						count++;
					}
					if (subX >= 0 && wall[rowBase + subX] != 0)
					{
						count--;
					}
					if (count > 0)
					{
						rowNear[i * bw + k] = 1;
					}
				}
			}
			int width = rc.Width;
			int height = rc.Height;
			byte[] result = new byte[width * height];
			for (int l = 0; l < width; l++)
			{
				int col = rc.Left + l - x0;
				int count = 0;
				int top0 = rc.Top - y0;
				// This primes the count over rows top0 - r - 1 .. top0 + r - 1. The first step
				// adds top0 + r and removes top0 - r - 1, leaving the window top0 - r .. top0 + r.
				for (int m = Math.Max(0, top0 - r - 1); m < Math.Min(bh, top0 + r); m++)
				{
					count += rowNear[m * bw + col];
				}
				for (int n = 0; n < height; n++)
				{
					int yy = top0 + n;
					int addY = yy + r;
					int subY = yy - r - 1;
					if (addY < bh)
					{
						count += rowNear[addY * bw + col];
					}
					if (subY >= 0)
					{
						count -= rowNear[subY * bw + col];
					}
					if (count > 0)
					{
						result[n * width + l] = 1;
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Dark, non-wall pixels in rc are marked 1, or 2 when near a wall. Near pixels connect
		/// components but add nothing to size. Components of at least minComp are summed, and touch
		/// is the share of that sum in components reaching rc's edge. For example, kept sizes 10
		/// (at the edge) and 30 give a return of 40 and touch 0.25.
		/// </summary>
		private static int CellInk(byte[] dark, byte[] wall, int W, Rectangle rc, int minComp, int nearPx, out double touch)
		{
			int width = rc.Width;
			int height = rc.Height;
			byte[] mask = new byte[width * height];
			byte[] near = NearWall(wall, W, rc, nearPx);
			bool any = false;
			for (int i = 0; i < height; i++)
			{
				int rowBase = (rc.Top + i) * W + rc.Left;
				for (int j = 0; j < width; j++)
				{
					if (dark[rowBase + j] != 0 && wall[rowBase + j] == 0)
					{
						mask[i * width + j] = (byte)((near[i * width + j] != 0) ? 2u : 1u);
						any = true;
					}
				}
			}
			touch = 0.0;
			if (!any)
			{
				return 0;
			}
			Stack<int> stack = new Stack<int>();
			int total = 0;
			int touching = 0;
			for (int k = 0; k < mask.Length; k++)
			{
				if (mask[k] != 1 && mask[k] != 2)
				{
					continue;
				}
				int size = 0;
				bool atEdge = false;
				// Adding 2 marks a pixel visited: 1 becomes 3 and 2 becomes 4, so size counts only
				// the 3s.
				mask[k] = (byte)(mask[k] + 2u);
				stack.Push(k);
				while (stack.Count > 0)
				{
					int p = stack.Pop();
					if (mask[p] == 3)
					{
						size++;
					}
					int y = p / width;
					int x = p - y * width;
					if (x == 0 || y == 0 || x == width - 1 || y == height - 1)
					{
						atEdge = true;
					}
					for (int l = -1; l <= 1; l++)
					{
						int ny = y + l;
						if (ny < 0 || ny >= height)
						{
							continue;
						}
						for (int m = -1; m <= 1; m++)
						{
							int nx = x + m;
							if (nx >= 0 && nx < width)
							{
								int nIdx = ny * width + nx;
								if (mask[nIdx] == 1 || mask[nIdx] == 2)
								{
									mask[nIdx] = (byte)(mask[nIdx] + 2u);
									stack.Push(nIdx);
								}
							}
						}
					}
				}
				if (size >= minComp)
				{
					total += size;
					if (atEdge)
					{
						touching += size;
					}
				}
			}
			touch = ((total == 0) ? 0.0 : ((double)touching / total));
			return total;
		}

		/// <summary>
		/// Two rectangles are side by side when their vertical overlap is at least half the shorter
		/// height and the horizontal gap is 0..tol, or stacked under the same rule turned 90
		/// degrees. Right is exclusive, so Right 100 and Left 103 give a gap of 3.
		/// </summary>
		private static bool Adjacent(Rectangle a, Rectangle b, int tol, out int gap)
		{
			gap = 0;
			int overlapY = Math.Min(a.Bottom, b.Bottom) - Math.Max(a.Top, b.Top);
			int overlapX = Math.Min(a.Right, b.Right) - Math.Max(a.Left, b.Left);
			if (overlapY * 2 >= Math.Min(a.Height, b.Height))
			{
				int gapRight = b.Left - a.Right;
				int gapLeft = a.Left - b.Right;
				if (gapRight >= 0 && gapRight <= tol)
				{
					gap = gapRight;
					return true;
				}
				if (gapLeft >= 0 && gapLeft <= tol)
				{
					gap = gapLeft;
					return true;
				}
			}
			if (overlapX * 2 >= Math.Min(a.Width, b.Width))
			{
				int gapBelow = b.Top - a.Bottom;
				int gapAbove = a.Top - b.Bottom;
				if (gapBelow >= 0 && gapBelow <= tol)
				{
					gap = gapBelow;
					return true;
				}
				if (gapAbove >= 0 && gapAbove <= tol)
				{
					gap = gapAbove;
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Finds the root and halves the path along the way by pointing each visited node at its
		/// grandparent.
		/// </summary>
		private static int Find(int[] p, int i)
		{
			while (p[i] != i)
			{
				p[i] = p[p[i]];
				i = p[i];
			}
			return i;
		}

		/// <summary>
		/// Each cell edge becomes the centre of its wall. With tEst = 3, Left 100 gives 98, the
		/// middle of wall pixels 97..99, and Right 200 gives 201. Clustered edges become the grid
		/// lines. Each cell's row and column are its nearest line index plus 1, and the span is the
		/// distance to its far edge's line.
		/// </summary>
		private static void BuildGrid(Table tb, double tEst, int tol)
		{
			List<double> xs = new List<double>();
			List<double> ys = new List<double>();
			int minX = int.MaxValue;
			int minY = int.MaxValue;
			int maxX = int.MinValue;
			int maxY = int.MinValue;
			foreach (Cell cell in tb.Cells)
			{
				Rectangle inner = cell.Inner;
				int left = inner.Left;
				int right = inner.Right;
				int top = inner.Top;
				int bottom = inner.Bottom;
				xs.Add((double)left - 0.5 - tEst / 2.0);
				xs.Add((double)right - 0.5 + tEst / 2.0);
				ys.Add((double)top - 0.5 - tEst / 2.0);
				ys.Add((double)bottom - 0.5 + tEst / 2.0);
				minX = Math.Min(minX, left);
				minY = Math.Min(minY, top);
				maxX = Math.Max(maxX, right);
				maxY = Math.Max(maxY, bottom);
			}
			List<double> colLines = Cluster(xs, tol);
			List<double> rowLines = Cluster(ys, tol);
			tb.Cols = Math.Max(1, colLines.Count - 1);
			tb.Rows = Math.Max(1, rowLines.Count - 1);
			int pad = (int)Math.Ceiling(tEst);
			tb.Bounds = Rectangle.FromLTRB(minX - pad, minY - pad, maxX + pad, maxY + pad);
			foreach (Cell cell2 in tb.Cells)
			{
				Rectangle inner2 = cell2.Inner;
				int c0 = Nearest(colLines, (double)inner2.Left - 0.5 - tEst / 2.0);
				int c1 = Nearest(colLines, (double)inner2.Right - 0.5 + tEst / 2.0);
				int r0 = Nearest(rowLines, (double)inner2.Top - 0.5 - tEst / 2.0);
				int r1 = Nearest(rowLines, (double)inner2.Bottom - 0.5 + tEst / 2.0);
				cell2.Col = c0 + 1;
				cell2.ColSpan = Math.Max(1, c1 - c0);
				cell2.Row = r0 + 1;
				cell2.RowSpan = Math.Max(1, r1 - r0);
			}
		}

		/// <summary>
		/// For each row, collects the column boundaries of the cells covering it, and marks a row
		/// when a cell continues into the next row. A new block starts where no cell crosses the
		/// row boundary and neither row's boundary set contains the other. Cells go to a block by
		/// their starting Row, and each block is gridded again.
		/// </summary>
		private static List<Table> SplitBlocks(Table tb, double tEst, int tol)
		{
			List<Table> list = new List<Table>();
			int rows = tb.Rows;
			if (rows <= 1)
			{
				list.Add(tb);
				return list;
			}
			HashSet<int>[] edges = new HashSet<int>[rows + 2];
			for (int i = 1; i <= rows; i++)
			{
				edges[i] = new HashSet<int>();
			}
			bool[] spanned = new bool[rows + 2];
			foreach (Cell cell in tb.Cells)
			{
				// The j <= rows limit keeps a span reaching past the last grid row inside the
				// arrays.
				for (int j = cell.Row; j < cell.Row + cell.RowSpan && j <= rows; j++)
				{
					edges[j].Add(cell.Col);
					edges[j].Add(cell.Col + cell.ColSpan);
				}
				for (int k = cell.Row; k < cell.Row + cell.RowSpan - 1 && k <= rows; k++)
				{
					spanned[k] = true;
				}
			}
			List<int> starts = new List<int> { 1 };
			for (int l = 1; l < rows; l++)
			{
				if (!spanned[l] && !edges[l].IsSubsetOf(edges[l + 1]) && !edges[l + 1].IsSubsetOf(edges[l]))
				{
					starts.Add(l + 1);
				}
			}
			if (starts.Count == 1)
			{
				list.Add(tb);
				return list;
			}
			starts.Add(rows + 1);
			for (int m = 0; m + 1 < starts.Count; m++)
			{
				List<Cell> part = new List<Cell>();
				foreach (Cell cell2 in tb.Cells)
				{
					if (cell2.Row >= starts[m] && cell2.Row < starts[m + 1])
					{
						part.Add(cell2);
					}
				}
				if (part.Count != 0)
				{
					Table table = new Table
					{
						Cells = part,
						Touch = tb.Touch,
						Group = tb.Group
					};
					BuildGrid(table, tEst, tol);
					list.Add(table);
				}
			}
			return list;
		}

		/// <summary>
		/// Sorts v in place and chains values whose consecutive difference is at most tol,
		/// returning each chain's mean. Chaining lets a cluster stretch wider than tol: with tol =
		/// 9, 10, 18 and 26 merge to 18.
		/// </summary>
		private static List<double> Cluster(List<double> v, int tol)
		{
			v.Sort();
			List<double> list = new List<double>();
			int start = 0;
			while (start < v.Count)
			{
				int end = start;
				double sum = v[start];
				while (end + 1 < v.Count && v[end + 1] - v[end] <= (double)tol)
				{
					end++;
					sum += v[end];
				}
				list.Add(sum / (double)(end - start + 1));
				start = end + 1;
			}
			return list;
		}

		/// <summary>
		/// Returns the index of the closest centre, keeping the earlier one on a tie.
		/// </summary>
		private static int Nearest(List<double> centers, double v)
		{
			int result = 0;
			for (int i = 1; i < centers.Count; i++)
			{
				if (Math.Abs(centers[i] - v) < Math.Abs(centers[result] - v))
				{
					result = i;
				}
			}
			return result;
		}

		/// <summary>
		/// For example, 1 mm at 300 dpi is 11.81 and rounds to 12. The result is never below 1.
		/// </summary>
		private static int ToPx(double mm, double dpi)
		{
			return Math.Max(1, (int)Math.Round(mm * dpi / 25.4));
		}

		/// <summary>
		/// Holds an inclusive bounding box, the pixel count and whether the region reaches the
		/// image edge.
		/// </summary>
		private struct Region
		{
			public int MinX;
			public int MinY;
			public int MaxX;
			public int MaxY;
			public long Area;
			public bool Border;
		}
	}
}
