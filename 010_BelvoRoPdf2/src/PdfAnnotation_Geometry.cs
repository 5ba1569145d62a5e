/*
 * Exposes the annotation's rectangle, its parts and its group, and sends move, resize and fit
 * commands through Change. Reads use the bounds Load last stored, after the owner's EnsureFresh;
 * the commands do not update mBounds here.
 */
using BelvoRo.Pdf2.Core;

namespace BelvoRo.Pdf2
{
    public abstract partial class PdfAnnotation
    {
        /// <summary>見たままの四角形</summary>
        public PdfRect Bounds
        {
            get { ThrowIfUnusable(); mOwner.EnsureFresh(); lock (mSync) { return mBounds; } }
        }

        public double X
        {
            // Each of X, Y, Width and Height reads Bounds anew, running its checks every time.
            get { return Bounds.X; }
        }

        public double Y
        {
            get { return Bounds.Y; }
        }

        public double Width
        {
            get { return Bounds.Width; }
        }

        public double Height
        {
            get { return Bounds.Height; }
        }

        /// <summary>グループに入っていないときは null</summary>
        public PdfAnnotationGroup Group
        {
            get
            {
                var id = GroupId;
                // A new PdfAnnotationGroup is built on every read, holding only the owner and the
                // group id; no group id gives null.
                return id.HasValue ? new PdfAnnotationGroup(mOwner, id.Value) : null;
            }
        }

        // ------------------------------------------------------------
        // 位置と大きさ
        // ------------------------------------------------------------

        public void MoveTo(double x, double y, PdfAnchor pageAnchor = PdfAnchor.TopLeft, PdfAnchor selfAnchor = PdfAnchor.TopLeft)
        {
            // Anchors are sent by enum name, e.g. "TopLeft"; coordinates go as JSON numbers
            // through AnnotJson.Number.
            Change("annot_move", new JsonArgs()
                .AddRaw("x", AnnotJson.Number(x))
                .AddRaw("y", AnnotJson.Number(y))
                .Add("page_anchor", pageAnchor.ToString())
                .Add("self_anchor", selfAnchor.ToString()));
        }

        public void Resize(double width, double height)
        {
            Change("annot_resize", new JsonArgs().AddRaw("width", AnnotJson.Number(width)).AddRaw("height", AnnotJson.Number(height)));
        }

        /// <summary>見たままの四角形をページの中へ収める</summary>
        public void FitIntoPage()
        {
            Change("annot_fit", new JsonArgs());
        }
    }
}
