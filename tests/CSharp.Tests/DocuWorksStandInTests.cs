using System.Collections.Generic;
using System.Drawing;
using System.IO;
using BelvoRo;
using BelvoRo.DocuWorksAPI;
using Xunit;

namespace CSharp.Tests
{
	// stubs/DocuWorks, the DocuWorks host stand-in, used as the VB steps call it.
	public class DocuWorksStandInTests
	{
		[Fact]
		public void Document_FromImages_AnnotateSaveReopenSearchRenderRotateExtract()
		{
			string dir = Path.Combine(Path.GetTempPath(), "dwstandin" + System.Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(dir);
			var parts = new List<string>();
			for (int i = 0; i < 2; i++)
			{
				// Two images at 96 dpi, 600 x 900 and 800 x 900 pixels. Page 2 is therefore
				// 800/96*25.4 = 211.67 mm wide and 900/96*25.4 = 238.125 mm high.
				using (var b = new Bitmap(600 + 200 * i, 900))
				{
					b.SetResolution(96, 96);
					parts.Add(Path.Combine(dir, i + ".xdw"));
					b.Save(Path.ChangeExtension(parts[i], ".png"));
					var fit = new XDW_CREATE_OPTION_EX2();
					// Both documents are created with the FIT image option, set through its
					// English name.
					fit.FitImage.En = "FIT";
					DocuWorks.CreateDocumentFromImageFile(Path.ChangeExtension(parts[i], ".png"), parts[i], fit);
				}
			}
			string file = Path.Combine(dir, "doc.xdw");
			DocuWorks.MergeDocumentFiles(parts.ToArray(), file);

			var dw = new DocuWorks();
			// Opening with a name registers the document under that name in dw.Documents, and the
			// next line reads it back from there.
			var doc = dw.OpenDocument(file, new XDW_OPEN_MODE_EX(XDW_OPEN.Modify, XDW_AUTH.Normal), null, "doc");
			Assert.Equal(2, dw.Documents["doc"].Info.Pages.Value);
			Assert.Equal("211.67", doc.Pages[2].Info.Width.Ja);
			// Value is in hundredths of a millimetre, so 238.125 mm reads as 23812.
			Assert.Equal(23812, doc.Pages[2].Info.Height.Value);
			var text = new XDW_AA_TEXT_INITIAL_DATA();
			text.HorPos.Ja = "20";
			text.VerPos.Ja = "30";
			var t = doc.Pages[2].Annotations.Add(text, DocuWorksAnnotation.ORIGIN_TYPE.LEFT_TOP);
			t.Attributes.Text.Value = "Hello";
			t.Attributes.ForeColor.Ja = "赤";
			var rect = new XDW_AA_RECT_INITIAL_DATA();
			rect.HorPos.Ja = "10";
			rect.VerPos.Ja = "10";
			rect.Width.Ja = "50";
			rect.Height.Ja = "40";
			// The rectangle is placed from the right-bottom corner, so its 10 mm offsets count in
			// from the page's far edges.
			var r = doc.Pages[2].Annotations.Add(rect, DocuWorksAnnotation.ORIGIN_TYPE.RIGHT_BOTTOM);
			r.Attributes.FillStyle.Value = XDW_TOGGLE.On;
			r.Attributes.FillColor.Ja = "青";
			// Save returns 0 on success, and the document is closed before the same file is opened
			// again below.
			Assert.Equal(0, doc.Save());
			doc.Close();

			// Annotation keys stay valid across save and reopen, so the annotations added above
			// are found again by t.Key and r.Key.
			using (var again = new DocuWorksDocument(file))
			{
				var page = again.Pages[2];
				Assert.Equal("Hello", page.Annotations[t.Key].Attributes.Text.Value);
				Assert.Equal("赤", page.Annotations[t.Key].Attributes.ForeColor.Ja);
				Assert.Equal("テキスト", page.Annotations[t.Key].Info.AnnotationType.Ja);
				var back = page.Annotations[r.Key];
				// Positions come back measured from the left-top corner: 211.67 - 50 - 10 = 151.67
				// and 238.12 - 40 - 10 = 188.12, while width and height stay 50 and 40.
				Assert.Equal("151.67,188.12,50,40", string.Join(",", back.Attributes.HorPos.Ja, back.Attributes.VerPos.Ja, back.Attributes.Width.Ja, back.Attributes.Height.Ja));
				Assert.Equal(XDW_TOGGLE.On, back.Attributes.FillStyle.Value);
				// This single condition matches by type RECTANGLE only, so the text annotation is
				// left out, and the one hit is indexed from 1.
				var found = page.Annotations.Search(new List<AnnotationSearchCondition> { new AnnotationSearchCondition("ページ", "RECTANGLE", null, null, null, null) });
				Assert.Equal(1, found.Count);
				Assert.Equal(r.Key, found[1].Key);
				var option = new XDW_IMAGE_OPTION();
				option.Dpi.Value = 100;
				using (var bmp = page.ConvertToBitmap(option))
				{
					// At 100 dpi the page becomes 211.67/25.4*100 = 833 by 238.125/25.4*100 = 937
					// pixels, with the fractions dropped.
					Assert.Equal(new Size(833, 937), bmp.Size);
					// Pixel (695, 819) lies inside the rectangle, which spans about 597 to 794
					// pixels across and 740 to 898 down, so it shows the blue fill.
					Assert.Equal(Color.FromArgb(0, 0, 255).ToArgb(), bmp.GetPixel(695, 819).ToArgb());
				}
				// Page 1 is 600 x 900 px, or 158.75 x 238.12 mm, so turning it 90 degrees makes
				// its width read as the former height.
				again.Pages[1].Rotate("90");
				Assert.Equal(90, again.Pages[1].Info.Degree.Value);
				Assert.Equal("238.12", again.Pages[1].Info.Width.Ja);
				// Only this page is written out as a new document, which the next check shows to
				// hold one page.
				again.Pages[1].ToDocumentFile(Path.Combine(dir, "page1.xdw"));
			}
			using (var one = new DocuWorksDocument(Path.Combine(dir, "page1.xdw")))
				Assert.Equal(1, one.Info.Pages.Value);

			// A file with the .xdw extension but plain text content must be refused with
			// DocuWorksException.
			File.WriteAllText(Path.Combine(dir, "plain.xdw"), "not a document");
			Assert.Throws<DocuWorksException>(() => new DocuWorksDocument(Path.Combine(dir, "plain.xdw")));
			Directory.Delete(dir, true);
		}

		// ConvertXdw hands image PDFs ("convert PDF to image first" off) and TIFFs to CreateDocumentFromImageFile.
		[Fact]
		public void CreateDocumentFromImageFile_TakesPdfPages_AndTiffResolutionInCentimetres()
		{
			string dir = Path.Combine(Path.GetTempPath(), "dwstandin" + System.Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(dir);
			var fit = new XDW_CREATE_OPTION_EX2();
			fit.FitImage.En = "FIT";
			// MakePdf writes two text pages, and these must become two document pages.
			DocuWorks.CreateDocumentFromImageFile(PdfObjectTests.MakePdf(dir, "one", "two"), Path.Combine(dir, "pdf.xdw"), fit);
			using (var doc = new DocuWorksDocument(Path.Combine(dir, "pdf.xdw")))
				Assert.Equal(2, doc.Info.Pages.Value);

			// 200 x 100 RGB pixels at 39.37 pixels per centimetre (ResolutionUnit 3): 100 dpi, 50.8 x 25.4 mm.
			using (var w = new BinaryWriter(File.Create(Path.Combine(dir, "cm.tif"))))
			{
				w.Write(new byte[] { 0x49, 0x49, 42, 0 }); w.Write(8);
				var tags = new[] { new[] { 256, 4, 1, 200 }, new[] { 257, 4, 1, 100 }, new[] { 258, 3, 3, 150 }, new[] { 262, 3, 1, 2 }, new[] { 273, 4, 1, 156 },
					new[] { 277, 3, 1, 3 }, new[] { 279, 4, 1, 60000 }, new[] { 282, 5, 1, 134 }, new[] { 283, 5, 1, 142 }, new[] { 296, 3, 1, 3 } };
				w.Write((short)tags.Length);
				foreach (var t in tags) { w.Write((short)t[0]); w.Write((short)t[1]); w.Write(t[2]); w.Write(t[3]); }
				w.Write(0); w.Write(3937); w.Write(100); w.Write(3937); w.Write(100); w.Write((short)8); w.Write((short)8); w.Write((short)8);
				w.Write(new byte[60000]);
			}
			DocuWorks.CreateDocumentFromImageFile(Path.Combine(dir, "cm.tif"), Path.Combine(dir, "cm.xdw"), fit);
			// The millimetre sizes follow from the centimetre resolution: 200 px / 39.37 px per cm
			// = 5.08 cm = 50.8 mm, and 100 px gives 25.4 mm.
			using (var doc = new DocuWorksDocument(Path.Combine(dir, "cm.xdw")))
				Assert.Equal("50.8,25.4,100", string.Join(",", doc.Pages[1].Info.Width.Ja, doc.Pages[1].Info.Height.Ja, doc.Pages[1].Info.HorRes.Value));
			Directory.Delete(dir, true);
		}

		// A text annotation's background 65793 (0x010101, the "無し" of the step settings) is no fill.
		[Fact]
		public void TextAnnotation_BackgroundNone_IsDrawnWithoutBox()
		{
			string dir = Path.Combine(Path.GetTempPath(), "dwstandin" + System.Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(dir);
			using (var b = new Bitmap(800, 600))
			{
				using (var g = Graphics.FromImage(b)) g.Clear(Color.White);
				b.Save(Path.Combine(dir, "w.png"));
			}
			// A null create option is accepted here.
			DocuWorks.CreateDocumentFromImageFile(Path.Combine(dir, "w.png"), Path.Combine(dir, "w.xdw"), null);
			using (var doc = new DocuWorksDocument(Path.Combine(dir, "w.xdw")))
			{
				var text = new XDW_AA_TEXT_INITIAL_DATA();
				text.HorPos.Ja = "20";
				text.VerPos.Ja = "20";
				var t = doc.Pages[1].Annotations.Add(text, DocuWorksAnnotation.ORIGIN_TYPE.LEFT_TOP);
				t.Attributes.Text.Value = "Hello";
				t.Attributes.BackColor.Value = 65793;
				var option = new XDW_IMAGE_OPTION();
				option.Dpi.Value = 100;
				// The text starts 20 mm from the left and top, about 79 pixels at 100 dpi. Pixel
				// (80, 80) therefore lies where a filled background box would be painted, and it
				// must stay white.
				using (var bmp = doc.Pages[1].ConvertToBitmap(option))
					Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(80, 80).ToArgb());
			}
			Directory.Delete(dir, true);
		}
	}
}
