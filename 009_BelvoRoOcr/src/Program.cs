/*
 * Reads JSON commands from standard input and writes JSON answers to standard output, either once
 * per process or one line per command in --serve mode. Answer parses a command and dispatches it:
 * "ocr" goes to Ocr, which loads the image, optionally crops it to a region, runs the engine or
 * the table reader, and shifts all coordinates back to the full image. The engine is created on
 * the first ocr request and kept in a static field for later ones. mBusy is shared by the request
 * loop and the idle timer so the timer cannot end the process mid-request, and mLastTicks records
 * when the last answer finished.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Threading;
using System.Web.Script.Serialization;
using Microsoft.ML.OnnxRuntime;

namespace BelvoRo.Ocr
{
	// 命令と答えは JSON。
	//   単発 : 標準入力の命令 1 つに答えを書いて終わる
	//   常駐 : --serve [--idle <秒>]  … 行単位の JSON（1 行の命令に 1 行の答え）
	//             ／--idle：何もせずに指定の秒数が過ぎたら自分で終わる（親が居なくなった時の
	//                備え。親が正式に送る終いの命令は {"cmd":"quit"}）
	internal static class Program
	{
		/// <summary>
		/// MaxJsonLength is raised from the serializer's default limit so large requests and
		/// replies with many lines and characters still serialize.
		/// </summary>
		private static readonly JavaScriptSerializer mJson = new JavaScriptSerializer { MaxJsonLength = int.MaxValue };

		/// <summary>
		/// Built on the first ocr request using that request's threads and arena values; later
		/// requests reuse it, so their threads and arena have no effect.
		/// </summary>
		private static PaddleOcrEngine mEngine;
		/// <summary>
		/// Both the request loop and the idle timer claim this with CompareExchange from 0 to 1, so
		/// only one of them holds it at a time.
		/// </summary>
		private static int mBusy;                          // 1 の間は「今処理中」
		// 最後に答えを返し終えた時刻（--idle の見張りが読む）
		private static long mLastTicks = DateTime.UtcNow.Ticks;

		/// <summary>
		/// Both modes return 0; failures that Answer catches come back as ok:false replies, not as
		/// exit codes.
		/// </summary>
		private static int Main(string[] args)
		{
			bool serve = args.Length > 0 && args[0] == "--serve";
			// Passing false means no byte order mark is emitted, so the reply bytes start directly
			// with the JSON.
			var utf8 = new UTF8Encoding(false);
			if (!serve)
			{
				string text;
				// Single mode reads to the end of input, so the parent must close its side of the
				// pipe before any answer is written.
				using (var stdin = new StreamReader(Console.OpenStandardInput(), utf8)) text = stdin.ReadToEnd();
				var single = Answer(text);
				byte[] outBytes = utf8.GetBytes(mJson.Serialize(single));
				// Raw UTF-8 bytes go straight to the output stream, bypassing the console's own
				// encoding.
				using (Stream o = Console.OpenStandardOutput()) o.Write(outBytes, 0, outBytes.Length);
				return 0;
			}
			// 常駐。--idle N：N 秒なにもしなければ自分で終わる。0 は切る。
			int idle = 0;
			// The bound stops one short of the end so args[i + 1] exists; a later --idle overrides
			// an earlier one, and an unparsable value leaves idle at 0, which disables the timer.
			for (int i = 1; i + 1 < args.Length; i++)
				if (args[i] == "--idle") int.TryParse(args[i + 1], NumberStyles.Integer, CultureInfo.InvariantCulture, out idle);
			// 処理中（OCR）は数えない
			var sleep = idle > 0
				? new Timer(_ =>
				{
					// If a request holds the flag, this tick is skipped, so time spent inside
					// Answer never triggers an exit; ticks come every 15 s, so the exit can follow
					// the idle limit by up to 15 s.
					if (Interlocked.CompareExchange(ref mBusy, 1, 0) != 0) return;
					// Integer division truncates to whole seconds; with --idle 60, 59.9 s of quiet
					// gives 59 and does not exit.
					if ((DateTime.UtcNow.Ticks - Interlocked.Read(ref mLastTicks)) / TimeSpan.TicksPerSecond >= idle)
						Environment.Exit(0);
					Interlocked.Exchange(ref mBusy, 0);
				}, null, 15000, 15000)
				: null;
			using (var stdin = new StreamReader(Console.OpenStandardInput(), utf8))
			using (Stream stdout = Console.OpenStandardOutput())
			{
				string line;
				while ((line = stdin.ReadLine()) != null)
				{
					// Blank lines get no reply at all, so the parent must not wait for one.
					if (line.Trim().Length == 0) continue;
					while (Interlocked.CompareExchange(ref mBusy, 1, 0) != 0) Thread.Yield();
					Dictionary<string, object> reply;
					// The finally block stamps mLastTicks before releasing mBusy, so the timer
					// sees the fresh time once it can claim the flag; exceptions that Answer does
					// not catch still release the flag and then leave Main.
					try { reply = Answer(line); }
					finally { Interlocked.Exchange(ref mLastTicks, DateTime.UtcNow.Ticks); Interlocked.Exchange(ref mBusy, 0); }
					// JSON escapes newlines inside strings, so each reply fits on the single line
					// that the trailing "\n" ends.
					byte[] bytes = utf8.GetBytes(mJson.Serialize(reply) + "\n");
					stdout.Write(bytes, 0, bytes.Length);
					// Flushing after every reply lets the parent read it at once instead of
					// waiting for buffered output.
					stdout.Flush();
					// Only the quit reply carries bye "1"; the loop also ends when standard input
					// closes.
					if (Str(reply, "bye", "") == "1") break;
				}
			}
			GC.KeepAlive(sleep);  // 常駐寿命中は番人を集めない
			// The engine is disposed only here at the end of serve mode; single mode returns
			// without disposing it.
			if (mEngine != null) mEngine.Dispose();
			return 0;
		}

		// 1 つの命令を受け、返す答えを作る。
		private static Dictionary<string, object> Answer(string aText)
		{
			try
			{
				// Input "null" yields an empty dictionary, which falls to the unknown-command
				// reply; malformed JSON throws ArgumentException, which the filter below turns
				// into a failure reply.
				var req = mJson.Deserialize<Dictionary<string, object>>(aText) ?? new Dictionary<string, object>();
				switch (Str(req, "cmd", ""))
				{
					case "ocr":     return Ocr(req);
					case "version":
						var v = Ok();
						v["version"]   = typeof(Program).Assembly.GetName().Version.ToString();
						v["models"]    = PaddleOcrEngine.ModelNames;
						v["available"] = PaddleOcrEngine.MissingFile() == null;
						return v;
					case "quit":
						var bye = Ok();
						bye["bye"] = "1";
						return bye;
					default:
						return Fail("未定義の命令です: " + Str(req, "cmd", ""));
				}
			}
			catch (OcrException e) { return Fail(e.Message); }
			catch (OnnxRuntimeException e) { return Fail("ONNX Runtime: " + e.Message); }
			catch (Exception e) when (e is IOException || e is UnauthorizedAccessException
				|| e is ArgumentException || e is InvalidOperationException
				|| e is System.Runtime.InteropServices.ExternalException
				|| e is DllNotFoundException || e is BadImageFormatException
				|| e is TypeInitializationException || e is OutOfMemoryException)
			{
				// Exception types outside this list are not caught here and propagate to the
				// caller.
				return Fail(e.GetType().Name + ": " + e.Message);
			}
		}

		// 絵の文字を読む。region（x, y, w, h）があればその範囲だけを読み、座標は元の絵に戻す。
		// tables が立っていれば表組も読む。
		private static Dictionary<string, object> Ocr(Dictionary<string, object> aReq)
		{
			var sw = System.Diagnostics.Stopwatch.StartNew();
			string file = Str(aReq, "image", "");
			// An OcrException reaches the caller as a failure reply carrying just this message.
			if (string.IsNullOrEmpty(file) || !File.Exists(file)) throw new OcrException("絵のファイルがありません: " + file);
			if (mEngine == null)
			{
				string missing = PaddleOcrEngine.MissingFile();
				if (missing != null) throw new OcrException("OCR のモデルがありません: " + missing);
				// threads defaults to 0, and arena is on unless the request sends a value other
				// than 1.
				mEngine = new PaddleOcrEngine(Int(aReq, "threads", 0), Int(aReq, "arena", 1) == 1);
			}
			BgrImage img = BgrImage.Load(file);
			int fullW = img.Width, fullH = img.Height;
			int[] region = IntArray(aReq, "region");
			int offX = 0, offY = 0;
			if (region != null && region.Length == 4)
			{
				// Example: region [-10, 5, 100, 50] on an 80x40 image gives rx 0, ry 5, rw min(80,
				// 90) = 80, rh min(35, 50) = 35. A region without exactly four numbers is ignored
				// and the whole image is read.
				int rx = Math.Max(0, region[0]);
				int ry = Math.Max(0, region[1]);
				// The region is clipped to the image; a negative x or y is moved to 0 and the
				// width or height shrinks by the same amount.
				int rw = Math.Min(img.Width - rx, region[2] + Math.Min(0, region[0]));
				int rh = Math.Min(img.Height - ry, region[3] + Math.Min(0, region[1]));
				// An origin past the image edge or a zero size lands here; this reply omits the
				// timing fields.
				if (rw <= 0 || rh <= 0)
				{
					var empty = Ok();
					empty["width_px"] = fullW;
					empty["height_px"] = fullH;
					empty["lines"] = new List<object>();
					return empty;
				}
				img = img.Crop(rx, ry, rw, rh);
				offX = rx;
				// These offsets are added back to every quad and character position in the reply.
				offY = ry;
			}
			// det_limit is clamped to 256..8000, default 4000; for example 100 becomes 256 and
			// 10000 becomes 8000.
			var opt = new PaddleOcrEngine.Options { DetLimit = Math.Max(256, Math.Min(8000, Int(aReq, "det_limit", 4000))) };
			// Only 0 clears the split thresholds; the float settings below keep the Options
			// defaults when absent or unconvertible.
			if (Int(aReq, "split", 1) == 0) opt.SplitThresholds = null;
			opt.SplitMinScore = Float(aReq, "split_score", opt.SplitMinScore);
			opt.SplitMinHeight = Float(aReq, "split_height", opt.SplitMinHeight);
			opt.SplitMaxLength = Float(aReq, "split_len", opt.SplitMaxLength);
			if (Int(aReq, "rec_same", 1) == 0) opt.RecSameWidth = false;
			// rec_batch is clamped to 1..64.
			opt.RecBatch = Math.Max(1, Math.Min(64, Int(aReq, "rec_batch", opt.RecBatch)));
			List<PaddleOcrEngine.Line> lines;
			long detMs, recMs;
			TableOcr.Result table = null;
			// Only a JSON true enables tables; a string "true" or the number 1 does not.
			if (Bool(aReq, "tables"))
			{
				// dpi defaults to 300 when the request omits it.
				table = TableOcr.Run(mEngine, img, Int(aReq, "dpi", 300), opt);
				lines = table.Lines;
				detMs = table.DetMs;
				recMs = table.RecMs;
			}
			else
				lines = mEngine.Run(img, opt, out detMs, out recMs);
			var arr = new List<object>();
			foreach (var ln in lines)
			{
				var q = new List<object>();
				// Quads are flattened to x, y pairs; character widths and heights below are sizes,
				// so they get no offset.
				foreach (var p in ln.Quad) { q.Add(Round2(p.X + offX)); q.Add(Round2(p.Y + offY)); }
				var cs = new List<object>();
				foreach (var c in ln.Chars)
					cs.Add(new Dictionary<string, object> { { "t", c.Text }, { "x", Round2(c.X + offX) }, { "y", Round2(c.Y + offY) }, { "w", Round2(c.W) }, { "h", Round2(c.H) } });
				var entry = new Dictionary<string, object>
				{
					{ "text", ln.Text },
					{ "score", Math.Round(ln.Score, 4) },
					{ "quad", q },
					{ "vertical", ln.Vertical },
					{ "chars", cs }
				};
				if (ln.Cell != null) entry["cell"] = ln.Cell;
				arr.Add(entry);
			}
			var r = Ok();
			// Width and height report the full image even when only a region was read.
			r["width_px"] = fullW;
			r["height_px"] = fullH;
			r["lines"] = arr;
			r["det_ms"] = detMs;
			r["rec_ms"] = recMs;
			if (table != null)
			{
				var tablesOut = new List<object>();
				foreach (var t in table.Tables)
				{
					var cellsOut = new List<object>();
					foreach (var cell in t.Cells)
					{
						var cq = new List<object>();
						foreach (var p in cell.Quad) { cq.Add(Round2(p.X + offX)); cq.Add(Round2(p.Y + offY)); }
						cellsOut.Add(new Dictionary<string, object>
						{
							{ "row", cell.Row }, { "col", cell.Col }, { "rowspan", cell.RowSpan }, { "colspan", cell.ColSpan },
							{ "empty", cell.Empty }, { "text", cell.Text }, { "quad", cq }
						});
					}
					tablesOut.Add(new Dictionary<string, object> { { "index", t.Index }, { "rows", t.Rows }, { "cols", t.Cols }, { "cells", cellsOut } });
				}
				r["tables"] = tablesOut;
				r["table_split_ms"] = table.SplitMs;
				r["table_cells_ms"] = table.CellsMs;
				r["table_page_ms"] = table.PageMs;
				r["cells_read"] = table.CellsRead;
				r["cells_rechecked"] = table.CellsRechecked;
				r["cells_retried"] = table.CellsRetried;
				r["skew_deg"] = Math.Round(table.SkewDeg, 3);
			}
			r["elapsed_ms"] = sw.ElapsedMilliseconds;
			// 大きな絵を早めに手放す
			img = null;
			lines = null;
			table = null;
			GC.Collect();
			return r;
		}

		// ---- 小物 ---------------------------------------------------------

		private static double Round2(double v) { return Math.Round(v, 2, MidpointRounding.AwayFromZero); }

		private static Dictionary<string, object> Ok() { return new Dictionary<string, object> { { "ok", true } }; }

		private static Dictionary<string, object> Fail(string aMessage)
		{
			return new Dictionary<string, object> { { "ok", false }, { "error", aMessage } };
		}

		/// <summary>
		/// Returns def for a null dictionary, a missing key or a null value; other values are
		/// converted invariantly, so cmd 5 becomes "5".
		/// </summary>
		private static string Str(Dictionary<string, object> d, string k, string def)
		{
			object v;
			if (d == null || !d.TryGetValue(k, out v) || v == null) return def;
			return Convert.ToString(v, CultureInfo.InvariantCulture);
		}

		private static int Int(Dictionary<string, object> d, string k, int def)
		{
			object v;
			if (d == null || !d.TryGetValue(k, out v) || v == null) return def;
			// Values that cannot be converted, such as "abc" or a number too large for int, fall
			// back to def.
			try { return Convert.ToInt32(v, CultureInfo.InvariantCulture); }
			catch (FormatException) { return def; }
			catch (InvalidCastException) { return def; }
			catch (OverflowException) { return def; }
		}

		private static bool Bool(Dictionary<string, object> d, string k)
		{
			object v;
			// Only a real boolean true counts; anything else, including a missing key, is false.
			return d != null && d.TryGetValue(k, out v) && v is bool && (bool)v;
		}

		private static float Float(Dictionary<string, object> d, string k, float def)
		{
			object v;
			if (d == null || !d.TryGetValue(k, out v) || v == null) return def;
			// Uses the same fallback rules as Int, but converts to float.
			try { return Convert.ToSingle(v, CultureInfo.InvariantCulture); }
			catch (FormatException) { return def; }
			catch (InvalidCastException) { return def; }
			catch (OverflowException) { return def; }
		}

		// 数値の並び（region）。数えられなければ null。
		private static int[] IntArray(Dictionary<string, object> d, string k)
		{
			object v;
			if (d == null || !d.TryGetValue(k, out v) || v == null) return null;
			// A value that is not a list yields null; one bad element discards the whole array
			// instead of a partial result.
			var list = v as IList;
			if (list == null) return null;
			var arr = new int[list.Count];
			try { for (int i = 0; i < list.Count; i++) arr[i] = Convert.ToInt32(list[i], CultureInfo.InvariantCulture); }
			catch (FormatException) { return null; }
			catch (InvalidCastException) { return null; }
			catch (OverflowException) { return null; }
			return arr;
		}
	}
}
