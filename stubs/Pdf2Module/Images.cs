// Stand-in for the PDF core (BelvoRo.Pdf2.Module.exe): page_render draws pages with PDFium into TIFF or PNG files,
// create_from_images makes a PDF with one page per image (per frame of a multi-page TIFF). Images go through
// System.Drawing (libgdiplus under Mono).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;

namespace BelvoRo.Pdf2.Module
{
    internal sealed partial class Core
    {
        private object Render(Doc doc, Dictionary<string, object> a)
        {
            List<int> indexes = Indexes(doc, a, "indexes");
            double dpi = Args.Double(a, "dpi", 144);
            if (!(dpi > 0 && dpi <= 2400)) throw new CoreException(PdfErrorCode.InvalidArgument, "dpi は 0 より大きく 2400 以下で指定してください。指定された値 [" + dpi + "]");
            string format = Args.String(a, "format");
            ImageFormat imageFormat = format == "tiff" ? ImageFormat.Tiff : format == "png" ? ImageFormat.Png : null;
            if (imageFormat == null) throw new CoreException(PdfErrorCode.InvalidArgument, "書き出す形が正しくありません。指定された値 [" + format + "]");
            string folder = Args.Required(a, "folder");
            Directory.CreateDirectory(folder);
            int flags = (Args.Bool(a, "annotations") ? Pdfium.RenderAnnotations : 0)
                | (Args.Bool(a, "smooth_text") ? 0 : Pdfium.RenderNoSmoothText)
                | (Args.Bool(a, "smooth_image") ? 0 : Pdfium.RenderNoSmoothImage)
                | (Args.Bool(a, "smooth_path") ? 0 : Pdfium.RenderNoSmoothPath);
            var pages = new List<object>();
            for (int n = 0; n < indexes.Count; n++)
            {
                Program.ThrowIfCanceled();
                // Files are named by the 1-based page number, e.g. 3.tiff for index 2.
                string path = Path.Combine(folder, (indexes[n] + 1) + "." + format);
                if (File.Exists(path) && !Args.Bool(a, "overwrite"))
                {
                    throw new CoreException(PdfErrorCode.InvalidOperation, "書き出し先のファイルがあります。指定された値 [" + path + "]", path, indexes[n] + 1);
                }
                IntPtr page = Pdfium.FPDF_LoadPage(doc.Handle, indexes[n]);
                try
                {
                    int width = Math.Max(1, (int)Math.Round(Pdfium.FPDF_GetPageWidthF(page) / 72.0 * dpi));
                    int height = Math.Max(1, (int)Math.Round(Pdfium.FPDF_GetPageHeightF(page) / 72.0 * dpi));
                    using (var image = new Bitmap(width, height, PixelFormat.Format24bppRgb))
                    {
                        BitmapData data = image.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb);
                        IntPtr bitmap = Pdfium.FPDFBitmap_CreateEx(width, height, Pdfium.BitmapBgr, data.Scan0, data.Stride);
                        Pdfium.FPDFBitmap_FillRect(bitmap, 0, 0, width, height, 0xFFFFFFFF);
                        Pdfium.FPDF_RenderPageBitmap(bitmap, page, 0, 0, width, height, 0, flags);
                        Pdfium.FPDFBitmap_Destroy(bitmap);
                        image.UnlockBits(data);
                        image.SetResolution((float)dpi, (float)dpi);
                        if (format == "tiff") Tiff.Write(image, dpi, path);
                        else image.Save(path, imageFormat);
                    }
                    pages.Add(new Dictionary<string, object> { { "index", indexes[n] }, { "path", path }, { "width", width }, { "height", height } });
                }
                finally
                {
                    Pdfium.FPDF_ClosePage(page);
                }
                Program.Progress(n + 1, indexes.Count);
            }
            return new Dictionary<string, object> { { "pages", pages } };
        }

        private object CreateFromImages(Dictionary<string, object> a)
        {
            string path = Args.Required(a, "path");
            List<string> files = (Args.List(a, "paths") ?? new List<object>()).Select(x => x as string).ToList();
            if (files.Count == 0 || files.Contains(null)) throw new CoreException(PdfErrorCode.InvalidArgument, "（画像のファイルがありません）");
            bool gray = Args.Bool(a, "gray");
            long quality = Args.Long(a, "jpeg_quality", 75);
            var doc = new Doc { Path = path, Handle = Pdfium.FPDF_CreateNewDocument() };
            try
            {
                for (int n = 0; n < files.Count; n++)
                {
                    Program.ThrowIfCanceled();
                    AddImagePages(doc, files[n], gray, quality);
                    Program.Progress(n + 1, files.Count);
                }
                return SaveTo(doc, path, a, false);
            }
            finally
            {
                doc.Close();
            }
        }

        private static void AddImagePages(Doc doc, string file, bool gray, long quality)
        {
            Image image;
            try
            {
                image = Image.FromFile(file);
            }
            catch (FileNotFoundException)
            {
                throw new CoreException(PdfErrorCode.FileNotFound, "画像のファイルがありません。指定された値 [" + file + "]", file);
            }
            catch (OutOfMemoryException)
            {
                // System.Drawing reports a file it cannot decode this way.
                throw new CoreException(PdfErrorCode.InvalidArgument, "画像として読めません。指定された値 [" + file + "]", file);
            }
            using (image)
            {
                int frames = image.FrameDimensionsList.Contains(FrameDimension.Page.Guid) ? image.GetFrameCount(FrameDimension.Page) : 1;
                for (int frame = 0; frame < frames; frame++)
                {
                    if (frames > 1) image.SelectActiveFrame(FrameDimension.Page, frame);
                    // Without a resolution of its own, an image is taken as 96 dpi.
                    double dpiX = image.HorizontalResolution > 1 ? image.HorizontalResolution : 96;
                    double dpiY = image.VerticalResolution > 1 ? image.VerticalResolution : 96;
                    double width = image.Width / dpiX * 72, height = image.Height / dpiY * 72;
                    IntPtr page = Pdfium.FPDFPage_New(doc.Handle, doc.PageIds.Count, width, height);
                    IntPtr imageObject = Pdfium.FPDFPageObj_NewImageObj(doc.Handle);
                    bool ok;
                    if (!gray && frames == 1 && image.RawFormat.Equals(ImageFormat.Jpeg))
                    {
                        // A colour JPEG goes in as it is, without decoding and encoding again.
                        ok = Pdfium.LoadJpeg(page, imageObject, File.ReadAllBytes(file));
                    }
                    else
                    {
                        using (Bitmap pixels = Pixels(image, gray))
                        {
                            if (gray)
                            {
                                ok = Pdfium.LoadJpeg(page, imageObject, Jpeg(pixels, quality));
                            }
                            else
                            {
                                BitmapData data = pixels.LockBits(new Rectangle(0, 0, pixels.Width, pixels.Height), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb);
                                IntPtr bitmap = Pdfium.FPDFBitmap_CreateEx(pixels.Width, pixels.Height, Pdfium.BitmapBgr, data.Scan0, data.Stride);
                                ok = Pdfium.FPDFImageObj_SetBitmap(new[] { page }, 1, imageObject, bitmap) != 0;
                                Pdfium.FPDFBitmap_Destroy(bitmap);
                                pixels.UnlockBits(data);
                            }
                        }
                    }
                    if (!ok) throw new CoreException(PdfErrorCode.Internal, "画像をページに置けませんでした。指定された値 [" + file + "]", file);
                    Pdfium.FPDFImageObj_SetMatrix(imageObject, width, 0, 0, height, 0, 0);
                    Pdfium.FPDFPage_InsertObject(page, imageObject);
                    Pdfium.FPDFPage_GenerateContent(page);
                    Pdfium.FPDF_ClosePage(page);
                    doc.PageIds.Add(doc.PageIds.Count + 1);
                }
            }
        }

        /// <summary>画像を白地の 24 ビットの画素にする（gray なら灰色に）。</summary>
        private static Bitmap Pixels(Image image, bool gray)
        {
            var pixels = new Bitmap(image.Width, image.Height, PixelFormat.Format24bppRgb);
            using (Graphics g = Graphics.FromImage(pixels))
            {
                g.Clear(Color.White);
                g.DrawImage(image, new Rectangle(0, 0, image.Width, image.Height));
            }
            if (gray)
            {
                BitmapData data = pixels.LockBits(new Rectangle(0, 0, pixels.Width, pixels.Height), ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb);
                var bytes = new byte[data.Stride * data.Height];
                System.Runtime.InteropServices.Marshal.Copy(data.Scan0, bytes, 0, bytes.Length);
                for (int y = 0; y < data.Height; y++)
                {
                    for (int x = 0, at = y * data.Stride; x < data.Width; x++, at += 3)
                    {
                        byte v = (byte)((bytes[at] * 29 + bytes[at + 1] * 150 + bytes[at + 2] * 77) >> 8);
                        bytes[at] = bytes[at + 1] = bytes[at + 2] = v;
                    }
                }
                System.Runtime.InteropServices.Marshal.Copy(bytes, 0, data.Scan0, bytes.Length);
                pixels.UnlockBits(data);
            }
            return pixels;
        }

        private static byte[] Jpeg(Bitmap pixels, long quality)
        {
            ImageCodecInfo codec = ImageCodecInfo.GetImageEncoders().First(c => c.FormatID == ImageFormat.Jpeg.Guid);
            using (var parameters = new EncoderParameters(1))
            using (var output = new MemoryStream())
            {
                parameters.Param[0] = new EncoderParameter(Encoder.Quality, quality);
                pixels.Save(output, codec, parameters);
                return output.ToArray();
            }
        }
    }
}
