/*
 * Runs the OCR module on a generated two-line PNG, both through TextRecognizer and as a child
 * process. The tests check the recognised text, the line boxes and the JSON replies. Module writes
 * all input at once and reads all output at once, so each call sends a batch of requests and
 * returns every reply together.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Xunit;

namespace CSharp.Tests
{
	// 009 BelvoRo.Ocr.Module as its parent starts it: <app>/BelvoRo.Ocr/BelvoRo.Ocr.Module.exe, JSON on stdin/stdout.
	public class OcrModuleTests
	{
		/// <summary>
		/// Closing stdin lets the module see the end of its input. Reading stdout to the end before
		/// WaitForExit keeps a full output pipe from blocking the exit, which must come within 60
		/// seconds.
		/// </summary>
		static string Module(string aArgs, string aInput)
		{
			string exe = Path.Combine(Path.GetDirectoryName(new Uri(typeof(OcrModuleTests).Assembly.CodeBase).LocalPath), "BelvoRo.Ocr", "BelvoRo.Ocr.Module.exe");
			var p = Process.Start(new ProcessStartInfo(exe, aArgs) { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true });
			p.StandardInput.Write(aInput);
			p.StandardInput.Close();
			string output = p.StandardOutput.ReadToEnd();
			Assert.True(p.WaitForExit(60000));
			return output;
		}

		/// <summary>
		/// Draws the two lines in black on white, at y 50 and 150, and returns the PNG path. The
		/// folder is passed out through aDir so the caller can delete it.
		/// </summary>
		static string TwoLines(out string aDir)
		{
			aDir = Path.Combine(Path.GetTempPath(), "ocr-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(aDir);
			string png = Path.Combine(aDir, "two.png");
			using (var bmp = new Bitmap(900, 260))
			using (var g = Graphics.FromImage(bmp))
			using (var font = new Font("DejaVu Sans", 36, GraphicsUnit.Pixel))
			{
				g.Clear(Color.White);
				g.DrawString("Invoice number 2024", font, Brushes.Black, 40, 50);
				g.DrawString("Total amount 1,250 yen", font, Brushes.Black, 40, 150);
				bmp.Save(png, ImageFormat.Png);
			}
			return png;
		}

		// 012's TextRecognizer reads the same page through OcrClient, which starts the module from <app>/BelvoRo.Ocr/.
		[Fact]
		public void TextRecognizer_Ocr_ReturnsThePrintedLines()
		{
			string png = TwoLines(out string dir);
			using (var recognizer = new BelvoRo.TextRecognition.TextRecognizer(null))
			{
				// The image's pixel size is passed along with its path.
				var page = recognizer.Ocr(png, 900, 260);
				Assert.Equal(new[] { "Invoice number 2024", "Total amount 1,250 yen" }, page.Blocks.Select(b => b.Text));
			}
			Directory.Delete(dir, true);
		}

		[Fact]
		public void Version_ReportsRuntimeAndModelsAvailable()
		{
			Assert.Contains("\"available\":true", Module("", "{\"cmd\":\"version\"}"));
		}

		[Fact]
		public void Serve_ReadsPrintedLinesWithBoxes_AndRefusesMissingImage()
		{
			string png = TwoLines(out string dir);
			// Four newline-separated requests go in one stream: a readable image, a missing image,
			// quit and version.
			string[] replies = Module("--serve", "{\"cmd\":\"ocr\",\"image\":\"" + png + "\"}\n{\"cmd\":\"ocr\",\"image\":\"" + Path.Combine(dir, "none.png")
				+ "\"}\n{\"cmd\":\"quit\"}\n{\"cmd\":\"version\"}\n").Split(new[] { '\n' }, StringSplitOptions.RemoveEmptyEntries);
			Directory.Delete(dir, true);

			Assert.Equal(3, replies.Length);   // quit ends the loop before the last request
			var lines = Regex.Matches(replies[0], "\"text\":\"([^\"]*)\",\"score\":[0-9.E-]+,\"quad\":\\[([^\\]]*)\\]").Cast<Match>().ToList();
			Assert.Equal(new[] { "Invoice number 2024", "Total amount 1,250 yen" }, lines.Select(m => m.Groups[1].Value));
			// The second number of each quad list is parsed as a height on the image. The ranges
			// below bracket the y positions 50 and 150 that the lines were drawn at.
			double[] top = lines.Select(m => double.Parse(m.Groups[2].Value.Split(',')[1], CultureInfo.InvariantCulture)).ToArray();
			Assert.InRange(top[0], 40, 70);
			Assert.InRange(top[1], 140, 170);
			Assert.StartsWith("{\"ok\":false,\"error\":", replies[1]);
			Assert.Contains("\"bye\":\"1\"", replies[2]);
		}
	}
}
