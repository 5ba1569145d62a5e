/*
 * Plain data types used by the OCR code: an exception whose message becomes an error reply, a set
 * of option values with defaults, cell and table records, a result holding pixel masks and found
 * tables, and a grayscale image buffer.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

namespace BelvoRo.Ocr
{
	/// <summary>
	/// Program catches this type and returns its message as the error text without the type-name
	/// prefix other caught exceptions get.
	/// </summary>
	internal sealed class OcrException : Exception
	{
		public OcrException(string aMessage) : base(aMessage)
		{
		}
	}

	/// <summary>
	/// Dpi and FaintDelta have no initializer, so they stay 0 unless the caller sets them.
	/// </summary>
	internal sealed class SplitOptions
	{
		public double Dpi;
		public int FaintDelta;
		public double MinLineMm = 8d;
		public double GapMm = 0.3;
		public double MinFill = 0.8;
		public double MaxThickMm = 2d;
		public double JoinMm = 0.6;
		public double MinCellMm = 1.5;
		public double MaxCellFrac = 0.3;
		public int MinCells = 2;
		public int MinRows = 1;
		public int MinCols = 1;
		public bool SplitBlocks = true;
		public double MaxTouch = 0.3;
		public double SideCover = 0.85;
		public double MaxSideDark = 0.35;
		public double MinShortMm = 2d;
		public bool Deskew = true;
		public double MaxSkewDeg = 3d;
		public double ThreshWindowMm = 2d;
		public int ThreshC = 12;
	}

	internal sealed class Cell
	{
		public int Table;
		public int Row;
		public int Col;
		public Rectangle Inner;
		public PointF[] QuadSrc;
		public int Ink;
		public double Touch;
		public bool Empty;
		/// <summary>
		/// Spans start at 1, meaning a cell covers a single row and column until changed.
		/// </summary>
		public int RowSpan = 1;
		public int ColSpan = 1;
	}

	internal sealed class Table
	{
		public int Index;
		public int Group;
		public Rectangle Bounds;
		public int Rows;
		public int Cols;
		public double Touch;
		public List<Cell> Cells = new List<Cell>();
	}

	internal sealed class SplitResult
	{
		public int Width;
		public int Height;
		public double Dpi;
		public bool DpiAssumed;
		public double SkewDeg;
		public double LineThicknessPx;
		public int NearPx;
		public GrayImage Gray;
		public byte[] HLines;
		public byte[] VLines;
		public byte[] LineMask;
		public byte[] Dark;
		public List<Table> Tables = new List<Table>();
		public List<string> Debug = new List<string>();
	}

	internal sealed class GrayImage
	{
		public readonly int W;
		public readonly int H;
		public readonly byte[] Px;

		public GrayImage(int aW, int aH)
		{
			W = aW;
			H = aH;
			Px = new byte[aW * aH];
		}

		/// <summary>
		/// Stores the given array as is, without copying it or checking its length against aW * aH;
		/// the other constructor allocates a zero-filled buffer of exactly aW * aH bytes.
		/// </summary>
		public GrayImage(int aW, int aH, byte[] aPx)
		{
			W = aW;
			H = aH;
			Px = aPx;
		}
	}
}
