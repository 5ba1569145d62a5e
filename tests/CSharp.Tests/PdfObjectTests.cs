/*
 * xUnit builds a new instance of this class for each test and calls Dispose after it, so each test
 * gets its own temporary folder and BelvoRo.Pdf.Object. Results come back as DataClass trees in
 * which resultCode "0" means success. Ok asserts that code and shows message and ex on failure.
 * MakePdf writes a small PDF by hand, byte offsets and xref table included.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Text;
using BelvoRo.Data;
using Xunit;

namespace CSharp.Tests
{
	// 011 BelvoRo.Pdf.Object as AppDataManagerClass.GetPdf hands it out, over 010 and the child process
	// BelvoRo.Pdf2.Module.exe found beside BelvoRo.Pdf2.dll.
	public class PdfObjectTests : IDisposable
	{
		readonly string mDir = Path.Combine(Path.GetTempPath(), "pdf-" + Guid.NewGuid().ToString("N"));
		readonly BelvoRo.Pdf.Object mPdf = new BelvoRo.Pdf.Object();

		public PdfObjectTests()
		{
			Directory.CreateDirectory(mDir);
		}

		public void Dispose()
		{
			mPdf.Dispose();
			Directory.Delete(mDir, true);
		}

		// A two-page A4 PDF with one line of Helvetica text per page.
		internal static string MakePdf(string aDir, params string[] aTexts)
		{
			// Objects are numbered from 1 by list position. Object 2, the page tree, is an empty
			// placeholder until the page numbers are known.
			var objs = new List<string> { "<< /Type /Catalog /Pages 2 0 R >>", "", "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>" };
			string kids = "";
			foreach (string text in aTexts)
			{
				string content = "BT /F1 24 Tf 72 720 Td (" + text + ") Tj ET";
				// Each text adds a content stream and then a page. The page refers to the stream
				// by objs.Count, which equals the stream's own number once it is added, and kids
				// takes objs.Count again as the page's number. Length counts characters, which
				// equal bytes because the file is written as ASCII.
				objs.Add("<< /Length " + content.Length + " >>\nstream\n" + content + "\nendstream");
				objs.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " + objs.Count + " 0 R >>");
				kids += objs.Count + " 0 R ";
			}
			objs[1] = "<< /Type /Pages /Kids [" + kids + "] /Count " + aTexts.Length + " >>";
			var pdf = new StringBuilder("%PDF-1.4\n");
			var offsets = new List<int>();
			for (int i = 0; i < objs.Count; i++)
			{
				// Each object's offset is taken before the object is appended. These offsets are
				// the byte positions the xref table lists as ten-digit numbers, after the free
				// entry 0.
				offsets.Add(pdf.Length);
				pdf.Append(i + 1).Append(" 0 obj\n").Append(objs[i]).Append("\nendobj\n");
			}
			int xref = pdf.Length;
			pdf.Append("xref\n0 ").Append(objs.Count + 1).Append("\n0000000000 65535 f \n");
			foreach (int offset in offsets) pdf.Append(offset.ToString("D10")).Append(" 00000 n \n");
			pdf.Append("trailer\n<< /Size ").Append(objs.Count + 1).Append(" /Root 1 0 R >>\nstartxref\n").Append(xref).Append("\n%%EOF\n");
			// The file is always named two.pdf, so a second call in the same folder overwrites the
			// first.
			string file = Path.Combine(aDir, "two.pdf");
			File.WriteAllText(file, pdf.ToString(), Encoding.ASCII);
			return file;
		}

		static DataClass Ok(DataClass aResult)
		{
			Assert.True(aResult.DataValue("resultCode") == "0", aResult.DataValue("message") + aResult.DataValue("ex"));
			return aResult;
		}

		/// <summary>
		/// Values are added with empty keys, so they receive the keys "1", "2" and so on.
		/// </summary>
		static DataClass List(params string[] aValues)
		{
			var data = new DataClass();
			foreach (string value in aValues) data.AddData(value, "");
			return data;
		}

		string PageText(string aKey, string aPage)
		{
			// Reads the text of the page's first element, under textElements, then the page key,
			// then "1".
			return Ok(mPdf.ExtractText(aKey, aPage, null)).Thread("textElements").Thread(aPage).Thread("1").DataValue("Text");
		}

		[Fact]
		public void Open_ReadsInfoTextImageAndProperties()
		{
			Ok(mPdf.Open("k", MakePdf(mDir, "Hello page one", "Hello page two")));
			Assert.Equal("2", Ok(mPdf.GetDocumentInfo("k")).DataValue("pageCount"));
			Assert.Contains("page two", PageText("k", "2"));
			string tiff = Ok(mPdf.ConvertPageToImage("k", "2", mDir, 150, false, false, false)).Thread("convertedImageFileNames").DataValue("2");
			// 595 points at 150 dpi is 595/72*150 = 1239.6 pixels, so the range allows for
			// rounding either way.
			using (var image = new Bitmap(tiff)) Assert.InRange(image.Width, 1238, 1241);   // 595 pt at 150 dpi

			var properties = new DataClass();
			// The value comes first and the property name is the key.
			properties.AddData("Title one", "Title");
			properties.AddData("2024/03/05 14:07:09", "CreationDate");
			Ok(mPdf.SetDocumentProperties("k", properties));
			Ok(mPdf.RemoveDocumentProperties("k", List("Title")));
			// Closing with true writes the changes into two.pdf, and the reopen below reads them
			// back.
			Ok(mPdf.Close("k", true));
			Ok(mPdf.Open("k", Path.Combine(mDir, "two.pdf")));
			DataClass read = Ok(mPdf.GetDocumentProperties("k")).Thread("documentProperties");
			Assert.Equal("2024/03/05 14:07:09", read.DataValue("CreationDate"));
			Assert.False(read.Exists("Title"));
		}

		[Fact]
		public void SplitMergeAndRemovePages()
		{
			Ok(mPdf.Open("k", MakePdf(mDir, "Hello page one", "Hello page two")));
			Ok(mPdf.SplitPages("k", "2", Path.Combine(mDir, "part.pdf"), "_P{0:0000}"));
			string merged = Path.Combine(mDir, "merged.pdf");
			// The parts are merged in reverse, so page 1 of merged.pdf is the former page two.
			Ok(mPdf.MergeFiles(List(Path.Combine(mDir, "part_P0002.pdf"), Path.Combine(mDir, "part_P0001.pdf")), merged, "tail"));
			Ok(mPdf.Open("m", merged));
			Assert.Equal("2", Ok(mPdf.GetDocumentInfo("m")).DataValue("pageCount"));
			Assert.Contains("page two", PageText("m", "1"));
			Ok(mPdf.RemovePages("m", "1"));
			// CloseAll(true) saves the page removal, and the reopen below shows it.
			Ok(mPdf.CloseAll(true));
			Ok(mPdf.Open("m", merged));
			Assert.Equal("1", Ok(mPdf.GetDocumentInfo("m")).DataValue("pageCount"));
			Assert.Contains("page one", PageText("m", "1"));
		}

		[Fact]
		public void ConvertToImageAndBackFromImages()
		{
			DataClass images = Ok(mPdf.ConvertToImage(MakePdf(mDir, "Hello page one", "Hello page two"), Path.Combine(mDir, "img"), 100, true, true, true)).Thread("convertedImageFileNames");
			// Progress reflects the last conversion, with both pages done.
			mPdf.GetProgress(out int done, out int total);
			Assert.Equal(new[] { 2, 2 }, new[] { done, total });
			string back = Path.Combine(mDir, "back.pdf");
			Ok(mPdf.ConvertFromImage(images, back, false, 75));
			Ok(mPdf.Open("b", back));
			Assert.Equal("2", Ok(mPdf.GetDocumentInfo("b")).DataValue("pageCount"));
		}

		[Fact]
		public void CreateRectOnText_WritesOnePagePerFileWithTheMatchingBlocks()
		{
			string file = MakePdf(mDir, "Hello page one", "Hello page two");
			// Output names are built from "two" plus the format, one HTML file per page, in the
			// PDF's folder.
			DataClass created = Ok(mPdf.CreateRectOnText(file, "all", "two", "_P{0:0000}", 144)).Thread("createdHtmlFileNames");
			Assert.Equal(new[] { Path.Combine(mDir, "two_P0001.html"), Path.Combine(mDir, "two_P0002.html") }, new[] { created.DataValue("1"), created.DataValue("2") });
			Assert.DoesNotContain("class=\"r\" style", File.ReadAllText(created.DataValue("1")));
			Assert.Contains("Hello page two", File.ReadAllText(created.DataValue("2")));
			// CreateRectOnText takes a file path rather than a key, and it leaves no document
			// registered.
			Assert.Equal("0", Ok(mPdf.GetPdfInfos()).Thread("pdfInfos").Count.ToString());
		}

		[Fact]
		public void Open_MissingFile_GivesCompatResult()
		{
			string missing = Path.Combine(mDir, "none.pdf");
			// A missing file returns resultCode 3 and a message ending with the path, without
			// throwing.
			DataClass result = mPdf.Open("k", missing);
			Assert.Equal("3", result.DataValue("resultCode"));
			Assert.Equal("指定されたPDFファイルが存在しません。PDFファイル名: " + missing, result.DataValue("message"));
		}
	}
}
