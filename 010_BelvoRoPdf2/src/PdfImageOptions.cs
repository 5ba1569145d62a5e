/*
 * Settings for turning image files into a PDF: grayscale, JPEG quality defaulting to 75, progress
 * and cancellation.
 */
using System;

namespace BelvoRo.Pdf2
{
    public sealed class PdfImageOptions
    {
        public bool GrayScale { get; set; }

        public int JpegQuality { get; set; } = 75;

        public IProgress<PdfProgress> Progress { get; set; }

        public System.Threading.CancellationToken CancellationToken { get; set; }
    }
}
