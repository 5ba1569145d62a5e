/*
 * Turns one parsed reply dictionary into result objects: OcrResult.From reads the top-level
 * fields, then walks the lines with their characters and, when present, the tables with their
 * cells, using the lenient JsonValue getters throughout. Setters are internal, so code outside the
 * assembly only reads these objects. Missing or unreadable fields become 0, false, an empty string
 * or null, as noted below, rather than exceptions.
 */
using System;
using System.Collections.Generic;

namespace BelvoRo.TextRecognition
{
   // アダプタが 送り返す JSON を C# で 受け止める 型。
   public sealed class OcrResult
   {
      public bool Ok { get; internal set; }
      public string Error { get; internal set; }
      public int WidthPx { get; internal set; }
      public int HeightPx { get; internal set; }
      public IList<OcrLine> Lines { get; internal set; }
      public IList<OcrTable> Tables { get; internal set; }

      public long DetMs { get; internal set; }
      public long RecMs { get; internal set; }
      public long ElapsedMs { get; internal set; }
      public long TableSplitMs { get; internal set; }
      public long TableCellsMs { get; internal set; }
      public long TablePageMs { get; internal set; }
      public int CellsRead { get; internal set; }
      public int CellsRechecked { get; internal set; }
      public int CellsRetried { get; internal set; }
      public double SkewDeg { get; internal set; }

      /// <summary>
      /// Keeps the whole reply, so keys that are not mapped to properties are still reachable.
      /// </summary>
      public IDictionary<string, object> Raw { get; internal set; }

      internal static OcrResult From( Dictionary<string, object> d )
      {
         var x = new OcrResult {
            Raw = d,
            Ok = JsonValue.Bool( d, "ok" ), Error = JsonValue.Str( d, "error", "" ),
            WidthPx = JsonValue.Int( d, "width_px" ), HeightPx = JsonValue.Int( d, "height_px" ),
            DetMs = JsonValue.Long( d, "det_ms" ), RecMs = JsonValue.Long( d, "rec_ms" ),
            ElapsedMs = JsonValue.Long( d, "elapsed_ms" ),
            TableSplitMs = JsonValue.Long( d, "table_split_ms" ),
            TableCellsMs = JsonValue.Long( d, "table_cells_ms" ),
            TablePageMs = JsonValue.Long( d, "table_page_ms" ),
            CellsRead = JsonValue.Int( d, "cells_read" ),
            CellsRechecked = JsonValue.Int( d, "cells_rechecked" ),
            CellsRetried = JsonValue.Int( d, "cells_retried" ), SkewDeg = JsonValue.Dbl( d, "skew_deg" ),
         };
         var lLines = new List<OcrLine>();
         // Lines is always a list, empty when the reply has none; entries in lines or chars that
         // are not objects are skipped.
         foreach ( var l in JsonValue.Objects( d, "lines" ) )
         {
            var lChars = new List<OcrChar>();
            foreach ( var c in JsonValue.Objects( l, "chars" ) )
               lChars.Add( new OcrChar {
                  Text = JsonValue.Str( c, "t", "" ), X = JsonValue.Dbl( c, "x" ),
                  Y = JsonValue.Dbl( c, "y" ), Width = JsonValue.Dbl( c, "w" ),
                  Height = JsonValue.Dbl( c, "h" ),
               } );
            lLines.Add( new OcrLine {
               Text = JsonValue.Str( l, "text", "" ), Score = JsonValue.Dbl( l, "score" ),
               Quad = JsonValue.Numbers( l, "quad" ),
               Vertical = JsonValue.Bool( l, "vertical" ), Chars = lChars,
               Cell = JsonValue.Str( l, "cell" ),
            } );
         }
         x.Lines = lLines;
         // Tables stays null when the key is absent or null, but becomes a list, possibly empty,
         // when it is present, so null means no table data came back at all.
         if ( d.TryGetValue( "tables", out var lT ) && lT != null )
         {
            var lTables = new List<OcrTable>();
            foreach ( var t in JsonValue.Objects( d, "tables" ) )
            {
               var lCells = new List<OcrCell>();
               foreach ( var c in JsonValue.Objects( t, "cells" ) )
                  lCells.Add( new OcrCell {
                     Row = JsonValue.Int( c, "row" ), Col = JsonValue.Int( c, "col" ),
                     RowSpan = JsonValue.Int( c, "rowspan", 1 ), ColSpan = JsonValue.Int( c, "colspan", 1 ),
                     Text = JsonValue.Str( c, "text", "" ), Empty = JsonValue.Bool( c, "empty" ),
                     Quad = JsonValue.Numbers( c, "quad" ),
                  } );
               // Index, Rows and Cols are taken as given and are not checked against the positions
               // of the cells.
               lTables.Add( new OcrTable {
                  Index = JsonValue.Int( t, "index" ), Rows = JsonValue.Int( t, "rows" ),
                  Cols = JsonValue.Int( t, "cols" ), Cells = lCells,
               } );
            }
            x.Tables = lTables;
         }
         return x;
      }
   }

   public sealed class OcrLine
   {
      public string Text { get; internal set; }
      public double Score { get; internal set; }
      public double[] Quad { get; internal set; }
      public bool Vertical { get; internal set; }
      public IList<OcrChar> Chars { get; internal set; }

      // 答えに セルの しるしが あれば その 文字列。無ければ null
      public string Cell { get; internal set; }
   }

   public sealed class OcrChar
   {
      public string Text { get; internal set; }
      public double X { get; internal set; }
      public double Y { get; internal set; }
      public double Width { get; internal set; }
      public double Height { get; internal set; }
   }

   public sealed class OcrTable
   {
      public int Index { get; internal set; }
      public int Rows { get; internal set; }
      public int Cols { get; internal set; }
      public IList<OcrCell> Cells { get; internal set; }
   }

   public sealed class OcrCell
   {
      public int Row { get; internal set; }
      public int Col { get; internal set; }
      public int RowSpan { get; internal set; }
      public int ColSpan { get; internal set; }
      public string Text { get; internal set; }
      public bool Empty { get; internal set; }
      public double[] Quad { get; internal set; }
   }
}
