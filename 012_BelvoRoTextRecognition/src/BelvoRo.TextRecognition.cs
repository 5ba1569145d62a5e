/*
 * Declares the TextBuilder delegate, which builds page text from PDF characters and options, and
 * the OcrAreaMode enum.
 */
using System.Collections.Generic;
using BelvoRo.Pdf2;

namespace BelvoRo.TextRecognition {
    public delegate PdfPageText TextBuilder(IEnumerable<PdfTextChar> aChars, PdfTextOptions aOptions);

    public enum OcrAreaMode { Auto, AreaOnly, WholePage }
}
