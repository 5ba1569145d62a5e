/*
 * Plain data holders for page text built from OCR output: a page summary with blocks, tables and
 * line, word and symbol counts, and raw lines split into words with their boxes. No logic lives
 * here; values are filled inside the assembly through internal setters.
 */
using System.Collections.Generic;

namespace BelvoRo.TextRecognition
{
   // OCR の答えから 作った 頁の文字（ブロックと 表、行・語・字の 数）。
   public sealed class OcrPageText
   {
      public IList<TextBlock> Blocks { get; internal set; }
      public IList<TextTable> Tables { get; internal set; }
      public int Lines { get; internal set; }
      public int Words { get; internal set; }
      public int Symbols { get; internal set; }
   }

   // OCR の答えの 一本の行
   public sealed class OcrRawLine
   {
      public double X { get; internal set; }
      public double Y { get; internal set; }
      public double Width { get; internal set; }
      public double Height { get; internal set; }
      public string Text { get; internal set; }
      public bool Vertical { get; internal set; }
      public IList<OcrRawWord> Words { get; internal set; }
   }

   public sealed class OcrRawWord
   {
      public string Text { get; internal set; }
      public double X { get; internal set; }
      public double Y { get; internal set; }
      public double Width { get; internal set; }
      public double Height { get; internal set; }
   }
}
