/*
 * Runs the built executables under mono as separate processes and checks their exit codes and the
 * files they leave behind. Run waits up to two minutes and kills a process that runs longer before
 * failing. CreateDocument builds a 200 dpi PNG and turns it into the a.xdw that the document and
 * print tests use. Each test makes its own folder under the temp path.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using BelvoRo;
using Xunit;

namespace CSharp.Tests
{
	// createDocumentFromAppFile (006) and printToPdfFromDocuWorksFile (008) started as processes, as a user starts them:
	// entry, worker and runner processes meet through the file-backed shared memory, on the DocuWorks, printer and viewer stand-ins.
	public class ProgramsTests
	{
		/// <summary>
		/// The executables are looked up in the test output folder.
		/// </summary>
		private static readonly string Out = AppDomain.CurrentDomain.BaseDirectory;

		private static int Run(string exe, string arguments)
		{
			var startInfo = new ProcessStartInfo("mono", $"\"{Path.Combine(Out, exe)}\" {arguments}") { UseShellExecute = false };
			// MONO_IOMAP=all lets mono map Windows-style backslash paths and mixed-case names onto
			// the file system.
			startInfo.EnvironmentVariables["MONO_IOMAP"] = "all";
			using (var process = Process.Start(startInfo))
			{
				var exited = process.WaitForExit(120000);
				// The process is killed before the assert, so a hung run does not outlive the
				// test.
				if (!exited)
					process.Kill();
				Assert.True(exited);
				return process.ExitCode;
			}
		}

		private static string NewFolder()
		{
			var folder = Path.Combine(Path.GetTempPath(), "ProgramsTests." + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(folder);
			return folder;
		}

		private static string CreateDocument(string folder)
		{
			var image = Path.Combine(folder, "a.png");
			using (var bitmap = new Bitmap(400, 300))
			{
				bitmap.SetResolution(200, 200);
				bitmap.Save(image);
			}
			// 200 dpi as most programs write it (libgdiplus writes none): a pHYs chunk of 7874 pixels per metre after the header
			var png = File.ReadAllBytes(image);
			var pHYs = new byte[] { 0x00, 0x00, 0x00, 0x09, 0x70, 0x48, 0x59, 0x73, 0x00, 0x00, 0x1E, 0xC2, 0x00, 0x00, 0x1E, 0xC2, 0x01, 0x6E, 0xD0, 0x75, 0x3E };
			// A PNG starts with the 8-byte signature and the 25-byte IHDR chunk, so the new chunk
			// goes in at byte 33, right after the header.
			File.WriteAllBytes(image, png.Take(33).Concat(pHYs).Concat(png.Skip(33)).ToArray());
			var document = Path.Combine(folder, "a.xdw");
			Assert.Equal(0, Run("createDocumentFromAppFile.exe", $"-i \"{image}\" -o \"{document}\" -wf \"{folder}\""));
			return document;
		}

		[Fact]
		public void CreateDocumentFromAppFile_TurnsImageIntoOnePageDocument()
		{
			using (var document = new DocuWorksDocument(CreateDocument(NewFolder())))
			{
				Assert.Equal(1, document.Info.Pages.Value);
				// The resolution read back is the 200 dpi from the inserted chunk.
				Assert.Equal(200, document.Pages[1].Info.HorRes.Value);
			}
		}

		[Fact]
		public void CreateDocumentFromAppFile_TurnsPdfIntoDocumentOfItsPages()
		{
			var folder = NewFolder();
			var document = Path.Combine(folder, "a.xdw");
			Assert.Equal(0, Run("createDocumentFromAppFile.exe", $"-i \"{PdfObjectTests.MakePdf(folder, "one", "two")}\" -o \"{document}\" -wf \"{folder}\""));
			using (var opened = new DocuWorksDocument(document))
			{
				Assert.Equal(2, opened.Info.Pages.Value);
			}
		}

		[Fact]
		public void CreateDocumentFromAppFile_FileWithoutItsApplication_FailsWithCreationCode()
		{
			var folder = NewFolder();
			var docx = Path.Combine(folder, "a.docx");
			File.WriteAllText(docx, "not an image");
			// Creation fails with code 23, and no output document may be left behind.
			Assert.Equal(23, Run("createDocumentFromAppFile.exe", $"-i \"{docx}\" -o \"{Path.Combine(folder, "a.xdw")}\" -wf \"{folder}\""));
			Assert.False(File.Exists(Path.Combine(folder, "a.xdw")));
		}

		[Fact]
		public void CreateDocumentFromAppFile_MoveToWorkFolderWithoutSuccessRule_FailsWithCode11()
		{
			var folder = NewFolder();
			var image = Path.Combine(folder, "a.png");
			File.WriteAllText(image, "");
			// An empty input file combined with -matw must end with code 11.
			Assert.Equal(11, Run("createDocumentFromAppFile.exe", $"-i \"{image}\" -o \"{Path.Combine(folder, "a.xdw")}\" -wf \"{folder}\" -matw"));
		}

		[Fact]
		public void PrintToPdfFromDocuWorksFile_PrintsDocumentToOnePagePdf()
		{
			var folder = NewFolder();
			var document = CreateDocument(folder);
			var pdf = Path.Combine(folder, "a.pdf");
			// The work folder "print" is not created beforehand.
			Assert.Equal(0, Run("printToPdfFromDocuWorksFile.exe", $"-i \"{document}\" -p \"DocuWorks PDF\" -o \"{pdf}\" -wf \"{Path.Combine(folder, "print")}\""));
			// The pattern matches /Type /Page but not /Pages, so the PDF must hold exactly one
			// page object.
			Assert.Single(Regex.Matches(File.ReadAllText(pdf), @"/Type\s*/Page\b(?!s)"));
		}

		[Fact]
		public void PrintToPdfFromDocuWorksFile_MissingInput_FailsWithCode6()
		{
			var folder = NewFolder();
			// The input document does not exist, and the run must end with code 6.
			Assert.Equal(6, Run("printToPdfFromDocuWorksFile.exe", $"-i \"{Path.Combine(folder, "none.xdw")}\" -p \"DocuWorks PDF\" -o \"{Path.Combine(folder, "a.pdf")}\" -wf \"{folder}\""));
		}
	}
}
