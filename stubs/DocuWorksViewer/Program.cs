// Stand-in for the DocuWorks Viewer (dwviewer.exe), only its print command as printToPdfFromDocuWorksFile starts it:
//   dwviewer.exe "<document>" /spt "<printer>" ["<driver>" ["<port or output file>"]] /oopnocancel
// It opens the document through the DocuWorks stand-in, puts a job in the printer's queue (the System.Printing
// stand-in) and, when the port is a file path, writes the pages there as a PDF (the stand-in's page images); any
// other port prints nothing. The job reports spooling, printing and completion as a spooler would. No window is shown.
using System;
using System.IO;
using System.Linq;
using System.Printing;
using System.Reflection;
using BelvoRo;
using BelvoRo.DocuWorksAPI;

namespace DocuWorksViewer
{
	internal static class Program
	{
		private const int RenderDpi = 200;

		private static int Main(string[] args)
		{
			// The viewer lives in <application>\DocuWorks\bin and uses the host's assemblies of the application folder.
			AppDomain.CurrentDomain.AssemblyResolve += (sender, e) =>
			{
				var fileName = Path.Combine(Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "..", "..")), new AssemblyName(e.Name).Name + ".dll");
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
				try
				{
					job.Report(PrintJobStatus.Spooling, pageCount, 0);
					job.Report(PrintJobStatus.Printing, pageCount, 0);
					// A port that is a file path receives the pages as a PDF.
					if (Path.IsPathRooted(port))
					{
						var option = new XDW_IMAGE_OPTION();
						option.Dpi.Value = RenderDpi;
						var pdfOption = new XDW_IMAGE_OPTION_PDF();
						pdfOption.EndOfMultiPages.Value = pageCount;
						document.Pages[1].ConvertToImageFile(port, option, pdfOption);
					}
					job.Report(PrintJobStatus.Printed | PrintJobStatus.Completed, pageCount, pageCount);
					// The viewer stays open a moment after its job is done, within the time the queue still lists the
					// finished job, so whoever watches the queue while the viewer runs sees the job and its end.
					System.Threading.Thread.Sleep(1000);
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
			}
			return 0;
		}
	}
}
