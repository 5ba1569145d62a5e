/*
 * Checks page selection parsing and the MiniJson reader and writer used for the core process's
 * JSON replies.
 */
using System;
using System.Collections.Generic;
using BelvoRo.Pdf2;
using BelvoRo.Pdf2.Core;
using Xunit;

namespace CSharp.Tests
{
	// 010 BelvoRo.Pdf2: the page specs every PDF command reads, and the JSON lines of the core protocol.
	public class Pdf2Tests
	{
		[Fact]
		public void PageSelection_ReadsRangesStepsAndAll_RefusesPagesOutside()
		{
			// Pages are 1-based in the spec and 0-based in the result, so "1-3" gives 0, 1, 2 and
			// "5" gives 4. Commas and spaces both separate items, and "3x" adds 3 and 6 here for 7
			// pages.
			Assert.Equal(new[] { 0, 1, 2, 4, 3, 6 }, PdfPageSelection.Parse("1-3,5 3x", 7));
			// A descending range comes back in ascending order.
			Assert.Equal(new[] { 1, 2, 3 }, PdfPageSelection.Parse("4-2", 7));
			Assert.Equal(new[] { 0, 1 }, PdfPageSelection.Parse("All", 2));
			Assert.Equal(PdfErrorCode.IndexOutOfRange, Assert.Throws<PdfException>(() => PdfPageSelection.Parse("3", 2)).Code);
			Assert.Equal(PdfErrorCode.InvalidArgument, Assert.Throws<PdfException>(() => PdfPageSelection.Parse("0", 2)).Code);
		}

		[Fact]
		public void MiniJson_RoundTripsTextAndReadsReplies()
		{
			string text = "a\"b\\c\n\t\u0001日本";
			Assert.Equal(text, MiniJson.Parse(MiniJson.Quote(text)));
			var reply = (Dictionary<string, object>)MiniJson.Parse("{\"id\":5,\"ok\":true,\"result\":{\"r\":[1.5,null,\"x\\u00e9\"],\"n\":-3}}");
			// Whole numbers parse as long and decimals as double, and the exact Equal checks
			// depend on these types.
			Assert.Equal(5L, reply["id"]);
			var result = CoreReply.Result(reply);
			Assert.Equal(new object[] { 1.5, null, "x\u00e9" }, (List<object>)result["r"]);
			Assert.Equal(-3L, result["n"]);
			// A failed reply without an error field maps to code 901.
			Assert.Equal((PdfErrorCode)901, CoreReply.FromReply((Dictionary<string, object>)MiniJson.Parse("{\"id\":1,\"ok\":false}")).Code);
			Assert.Throws<FormatException>(() => MiniJson.Parse("{\"id\":1,}"));
		}
	}
}
