/*
 * Creates a new, unattached instance of the subclass for a PdfAnnotationKind; Other and any
 * unlisted value both give PdfOtherAnnotation.
 */
namespace BelvoRo.Pdf2
{
    public abstract partial class PdfAnnotation
    {
        /// <summary>
        /// Attach must follow before the object is used, since its owner is still unset.
        /// </summary>
        internal static PdfAnnotation New(PdfAnnotationKind kind)
        {
            switch (kind)
            {
                case PdfAnnotationKind.Text: return new PdfTextAnnotation();
                case PdfAnnotationKind.Note: return new PdfNoteAnnotation();
                case PdfAnnotationKind.Line: return new PdfLineAnnotation();
                case PdfAnnotationKind.Rectangle: return new PdfRectangleAnnotation();
                case PdfAnnotationKind.Ellipse: return new PdfEllipseAnnotation();
                case PdfAnnotationKind.Polygon: return new PdfPolygonAnnotation();
                case PdfAnnotationKind.Ink: return new PdfInkAnnotation();
                case PdfAnnotationKind.Stamp: return new PdfStampAnnotation();
                case PdfAnnotationKind.Link: return new PdfLinkAnnotation();
                case PdfAnnotationKind.TextMarkup: return new PdfTextMarkupAnnotation();
                case PdfAnnotationKind.Other: return new PdfOtherAnnotation();
                case PdfAnnotationKind.DateStamp: return new PdfDateStampAnnotation();
                // Values outside the listed members, such as a cast number, also give
                // PdfOtherAnnotation, so New never returns null.
                default: return new PdfOtherAnnotation();
            }
        }
    }
}
