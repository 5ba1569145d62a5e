/*
 * Exercises Library.dll through public calls: a DataClass tree keyed by strings, path and glob
 * helpers, a line-feed detector and the resident-thread task runners. DataClass.AddData takes the
 * value first and the key second. An empty key is replaced by the item's 1-based position.
 * Temporary files and folders made here are removed in finally blocks.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;
using BelvoRo.Data;
using Xunit;

namespace CSharp.Tests
{
	// Library.dll: BelvoRo.Data.DataClass (the settings/user-data tree of the VB parts and 011), Library.IO.Path and Folder glob search, Library.Tasks' resident-thread runners.
	public class LibraryTests
	{
		[Fact]
		public void DataClass_KeepsOrder_ReplacesSameKey_NumbersEmptyKeys()
		{
			var d = new DataClass();
			d.AddData("a", "x");
			d.AddData("b", "");
			d.AddData("c", "x");
			d.CreateThread("t").AddData("v", "k");
			d.AddData("e", "");
			// The value under "x" is replaced in place by "c", so "x" keeps position 1, and the
			// empty keys at positions 2 and 4 become "2" and "4".
			Assert.Equal(new[] { "x", "2", "t", "4" }, d.Key);
			Assert.Equal("c", d.DataValue("x"));
			Assert.Equal(2, d["2"]);
			// CreateThread on an existing key returns the same thread instead of adding a second
			// one.
			Assert.Same(d.Thread("t"), d.CreateThread("t"));
			Assert.Equal(DataClass.eDataType.Array, d.DataType("t"));
			Assert.Equal(DataClass.eDataType.None, d.DataType("missing"));
			// The root counts as level 1, so its child thread is level 2.
			Assert.Equal(2, d.Thread("t").LevelNo);
			// Paths join keys with backslashes, here thread t and then its key k, and a trailing
			// backslash is accepted.
			Assert.True(d.ExistsOfPath(@"\t\k\"));
			d.InsertThread(1, "first");
			d.RemoveData("2");
			// InsertThread puts "first" at position 1, and removing "2" does not renumber the
			// later generated key "4".
			Assert.Equal(new[] { "first", "x", "t", "4" }, d.Key);
		}

		[Fact]
		public void DataClass_AcceptVisitsTree_SortsNaturally_SurvivesBinaryFormatter()
		{
			var d = new DataClass();
			var t = d.CreateThread("t");
			foreach (var v in new[] { "a10", "a9", "B1" }) t.AddData(v, "");
			// Natural sort compares digit runs as numbers, so a9 comes before a10. B1 sorting
			// after both shows that letter case is not ordered ordinally here.
			t.Sort(DataClass.eSortOrder.Ascending, DataClass.eItemType.Data, DataClass.eSortType.Natural);
			Assert.Equal("a9,a10,B1", t.GetAllDataValue(","));

			var paths = new List<string>();
			// The delegate is declared before it is assigned so that the lambda can pass itself to
			// child threads. Accept visits only the node it is called on, so each path appears
			// once and the recursion is the lambda's own.
			DataClass.DelegateVisit visit = null;
			visit = node => { paths.Add(node.GetPath()); foreach (var k in node.Key) if (node.DataType(k) == DataClass.eDataType.Thread) node.Thread(k).Accept(visit); };
			d.Accept(visit);
			Assert.Equal(new[] { "", @"\t" }, paths);

			var stream = new MemoryStream();
			new BinaryFormatter().Serialize(stream, d);
			stream.Position = 0;
			var copy = (DataClass)new BinaryFormatter().Deserialize(stream);
			// The copy keeps the sorted order, so position 2 of thread t is a10.
			Assert.Equal("a10", copy.Thread("t").DataValueOfNumber(2));
		}

		[Fact]
		public void Path_CombinesWithBackslashes_AndFindsExtensions()
		{
			// Separators at each join collapse to a single backslash.
			Assert.Equal(@"C:\a\b", Library.IO.Path.Combine(@"C:\", @"\a\", "b"));
			Assert.Equal(".gz", Library.IO.Path.GetExtension("a.tar.gz"));
			// A leading dot alone does not start an extension, and a dot in a folder name does not
			// count for the file after it.
			Assert.Equal("", Library.IO.Path.GetExtension(".profile"));
			Assert.Equal("", Library.IO.Path.GetExtension(@"C:\a.b\c"));
		}

		[Fact]
		public void File_DetectLineFeedCode_ReadsTheTextRightAfterTheByteOrderMark()
		{
			var file = Path.GetTempFileName();
			// UTF8Encoding(true) writes a byte order mark, so the detector must skip it to reach
			// the CRLF that starts the text.
			File.WriteAllText(file, "\r\nline\r\n", new System.Text.UTF8Encoding(true));
			try
			{
				Assert.Equal("\r\n", Library.IO.File.DetectLineFeedCode(file));
			}
			finally
			{
				File.Delete(file);
			}
		}

		[Fact]
		public void Folder_GlobSearchExpandsWildcardFolders()
		{
			var root = Path.Combine(Path.GetTempPath(), "glob" + System.Guid.NewGuid().ToString("N"));
			foreach (var f in new[] { "a/in/1.txt", "b/in/2.txt", "b/in/3.csv", "c/out/4.txt" })
			{
				Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(root, f)));
				File.WriteAllText(Path.Combine(root, f), "");
			}
			try
			{
				// The wildcard folder matches a, b and c, but only a and b hold an "in" folder,
				// and *.txt drops 3.csv. Names are sorted because enumeration order is not fixed.
				var found = Library.IO.Folder.EnumerateGlobFiles(root + @"\*\in", "*.txt").Select(n => n.Split('\\', '/').Last()).OrderBy(n => n);
				Assert.Equal(new[] { "1.txt", "2.txt" }, found);
			}
			finally
			{
				Directory.Delete(root, true);
			}
		}

		[Fact]
		public void ResidentThread_Invoke_RethrowsTheMethodsCancellation()
		{
			using (var runner = new Library.Tasks.RunTaskOneByOneResidentThread())
			{
				// Invoke runs the method on the runner's thread and rethrows its exception to the
				// caller as it is.
				Assert.Throws<OperationCanceledException>(() => runner.Invoke(cancel => throw new OperationCanceledException()));
			}
		}

		[Fact]
		public void ResidentThread_InvokeAsync_FaultsWithTheMethodsCancellation()
		{
			using (var runner = new Library.Tasks.RunTaskOneByOneResidentThread())
			{
				var task = runner.InvokeAsync(cancel => throw new OperationCanceledException());
				// IsType checks the exact type, so the task must fault with this exception. A task
				// ending Canceled would surface from Wait as TaskCanceledException and fail here.
				Assert.IsType<OperationCanceledException>(Assert.Throws<AggregateException>(() => task.Wait()).InnerException);
			}
		}

		[Fact]
		public void NamedResidentThread_Clear_EndsTheWorkersThreads()
		{
			var named = new Library.Tasks.RunNamedTaskOneByOneResidentThread();
			named.Invoke("a", cancel => { });
			var flags = System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic;
			// The worker for each name and its thread are read through the private fields
			// mRunTaskOneByOne and mResidentThread, so renaming either field breaks this test.
			var workers = (IDictionary<string, Library.Tasks.RunTaskOneByOneResidentThread>)named.GetType().GetField("mRunTaskOneByOne", flags).GetValue(named);
			var thread = (System.Threading.Thread)typeof(Library.Tasks.RunTaskOneByOneResidentThread).GetField("mResidentThread", flags).GetValue(workers["a"]);
			named.Clear();
			// IsAlive is checked right after Clear returns, so Clear must have ended the thread by
			// then.
			Assert.False(thread.IsAlive);
		}
	}
}
