// Stand-in for the DocuWorks Viewer (dwviewer.exe), only its print command as printToPdfFromDocuWorksFile starts it:
//   dwviewer.exe "<document>" /spt "<printer>" ["<driver>" ["<port or output file>"]] /oopnocancel
// It opens the document through the DocuWorks stand-in, puts a job in the printer's queue (the System.Printing
// stand-in), renders the pages and, when the port is a file path, writes them as a PDF there (PDFsharp); any other
// port prints nothing. The job reports spooling, printing and completion as a spooler would. No window is shown.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Printing;
using System.Reflection;
using BelvoRo;
using BelvoRo.DocuWorksAPI;
using PdfSharp.Drawing;
using PdfSharp.Pdf;

namespace DocuWorksViewer
{
	internal static class Program
	{
		private const int RenderDpi = 200;

		private static int Main(string[] args)
		{
			// The viewer lives in <DocuWorks>\bin and uses the host's assemblies one folder up.
			AppDomain.CurrentDomain.AssemblyResolve += (sender, e) =>
			{
				var fileName = Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)), new AssemblyName(e.Name).Name + ".dll");
				return File.Exists(fileName) ? Assembly.LoadFrom(fileName) : null;
			};
			try
			{
				return Print(args);
			}
			catch (Exception ex)
			{
				Console.Error.WriteLine(ex.Message);
				return 1;
			}
		}

		private static int Print(string[] args)
		{
			var print = Array.IndexOf(args, "/spt");
			if (print < 1)
			{
				Console.Error.WriteLine("usage: dwviewer.exe \"document\" /spt \"printer\" [\"driver\" [\"port\"]] /oopnocancel");
				return 1;
			}
			var documentFileName = args[0];
			var printerArgs = args.Skip(print + 1).TakeWhile(a => !string.Equals(a, "/oopnocancel", StringComparison.OrdinalIgnoreCase)).Take(3).ToList();
			var port = 2 < printerArgs.Count ? printerArgs[2] : string.Empty;

			using (var server = new LocalPrintServer())
			using (var queue = server.GetPrintQueue(printerArgs.FirstOrDefault() ?? string.Empty))
			using (var document = new DocuWorksDocument(documentFileName))
			using (var job = queue.AddJob(Path.GetFileName(documentFileName)))
			{
				var pageCount = document.Info.Pages.Value;
				var pageImageFileNames = new List<string>();
				var workFolderName = Path.Combine(Path.GetTempPath(), "dwviewer." + Guid.NewGuid().ToString("N"));
				Directory.CreateDirectory(workFolderName);
				try
				{
					// Spooling: each page is rendered to an image.
					var option = new XDW_IMAGE_OPTION();
					option.Dpi.Value = RenderDpi;
					for (var index = 0; index < pageCount; index++)
					{
						var pageImageFileName = Path.Combine(workFolderName, $"{index + 1}.png");
						using (var bitmap = document.Pages[index].ConvertToBitmap(option))
						{
							bitmap.Save(pageImageFileName, System.Drawing.Imaging.ImageFormat.Png);
						}
						pageImageFileNames.Add(pageImageFileName);
						job.Report(PrintJobStatus.Spooling, index + 1, 0);
					}

					// Printing: a port that is a file path receives the pages as a PDF.
					job.Report(PrintJobStatus.Printing, pageCount, 0);
					if (Path.IsPathRooted(port))
					{
						var pdf = new PdfDocument();
						foreach (var pageImageFileName in pageImageFileNames)
						{
							using (var image = XImage.FromFile(pageImageFileName))
							{
								var page = pdf.AddPage();
								page.Width = XUnit.FromPoint(image.PixelWidth * 72.0 / RenderDpi);
								page.Height = XUnit.FromPoint(image.PixelHeight * 72.0 / RenderDpi);
								using (var graphics = XGraphics.FromPdfPage(page))
								{
									graphics.DrawImage(image, 0, 0, page.Width.Point, page.Height.Point);
								}
							}
							job.Report(PrintJobStatus.Printing, pageCount, pdf.PageCount);
						}
						Directory.CreateDirectory(Path.GetDirectoryName(port));
						pdf.Save(port);
					}
					job.Report(PrintJobStatus.Printed | PrintJobStatus.Completed, pageCount, pageCount);
				}
				catch
				{
					// A job cancelled from the queue ends quietly; any other failure leaves the job in error.
					try
					{
						job.Refresh();
					}
					catch (InvalidOperationException)
					{
						return 0;
					}
					job.Report(job.JobStatus | PrintJobStatus.Error, job.NumberOfPages, job.NumberOfPagesPrinted);
					throw;
				}
				finally
				{
					Directory.Delete(workFolderName, true);
				}
			}
			return 0;
		}
	}
}
