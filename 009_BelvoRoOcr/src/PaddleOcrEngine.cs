using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.ML.OnnxRuntime;
using Microsoft.ML.OnnxRuntime.Tensors;

namespace BelvoRo.Ocr {
	// PP-OCRv6 small text detector + recognizer, run through ONNX Runtime.
	//
	// Pipeline: DB post-processing of the detector map (binarize, connected
	// components, min-area rectangle, box score, unclip), reading-order sort,
	// perspective crop of each box, recognizer resize/pad, CTC greedy decoding
	// with per-character boxes.
	internal sealed class PaddleOcrEngine : IDisposable {
		// ──────────────────────────────────────────────────────────────────
		public sealed class Options {
			public int     DetLimit          = 4000;  // max side of the detector input
			public float   Thresh            = 0.3F;  // binarization threshold
			public float   BoxThresh         = 0.6F;  // minimum box score
			public float   Unclip            = 1.5F;  // unclip ratio
			public float[] SplitThresholds   = { 0.5F, 0.6F, 0.7F }; // thresholds for re-splitting weak components
			public float   SplitMinScore     = 0.7F;
			public float   SplitMinHeight    = 0.85F;
			public float   SplitMaxLength    = 0.75F;
			public int     MaxCandidates     = 3000;  // max connected components examined
			public int     RecBatch          = 6;     // instances fed to the recognizer at once
			public bool    RecSameWidth      = true;  // only crops with equal padded widths share a batch
		}

		public sealed class Line {
			public string        Text;
			public double        Score;
			public Pt[]          Quad;
			public bool          Vertical;
			public string        Cell;
			public List<Char>    Chars = new List<Char>();
		}
		public sealed class Char {
			public string Text;
			public double X, Y, W, H;
		}

		private sealed class Crop {
			public Pt[]     Quad;
			public Pt[]     Box;
			public int      CropW;
			public int      CropH;
			public bool     Rotated;
			public BgrImage Image;
			public double   Ratio;
		}

		// ──────────────────────────────────────────────────────────────────
		// ImageNet mean/std.  The detector input is scaled by 1/255, then normalized with mean/std.
		private static readonly float[] DetMean = { 0.485F, 0.456F, 0.406F };
		private static readonly float[] DetStd  = { 0.229F, 0.224F, 0.225F };

		public const string DetFile = "PP-OCRv6_small_det.onnx";
		public const string RecFile = "PP-OCRv6_small_rec.onnx";
		public const string DictFile = "PP-OCRv6_small_rec.dict.txt";

		public static readonly string[] ModelNames = { "PP-OCRv6_small_det", "PP-OCRv6_small_rec" };
		private const int RecH = 48;
		private const int RecMinW = 320;
		private const int RecMaxW = 3200;

		private readonly InferenceSession mDet, mRec;
		private readonly string mDetIn, mDetOut, mRecIn, mRecOut;
		private readonly string[] mChars;
		// The models lie in a "models" directory under the application base directory.
		private static string ModelDir { get { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "models"); } }

		// The relative path of the first required file missing, else null.
		// The runtime (onnxruntime.dll, on Linux libonnxruntime.so) lies next to these assemblies, in the same directory.
		public static string MissingFile() {
			if (!File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "onnxruntime.dll"))
				&& !File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "libonnxruntime.so"))) {
				return "onnxruntime.dll";
			}
			foreach (string f in new[] { DetFile, RecFile, DictFile }) {
				if (!File.Exists(Path.Combine(ModelDir, f))) {
					return "models\\" + f;
				}
			}
			return null;
		}

		// Run options shared by every Run() call; disposed with the engine.
		private readonly RunOptions mRun = new RunOptions();

		// aThreads = intra-op thread count (0 = default); aArena = enable the CPU memory arena.
		public PaddleOcrEngine(int aThreads, bool aArena) {
			SessionOptions opts = new SessionOptions {
				GraphOptimizationLevel  = GraphOptimizationLevel.ORT_ENABLE_ALL,
				EnableCpuMemArena       = aArena,
				EnableMemoryPattern     = false,
			};
			if (aThreads > 0) {
				opts.IntraOpNumThreads = aThreads;
			}
			// Intra-op worker threads wait blocking instead of spinning between parallel sections.
			opts.AddSessionConfigEntry("session.intra_op.allow_spinning", "0");
			// Flush denormals to zero.
			opts.AddSessionConfigEntry("session.set_denormal_as_zero", "1");
			// Let the arena release its empty chunks after each run.
			if (aArena) {
				// Arena shrinkage applies only when the arena is on, and it is set on the run
				// options that every Run() shares.
				mRun.AddRunConfigEntry("memory.enable_memory_arena_shrinkage", "cpu:0");
			}
			try {
				mDet = new InferenceSession(Path.Combine(ModelDir, DetFile), opts);
				mRec = new InferenceSession(Path.Combine(ModelDir, RecFile), opts);
			} catch {
				if (mDet != null) mDet.Dispose();
				mRun.Dispose();
				throw;
			} finally {
				opts.Dispose();
			}
			mDetIn  = mDet.InputMetadata.Keys.First();  mDetOut = mDet.OutputMetadata.Keys.First();
			mRecIn  = mRec.InputMetadata.Keys.First();  mRecOut = mRec.OutputMetadata.Keys.First();
			// Index 0 is reserved for the CTC blank, so dictionary line k maps to class k + 1.
			// Empty lines stand for a space.
			List<string> chars = new List<string> { "" };
			foreach (string l in File.ReadAllLines(Path.Combine(ModelDir, DictFile), new UTF8Encoding(false))) {
				chars.Add(l.Length == 0 ? " " : l);
			}
			chars.Add(" "); // index 0 is the CTC blank; one trailing space entry follows the dictionary
			mChars = chars.ToArray();
		}

		public void Dispose() { mDet.Dispose(); mRec.Dispose(); mRun.Dispose(); }

		// ──────────────────────────────────────────────────────────────────
		public List<Line> Run(BgrImage aImg, Options aOpt, out long aDetMs, out long aRecMs) {
			Stopwatch sw = Stopwatch.StartNew();
			List<Pt[]> raw = Detect(aImg, aOpt);
			raw = SortQuads(raw);
			aDetMs = sw.ElapsedMilliseconds; sw.Restart();
			List<Line> lines = Recognize(aImg, raw, aOpt);
			aRecMs = sw.ElapsedMilliseconds;
			return lines;
		}

		// ======================================================================
		//  Detection
		//
		//  Tiny images are padded to at least 32 px, images with a short side under
		//  64 are scaled up to 64, the longest side is capped at DetLimit, and both
		//  sides are rounded to a multiple of 32.  Boxes are mapped back into the
		//  source image's coordinates.
		// ======================================================================
		private List<Pt[]> Detect(BgrImage aImg, Options aOpt) {
			// The destination size is taken before any padding, and padding only adds columns and
			// rows on the right and bottom.
			int destW = aImg.Width, destH = aImg.Height;
			// pad images narrower or shorter than 32 to >= 32
			if (aImg.Width + aImg.Height < 64) {
				if (aImg.Width < 32 || aImg.Height < 32) {
					BgrImage padded = new BgrImage(Math.Max(32, aImg.Width), Math.Max(32, aImg.Height));
					for (int y = 0; y < aImg.Height; y++) {
						Buffer.BlockCopy(aImg.Data, y * aImg.Width * 3, padded.Data, y * padded.Width * 3, aImg.Width * 3);
					}
					aImg = padded;
				}
			}
			int H = aImg.Height, Wdt = aImg.Width;
			// Images whose short side is under 64 are scaled up so that side becomes 64. For
			// example, 40×200 gives ratio 1.6 and becomes 64×320 before the DetLimit cap and the
			// rounding.
			double ratio = Math.Min(H, Wdt) < 64 ? 64.0 / Math.Min(H, Wdt) : 1;
			int h = (int)(H * ratio), w = (int)(Wdt * ratio);
			if (Math.Max(h, w) > aOpt.DetLimit) {
				double r = (double)aOpt.DetLimit / Math.Max(h, w);
				h = (int)(h * r); w = (int)(w * r);
			}
			// Rounds to the nearest multiple of 32 with a floor of 32. For example, 1000 gives
			// 31.25 × 32, which rounds to 992, and 10 becomes 32. The rounding can push a side
			// slightly past DetLimit.
			h = Math.Max((int)(Math.Round(h / 32.0) * 32), 32);
			w = Math.Max((int)(Math.Round(w / 32.0) * 32), 32);
			BgrImage resized = aImg.Resize(w, h);

			int n = w * h;
			float[] data = new float[3 * n];
			for (int c = 0; c < 3; c++) {
				// Folds (v/255 − mean)/std into one multiply-add per value. The loop also reorders
				// the pixels from interleaved BGR to planar NCHW, with plane c taking byte c of
				// each pixel.
				float scale = 1F / (255F * DetStd[c]), bias = -DetMean[c] / DetStd[c];
				int pl = c * n;
				for (int i = 0; i < n; i++) data[pl + i] = resized.Data[i * 3 + c] * scale + bias;
			}
			using (OrtValue x = OrtValue.CreateTensorValueFromMemory(data, new long[] { 1, 3, h, w }))
			using (IDisposableReadOnlyCollection<OrtValue> y = mDet.Run(mRun, new[] { mDetIn }, new[] { x }, new[] { mDetOut })) {
				long[] sh = y[0].GetTensorTypeAndShape().Shape;
				int outH = (int)sh[2], outW = (int)sh[3];
				float[] pred = y[0].GetTensorDataAsSpan<float>().ToArray();
				return DbPost(pred, outW, outH, destW, destH, aOpt);
			}
		}

		// DB post-processing: binarize, connected components,
		// per-component min-area rectangle, box-score filter, unclip.
		private static List<Pt[]> DbPost(float[] aPred, int W, int H, int aDestW, int aDestH, Options aOpt) {
			List<Pt[]> boxes = new List<Pt[]>();
			List<int[]> cand = new List<int[]>();            // run = {row, x0, x1}
			for (int y = 0; y < H; y++) {
				int row = y * W, x = 0;
				while (x < W) {
					if (aPred[row + x] <= aOpt.Thresh) { x++; continue; }
					int s = x;
					while (x < W && aPred[row + x] > aOpt.Thresh) x++;
					cand.Add(new[] { y, s, x - 1 });
				}
			}
			// components in row-major scan order; at most MaxCandidates are examined
			List<List<int[]>> comps = Groups(cand);
			// Components beyond MaxCandidates in scan order are never scored.
			int take = Math.Min(comps.Count, aOpt.MaxCandidates);
			for (int ci = 0; ci < take; ci++) {
				AddBox(boxes, comps[ci], aPred, W, H, aDestW, aDestH, aOpt);
			}
			return boxes;
		}

		// 8-connected components of the runs by union-find, ordered by their first run.
		// Within a row two runs are separated by a gap of at least one slot (runs are
		// maximal), so a row batch can never merge with itself.
		private static List<List<int[]>> Groups(List<int[]> aRuns) {
			int n = aRuns.Count;
			int[] p = new int[n];
			for (int i = 0; i < n; i++) p[i] = i;
			int ps = 0, pe = 0; // previous row batch [ps, pe)
			for (int i = 0; i < n;) {
				int y = aRuns[i][0], j = i;
				while (j < n && aRuns[j][0] == y) j++; // current row batch [i, j)
				// Links are made only when the previous batch is exactly the row above. An empty
				// row between two batches keeps them apart.
				if (pe > ps && aRuns[ps][0] == y - 1) {
					int k = ps;
					for (int c = i; c < j; c++) {
						int[] cur = aRuns[c];
						while (k < pe && aRuns[k][2] < cur[1] - 1) k++;
						for (int m = k; m < pe && aRuns[m][1] <= cur[2] + 1; m++) Union(p, m, c);
					}
				}
				ps = i; pe = j;
				i = j;
			}
			Dictionary<int, List<int[]>> byRoot = new Dictionary<int, List<int[]>>();
			List<List<int[]>> order = new List<List<int[]>>();
			// Walking i upward and adding a group the first time its root appears orders the
			// components by their first run.
			for (int i = 0; i < n; i++) {
				int k = Find(p, i);
				List<int[]> g;
				if (!byRoot.TryGetValue(k, out g)) { g = new List<int[]>(); byRoot[k] = g; order.Add(g); }
				g.Add(aRuns[i]);
			}
			return order;
		}

		private static void AddBox(List<Pt[]> aBoxes, List<int[]> aRuns, float[] aPred, int W, int H, int aDestW, int aDestH, Options aOpt) {
			double shortSide, longSide, score;
			Pt[] box = BoxOf(aRuns, aPred, W, H, out shortSide, out longSide, out score);
			if (box == null) return;
			if (aOpt.BoxThresh <= score) {
				EmitBox(aBoxes, box, W, H, aDestW, aDestH, aOpt);
				return;
			}
			// a component that fails the box threshold is re-examined at the split thresholds
			if (aOpt.SplitThresholds == null || aOpt.SplitThresholds.Length == 0) return;
			SplitBox(aBoxes, aRuns, aPred, W, H, aDestW, aDestH, aOpt, 0, shortSide, longSide);
		}

		private static Pt[] BoxOf(List<int[]> aRuns, float[] aPred, int W, int H, out double aShort, out double aLong, out double aScore) {
			List<Pt> px = new List<Pt>();
			foreach (int[] r in aRuns) {
				px.Add(new Pt(r[1], r[0]));
				// Only the two ends of each run are added. Interior pixels cannot be hull
				// vertices, and a one-pixel run adds a single point.
				if (r[2] != r[1]) px.Add(new Pt(r[2], r[0]));
			}
			Pt[] box = Geometry.MinAreaRect(Geometry.Hull(px), out aShort, out aLong);
			aScore = 0;
			// Components whose min-area rectangle has a short side under 3 are dropped and return
			// null with score 0.
			if (aShort < 3) return null;
			box = Geometry.OrderBox(box);
			aScore = BoxScoreFast(aPred, W, H, box);
			return box;
		}

		// One split level: the component's runs are re-binarized at
		// aOpt.SplitThresholds[aLevel] and regrouped.
		private static void SplitBox(List<Pt[]> aBoxes, List<int[]> aRuns, float[] aPred, int W, int H, int aDestW, int aDestH, Options aOpt, int aLevel, double aShort, double aLong) {
			float t = aOpt.SplitThresholds[aLevel];
			List<int[]> cand = new List<int[]>();
			foreach (int[] b in aRuns) {
				int row = b[0] * W;
				for (int x = b[1]; x <= b[2];) {
					if (aPred[row + x] <= t) { x++; continue; }
					int s = x;
					while (x <= b[2] && aPred[row + x] > t) x++;
					cand.Add(new[] { b[0], s, x - 1 });
				}
			}
			foreach (List<int[]> pieces in Groups(cand)) {
				double shortSide, longSide, score;
				Pt[] box = BoxOf(pieces, aPred, W, H, out shortSide, out longSide, out score);
				// A piece must keep at least SplitMinHeight of the parent's short side, or it is
				// taken for a fragment and skipped.
				if (box == null || shortSide < aShort * aOpt.SplitMinHeight) continue;
				// A piece longer than SplitMaxLength of the parent's long side still spans most of
				// the parent, so it is not emitted at this level. aShort and aLong stay the
				// original component's values at every recursion level.
				if (longSide > aLong * aOpt.SplitMaxLength) {
					// still too elongated: recurse one level lower, but only while a
					// lower threshold remains
					if (aLevel + 1 < aOpt.SplitThresholds.Length) {
						SplitBox(aBoxes, pieces, aPred, W, H, aDestW, aDestH, aOpt, aLevel + 1, aShort, aLong);
					}
				} else if (score >= aOpt.SplitMinScore) {
					EmitBox(aBoxes, box, W, H, aDestW, aDestH, aOpt);
				}
			}
		}

		// Unclip the box, drop it if its short side is under 5, and rescale it
		// into destination coordinates.
		private static void EmitBox(List<Pt[]> aBoxes, Pt[] box, int W, int H, int aDestW, int aDestH, Options aOpt) {
			double area = Math.Abs(PolyArea(box));
			double perim = 0;
			for (int k = 0; k < 4; k++) perim += Geometry.Dist(box[k], box[(k + 1) % 4]);
			if (perim <= 0) return;
			// The unclip distance is area × Unclip / perimeter. For example, a 100×20 box gives
			// 2000 × 1.5 / 240 = 12.5 px of outward growth on each side.
			Pt[] un = Geometry.OrderBox(Geometry.Expand(box, area * aOpt.Unclip / perim));
			// The short-side test runs after unclipping, so the limit of 5 applies to the grown
			// box.
			if (Math.Min(Geometry.Dist(un[0], un[1]), Geometry.Dist(un[0], un[3])) < 5) return;
			double fx = (double)aDestW / W, fy = (double)aDestH / H;
			Pt[] dst = new Pt[4];
			for (int k = 0; k < 4; k++) {
				// Coordinates are rounded and clamped to [0, destW] and [0, destH]. The upper
				// bound equals the size, not size − 1.
				double px = Math.Max(0, Math.Min(Math.Round(un[k].X * fx), aDestW));
				double py = Math.Max(0, Math.Min(Math.Round(un[k].Y * fy), aDestH));
				dst[k] = new Pt(px, py);
			}
			aBoxes.Add(dst);
		}

		private static int Find(int[] p, int i) { while (p[i] != i) { p[i] = p[p[i]]; i = p[i]; } return i; }
		/// <summary>
		/// The smaller index always becomes the root, so a component's root is its first run in
		/// scan order.
		/// </summary>
		private static void Union(int[] p, int a, int b) { a = Find(p, a); b = Find(p, b); if (a != b) { if (a < b) p[b] = a; else p[a] = b; } }
		private static double PolyArea(Pt[] p) {
			double s = 0;
			for (int i = 0; i < p.Length; i++) { Pt a = p[i], b = p[(i + 1) % p.Length]; s += a.X * b.Y - b.X * a.Y; }
			return s / 2;
		}

		// Mean of the probability map inside the quad, rasterized by scanlines
		// within its bounding window.
		private static double BoxScoreFast(float[] aPred, int W, int H, Pt[] aBox) {
			double xmin = Enumerable.Min(aBox.ToList(), p => p.X), xmax = Enumerable.Max(aBox.ToList(), p => p.X);
			double ymin = Enumerable.Min(aBox.ToList(), p => p.Y), ymax = Enumerable.Max(aBox.ToList(), p => p.Y);
			int xStart = Math.Max(0, Math.Min((int)Math.Floor(xmin), W - 1));
			int xEnd = Math.Max(0, Math.Min((int)Math.Ceiling(xmax), W - 1));
			int yStart = Math.Max(0, Math.Min((int)Math.Floor(ymin), H - 1));
			int yEnd = Math.Max(0, Math.Min((int)Math.Ceiling(ymax), H - 1));
			Pt[] poly = new Pt[4];
			// Vertices are truncated to ints relative to the window, so the scanline fill works in
			// pixel units.
			for (int k = 0; k < 4; k++) poly[k] = new Pt((int)(aBox[k].X - xStart), (int)(aBox[k].Y - yStart));
			int width = xEnd - xStart + 1, height = yEnd - yStart + 1;
			double sum = 0;
			long cnt = 0;
			for (int y = 0; y < height; y++) {
				double lo = double.MaxValue, hi = double.MinValue;
				for (int k = 0; k < 4; k++) {
					Pt a = poly[k], b = poly[(k + 1) % 4];
					if (y < Math.Min(a.Y, b.Y) || y > Math.Max(a.Y, b.Y)) continue;
					if (a.Y == b.Y) { lo = Math.Min(lo, Math.Min(a.X, b.X)); hi = Math.Max(hi, Math.Max(a.X, b.X)); }
					else { double x = a.X + (b.X - a.X) * (y - a.Y) / (b.Y - a.Y); lo = Math.Min(lo, x); hi = Math.Max(hi, x); }
				}
				// Rows that no edge crosses leave lo above hi and are skipped.
				if (lo > hi) continue;
				int x0 = Math.Max(0, (int)Math.Round(lo)), x1 = Math.Min(width - 1, (int)Math.Round(hi));
				int row = (yStart + y) * W + xStart;
				for (int x = x0; x <= x1; x++) { sum += aPred[row + x]; cnt++; }
			}
			// An empty rasterization scores 0, which fails any positive BoxThresh.
			return cnt > 0 ? sum / cnt : 0;
		}

		// ======================================================================
		//  Reading order: stable sort by (y₀, x₀), then boxes within 10 px of the
		//  same row are moved left-to-right.
		// ======================================================================
		private static List<Pt[]> SortQuads(List<Pt[]> aQuads) {
			// The original index breaks ties, so equal (y₀, x₀) boxes keep their detection order.
			List<Pt[]> s = aQuads.Select((q, i) => new { q, i }).OrderBy(t => t.q[0].Y).ThenBy(t => t.q[0].X).ThenBy(t => t.i).Select(t => t.q).ToList();
			for (int i = 0; i < s.Count - 1; i++)
				for (int j = i; j >= 0; j--) {
					// Each box bubbles left past earlier boxes while they sit within 10 px in y
					// and further right. Because the 10 px test is between neighbours, a row can
					// drift over several steps.
					if (!(Math.Abs(s[j + 1][0].Y - s[j][0].Y) < 10 && s[j + 1][0].X < s[j][0].X)) break;
					Pt[] t = s[j]; s[j] = s[j + 1]; s[j + 1] = t;
				}
			return s;
		}

		// ======================================================================
		//  Recognition
		//  The recognizer input is NCHW [N,3,48,W], scaled to [-1, 1].
		// ======================================================================
		private List<Line> Recognize(BgrImage aImg, List<Pt[]> aQuads, Options aOpt) {
			// crop every quad (aQuads is already in reading order after SortQuads;
			// the lines are returned in that order)
			List<Crop> work = new List<Crop>();
			foreach (Pt[] q in aQuads) {
				List<Pt> pts = new List<Pt>();
				foreach (Pt p in q) pts.Add(new Pt((int)p.X, (int)p.Y));
				double ss, ls;
				Pt[] b = Geometry.OrderBox(Geometry.MinAreaRect(Geometry.Hull(pts), out ss, out ls));
				int cw = (int)Math.Max(Geometry.Dist(b[0], b[1]), Geometry.Dist(b[2], b[3]));
				int ch = (int)Math.Max(Geometry.Dist(b[0], b[3]), Geometry.Dist(b[1], b[2]));
				if (cw <= 0 || ch <= 0) continue;
				double[] m = Geometry.InversePerspective(b, new[] { new Pt(0, 0), new Pt(cw, 0), new Pt(cw, ch), new Pt(0, ch) });
				if (m == null) continue;
				BgrImage sub = aImg.Warp(m, cw, ch);
				// A crop at least 1.5 times taller than wide is read as vertical text and turned
				// so that it runs horizontally.
				bool vertical = (double)ch / cw >= 1.5;
				if (vertical) sub = sub.Rot90();
				work.Add(new Crop { Quad = q, Box = b, CropW = cw, CropH = ch, Rotated = vertical,
					Image = sub, Ratio = (double)sub.Width / sub.Height });
			}
			// recognizer geometry: height fixed at 48, padded width = 48 * ratio clamped to [320, 3200];
			// crops are sorted by ratio so that equal padded widths fall into the same batch
			List<Crop> byRatio = work.Select((c, i) => new { c, i }).OrderBy(t => t.c.Ratio).ThenBy(t => t.i).Select(t => t.c).ToList();
			Dictionary<Crop, int> pw = new Dictionary<Crop, int>();
			foreach (Crop c in byRatio)
				pw[c] = Math.Min((int)(RecH * Math.Max(320.0 / 48.0, c.Ratio)), RecMaxW);
			Dictionary<Crop, Line> decoded = new Dictionary<Crop, Line>();
			int batchMax = Math.Max(1, aOpt.RecBatch);
			for (int rs = 0; rs < byRatio.Count;) {
				int re = rs + 1;
				while (re < byRatio.Count && re - rs < batchMax && (!aOpt.RecSameWidth || pw[byRatio[re]] == pw[byRatio[rs]])) re++;
				List<Crop> rows = byRatio.GetRange(rs, re - rs); rs = re;
				List<BgrImage> batch = new List<BgrImage>(); List<int> rw = new List<int>();
				int padW = 0;
				foreach (Crop c in rows) {
					int width = pw[c];
					BgrImage im;
					// Crops at the cap are squeezed to exactly 3200 px, without keeping their
					// aspect ratio.
					if (width >= RecMaxW) {
						im = c.Image.Resize(RecMaxW, RecH);
						rw.Add(RecMaxW);
					} else {
						// Below the cap, the crop keeps its aspect ratio at height 48 and never
						// exceeds its padded width. rw records the real width for mapping
						// characters back.
						int nw = (int)Math.Ceiling(RecH * c.Ratio);
						if (nw > width) nw = width;
						if (nw < 1) nw = 1;
						im = c.Image.Resize(nw, RecH);
						rw.Add(nw);
					}
					batch.Add(im); padW = Math.Max(padW, width);
				}
				int nn = rows.Count;
				int plane = RecH * padW;
				// Columns right of each image stay 0, which is mid-range after the scaling below.
				float[] data = new float[nn * 3 * plane]; // right pad = 0
				for (int i = 0; i < nn; i++) {
					BgrImage im = batch[i];
					for (int c = 0; c < 3; c++) {
						int pl = (i * 3 + c) * plane;
						for (int y = 0; y < RecH; y++)
							for (int x = 0; x < im.Width; x++)
								data[pl + y * padW + x] = (im.Data[(y * im.Width + x) * 3 + c] / 127.5F) - 1F;
					}
				}
				using (OrtValue x = OrtValue.CreateTensorValueFromMemory(data, new long[] { nn, 3, RecH, padW }))
				using (IDisposableReadOnlyCollection<OrtValue> y = mRec.Run(mRun, new[] { mRecIn }, new[] { x }, new[] { mRecOut })) {
					long[] sh = y[0].GetTensorTypeAndShape().Shape;
					// The recognizer output is read as [N, T, C]: timesteps by classes for each
					// batch entry.
					int tT = (int)sh[1], tC = (int)sh[2];
					// The copy keeps the probabilities usable after the output collection is
					// disposed.
					float[] prob = y[0].GetTensorDataAsSpan<float>().ToArray();
					for (int i = 0; i < nn; i++) {
						Crop c = rows[i];
						Line l = Decode(prob, i, tT, tC, padW, rw[i], c);
						if (l != null) decoded[c] = l;
					}
				}
			}
			List<Line> lines = new List<Line>();
			// Iterating over work restores reading order from the ratio-sorted batches. Crops that
			// decode to nothing are left out.
			foreach (Crop c in work) { Line l; if (decoded.TryGetValue(c, out l)) lines.Add(l); }
			return lines;
		}

		// CTC greedy decode: per-timestep max probability, drop consecutive
		// duplicates and the CTC blank; leading and trailing spaces are trimmed.
		// Each character gets a box from its timestep's position in the crop bitmap.
		private Line Decode(float[] aProb, int n, int T, int C, int aPadW, int aResizedW, Crop aCrop) {
			List<int> idx = new List<int>();
			List<string> ch = new List<string>();
			double conf = 0;
			int last = -1;
			for (int tIdx = 0; tIdx < T; tIdx++) {
				int baseIdx = (n * T + tIdx) * C;
				int best = 0; float bestP = aProb[baseIdx];
				for (int c = 1; c < C; c++) if (aProb[baseIdx + c] > bestP) { bestP = aProb[baseIdx + c]; best = c; }
				// Repeats collapse only when consecutive. last is updated on blanks too, so a
				// blank between two equal classes lets the second one count.
				bool keep = best != 0 && best != last;
				last = best;
				// A class index beyond the dictionary yields an empty string rather than an
				// exception.
				if (keep) { idx.Add(tIdx); ch.Add(best < mChars.Length ? mChars[best] : ""); conf += bestP; }
			}
			int s = 0, e = ch.Count - 1;
			while (s <= e && ch[s] == " ") s++;
			while (e >= s && ch[e] == " ") e--;
			if (s > e) return null;
			// The score averages every kept timestep, including the spaces that were trimmed off
			// the text.
			Line line = new Line { Score = conf / idx.Count, Quad = aCrop.Quad, Vertical = aCrop.Rotated };
			StringBuilder sb = new StringBuilder();
			for (int i = s; i <= e; i++) sb.Append(ch[i]);
			line.Text = sb.ToString();
			int Warp = aCrop.Image.Width, Hi = aCrop.Image.Height;
			// timestep → column of the crop bitmap
			double step = (double)aPadW / T * ((double)Warp / aResizedW);
			int cnt = e - s + 1;
			double[] mc = new double[cnt];
			string[] mt = new string[cnt];
			for (int i = 0; i < cnt; i++) {
				// Each character's centre is the middle of its timestep.
				mc[i] = (idx[s + i] + 0.5) * step;
				mt[i] = ch[s + i];
			}
			// character pitch: median distance between neighbouring characters, per width unit
			List<double> spacing = new List<double>();
			for (int i = 0; i + 1 < cnt; i++)
				if (mt[i] != " " && mt[i + 1] != " ") spacing.Add((mc[i + 1] - mc[i]) / ((Units(mt[i]) + Units(mt[i + 1])) / 2.0));
			double spacedUnit = Hi * 0.8;
			if (spacing.Count > 0) {
				spacing.Sort();
				// The median pitch is clamped to [0.45, 1.5] × crop height. With no pairs to
				// measure, 0.8 × height is used.
				spacedUnit = Math.Max(Hi * 0.45, Math.Min(Hi * 1.5, spacing[spacing.Count / 2]));
			}
			double[] l = new double[cnt], r = new double[cnt];
			for (int i = 0; i < cnt; i++) {
				if (mt[i] == " ") continue;
				double half = spacedUnit * Units(mt[i]) / 2;
				// Neighbours that share a boundary meet at the midpoint of their centres.
				// Otherwise the edge lies half a unit width out from the centre.
				double left = i > 0 && Joined(mt, mc, i - 1, spacedUnit) ? (mc[i - 1] + mc[i]) / 2 : mc[i] - half;
				double right = i + 1 < cnt && Joined(mt, mc, i, spacedUnit) ? (mc[i] + mc[i + 1]) / 2 : mc[i] + half;
				if (i > 0 && mt[i - 1] != " ") left = Math.Max(left, (mc[i - 1] + mc[i]) / 2);
				if (i + 1 < cnt && mt[i + 1] != " ") right = Math.Min(right, (mc[i] + mc[i + 1]) / 2);
				l[i] = Math.Max(0, left);
				r[i] = Math.Min(Warp, right);
				// Each box is kept at least 0.5 px wide, even where clamping collapses it.
				if (r[i] <= l[i]) r[i] = Math.Min(Warp, l[i] + 0.5);
			}
			// spaces fill the gap between their neighbours
			for (int i = 0; i < cnt; i++) {
				if (mt[i] != " ") continue;
				// A space runs from its left neighbour's right edge to the next non-space's left
				// edge. At the line ends it falls back to a quarter unit either side of its
				// centre.
				double prev = i > 0 ? r[i - 1] : mc[i] - spacedUnit * 0.25, nxt = mc[i] + spacedUnit * 0.25;
				for (int j = i + 1; j < cnt; j++) if (mt[j] != " ") { nxt = l[j]; break; }
				if (nxt <= prev) nxt = prev + 0.5;
				l[i] = prev; r[i] = nxt;
			}
			for (int i = 0; i < cnt; i++)
				line.Chars.Add(MapChar(aCrop, mt[i], l[i], r[i], Hi));
			return line;
		}

		// Maps a column band [l, r] of the crop bitmap back onto the page through the
		// crop box; the result is the band's axis-aligned bounding box.
		private static Char MapChar(Crop c, string aText, double l, double r, int Hi) {
			Pt[] local;
			if (c.Rotated) // the crop was rotated by 90°, so the band runs along the other axis
				local = new[] { new Pt(c.CropW, l), new Pt(c.CropW, r), new Pt(c.CropW - Hi, r), new Pt(c.CropW - Hi, l) };
			else
				local = new[] { new Pt(l, 0), new Pt(r, 0), new Pt(r, Hi), new Pt(l, Hi) };
			double minX = double.MaxValue, minY = double.MaxValue, maxX = double.MinValue, maxY = double.MinValue;
			foreach (Pt q in local) {
				// The band is mapped by u, v along the box edges 0→1 and 0→3. This is an affine
				// approximation of the warp.
				double u = q.X / c.CropW, v = q.Y / c.CropH;
				double px = c.Box[0].X + u * (c.Box[1].X - c.Box[0].X) + v * (c.Box[3].X - c.Box[0].X);
				double py = c.Box[0].Y + u * (c.Box[1].Y - c.Box[0].Y) + v * (c.Box[3].Y - c.Box[0].Y);
				minX = Math.Min(minX, px); maxX = Math.Max(maxX, px);
				minY = Math.Min(minY, py); maxY = Math.Max(maxY, py);
			}
			// Width and height are floored at 0.1, so no box is degenerate.
			return new Char { Text = aText, X = minX, Y = minY, W = Math.Max(0.1, maxX - minX), H = Math.Max(0.1, maxY - minY) };
		}

		private static double Units(string s) { return IsHalf(s) ? 0.5 : 1; }
		// Two neighbouring non-space characters whose centres are close enough to share a boundary.
		private static bool Joined(string[] tx, double[] cx, int i, double unit) {
			if (tx[i] == " " || tx[i + 1] == " ") return false;
			// Centres may lie up to the mean unit width plus 2 units apart and still count as
			// joined.
			return cx[i + 1] - cx[i] <= unit * ((Units(tx[i]) + Units(tx[i + 1])) / 2.0 + 2);
		}
		// ASCII and half-width katakana count as half-width characters.
		private static bool IsHalf(string s) {
			if (s.Length != 1) return false;
			char ch = s[0];
			// Half-width covers U+FF61 to U+FF9F. Multi-character entries always count as
			// full-width.
			return ch < 128 || (ch >= 0xff61 && ch <= 0xff9f);
		}
	}
}
