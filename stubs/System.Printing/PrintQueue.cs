// Stand-in for WPF's System.Printing, which Mono lacks: only the members Library.Printing.PrintServer and
// printToPdfFromDocuWorksFile call. The local print server has one printer, "DocuWorks PDF" (the printer of the
// DocuWorks Viewer stand-in, stubs/DocuWorksViewer). Its queue is a spool folder in the temp folder holding one
// file per job (name, status, pages, pages printed), so the process that prints and the one that watches the
// queue see the same jobs. A finished job stays listed for a short while, as a spooler keeps it until it is done.
using System.Collections.Generic;
using System.IO;
using System.Linq;

[assembly: System.Reflection.AssemblyVersion("4.0.0.0")]

namespace System.Printing
{
	[Flags]
	public enum PrintJobStatus
	{
		Paused = 1, Error = 2, Spooling = 8, Printing = 16, Printed = 128, Deleted = 256, Completed = 4096,
	}

	public class PrintQueueCollection : List<PrintQueue> { }

	public class PrintJobInfoCollection : List<PrintSystemJobInfo> { }

	public class LocalPrintServer : IDisposable
	{
		/// <summary>The printers this machine offers.</summary>
		internal static readonly string[] PrinterNames = { "DocuWorks PDF" };

		public PrintQueueCollection GetPrintQueues()
		{
			var queues = new PrintQueueCollection();
			queues.AddRange(PrinterNames.Select(name => new PrintQueue(name)));
			return queues;
		}

		/// <summary>The queue of the named printer; throws when there is no such printer.</summary>
		public PrintQueue GetPrintQueue(string printerName)
		{
			if (!PrinterNames.Contains(printerName))
				throw new PrintQueueException("プリンターが見つかりません。 '" + printerName + "'");
			return new PrintQueue(printerName);
		}

		public void Dispose() { }
	}

	public class PrintQueueException : Exception
	{
		public PrintQueueException(string message) : base(message) { }
	}

	public class PrintQueue : IDisposable
	{
		/// <summary>How long a finished job stays in the queue.</summary>
		private static readonly TimeSpan FinishedJobLifetime = TimeSpan.FromSeconds(3);

		internal PrintQueue(string name)
		{
			FullName = name;
			SpoolFolder = Path.Combine(Path.GetTempPath(), "System.Printing", name);
		}

		public string FullName { get; }
		internal string SpoolFolder { get; }

		public void Refresh()
		{
			Directory.CreateDirectory(SpoolFolder);
		}

		public PrintJobInfoCollection GetPrintJobInfoCollection()
		{
			var jobs = new PrintJobInfoCollection();
			foreach (var fileName in Directory.Exists(SpoolFolder) ? Directory.GetFiles(SpoolFolder, "*.job") : new string[0])
			{
				var job = new PrintSystemJobInfo(this, int.Parse(Path.GetFileNameWithoutExtension(fileName)));
				try
				{
					job.Refresh();
				}
				catch (InvalidOperationException)
				{
					continue;
				}
				if (job.IsCompleted && FinishedJobLifetime < DateTime.UtcNow - File.GetLastWriteTimeUtc(fileName))
				{
					File.Delete(fileName);
					continue;
				}
				jobs.Add(job);
			}
			return jobs;
		}

		/// <summary>Cancels every job in the queue.</summary>
		public void Purge()
		{
			foreach (var job in GetPrintJobInfoCollection())
				job.Cancel();
		}

		/// <summary>Puts a new job in the queue (the printing side).</summary>
		public PrintSystemJobInfo AddJob(string jobName)
		{
			Directory.CreateDirectory(SpoolFolder);
			for (var id = 1; ; id++)
			{
				try
				{
					using (var writer = new StreamWriter(new FileStream(Path.Combine(SpoolFolder, $"{id}.job"), FileMode.CreateNew)))
						writer.Write(string.Join("\n", jobName, (int)PrintJobStatus.Spooling, 0, 0));
					var job = new PrintSystemJobInfo(this, id);
					job.Refresh();
					return job;
				}
				catch (IOException) when (File.Exists(Path.Combine(SpoolFolder, $"{id}.job")))
				{
				}
			}
		}

		public void Dispose() { }
	}

	public class PrintSystemJobInfo : IDisposable
	{
		private readonly string mFileName;

		internal PrintSystemJobInfo(PrintQueue queue, int id)
		{
			mFileName = Path.Combine(queue.SpoolFolder, $"{id}.job");
		}

		public string Name { get; private set; }
		public PrintJobStatus JobStatus { get; private set; }
		public int NumberOfPages { get; private set; }
		public int NumberOfPagesPrinted { get; private set; }

		public bool IsSpooling => JobStatus.HasFlag(PrintJobStatus.Spooling);
		public bool IsPrinting => JobStatus.HasFlag(PrintJobStatus.Printing);
		public bool IsPaused => JobStatus.HasFlag(PrintJobStatus.Paused);
		public bool IsPrinted => JobStatus.HasFlag(PrintJobStatus.Printed);
		public bool IsCompleted => JobStatus.HasFlag(PrintJobStatus.Completed);
		public bool IsDeleted => JobStatus.HasFlag(PrintJobStatus.Deleted);
		public bool IsInError => JobStatus.HasFlag(PrintJobStatus.Error);

		/// <summary>Reads the job again; a job no longer in the queue throws, as the spooler does.</summary>
		public void Refresh()
		{
			string[] lines;
			try
			{
				lines = File.ReadAllText(mFileName).Split('\n');
			}
			catch (FileNotFoundException)
			{
				throw new InvalidOperationException("印刷ジョブは削除されました。");
			}
			Name = lines[0];
			JobStatus = (PrintJobStatus)int.Parse(lines[1]);
			NumberOfPages = int.Parse(lines[2]);
			NumberOfPagesPrinted = int.Parse(lines[3]);
		}

		public void Pause()
		{
			Refresh();
			Report(JobStatus | PrintJobStatus.Paused, NumberOfPages, NumberOfPagesPrinted);
		}

		public void Cancel()
		{
			Refresh();
			File.Delete(mFileName);
			JobStatus = PrintJobStatus.Deleted;
		}

		/// <summary>Records the job's progress (the printing side).</summary>
		public void Report(PrintJobStatus status, int numberOfPages, int numberOfPagesPrinted)
		{
			if (!File.Exists(mFileName))
				throw new InvalidOperationException("印刷ジョブは削除されました。");
			var temporaryFileName = mFileName + ".tmp";
			File.WriteAllText(temporaryFileName, string.Join("\n", Name, (int)status, numberOfPages, numberOfPagesPrinted));
			// Replacing is a rename, so a reader never sees half a file.
			File.Replace(temporaryFileName, mFileName, null);
			JobStatus = status;
			NumberOfPages = numberOfPages;
			NumberOfPagesPrinted = numberOfPagesPrinted;
		}

		public void Dispose() { }
	}
}
