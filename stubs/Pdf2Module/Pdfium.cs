// Stand-in for the PDF core (BelvoRo.Pdf2.Module.exe): the PDFium calls it makes (bblanchon.PDFium.Linux).
using System;
using System.IO;
using System.Runtime.InteropServices;

namespace BelvoRo.Pdf2.Module
{
    internal static class Pdfium
    {
        private const string Dll = "pdfium";

        public const int BitmapBgr = 2;
        public const int RenderAnnotations = 0x01;
        public const int RenderNoSmoothText = 0x1000;
        public const int RenderNoSmoothImage = 0x2000;
        public const int RenderNoSmoothPath = 0x4000;
        public const int SaveIncremental = 1;
        public const int SaveNoIncremental = 2;

        // FPDF_GetLastError
        public const uint ErrorFile = 2;
        public const uint ErrorFormat = 3;
        public const uint ErrorPassword = 4;

        [StructLayout(LayoutKind.Sequential)]
        public struct RectF { public float Left, Top, Right, Bottom; }

        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate int WriteBlock(IntPtr self, IntPtr data, UIntPtr size);

        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate int GetBlock(IntPtr param, UIntPtr position, IntPtr buffer, UIntPtr size);

        [StructLayout(LayoutKind.Sequential)]
        public struct FileWrite { public int Version; public WriteBlock Write; }

        [StructLayout(LayoutKind.Sequential)]
        private struct FileAccess { public UIntPtr Length; public GetBlock Get; public IntPtr Param; }

        [DllImport(Dll)] public static extern void FPDF_InitLibrary();
        [DllImport(Dll)] public static extern IntPtr FPDF_LoadMemDocument64(IntPtr data, UIntPtr size, [MarshalAs(UnmanagedType.LPStr)] string password);
        [DllImport(Dll)] public static extern IntPtr FPDF_CreateNewDocument();
        [DllImport(Dll)] public static extern void FPDF_CloseDocument(IntPtr doc);
        [DllImport(Dll)] public static extern uint FPDF_GetLastError();
        [DllImport(Dll)] public static extern int FPDF_GetPageCount(IntPtr doc);
        [DllImport(Dll)] public static extern int FPDF_GetFileVersion(IntPtr doc, out int version);
        [DllImport(Dll)] public static extern int FPDF_GetSecurityHandlerRevision(IntPtr doc);
        [DllImport(Dll)] public static extern uint FPDF_GetDocPermissions(IntPtr doc);
        [DllImport(Dll)] public static extern uint FPDF_GetDocUserPermissions(IntPtr doc);
        [DllImport(Dll)] public static extern int FPDF_GetSignatureCount(IntPtr doc);
        [DllImport(Dll)] public static extern int FPDF_GetFormType(IntPtr doc);
        [DllImport(Dll)] public static extern IntPtr FPDF_LoadPage(IntPtr doc, int index);
        [DllImport(Dll)] public static extern void FPDF_ClosePage(IntPtr page);
        [DllImport(Dll)] public static extern float FPDF_GetPageWidthF(IntPtr page);
        [DllImport(Dll)] public static extern float FPDF_GetPageHeightF(IntPtr page);
        [DllImport(Dll)] public static extern int FPDFPage_GetRotation(IntPtr page);
        [DllImport(Dll)] public static extern int FPDF_PageToDevice(IntPtr page, int startX, int startY, int sizeX, int sizeY, int rotate, double pageX, double pageY, out int deviceX, out int deviceY);
        [DllImport(Dll)] public static extern IntPtr FPDFBitmap_CreateEx(int width, int height, int format, IntPtr firstScan, int stride);
        [DllImport(Dll)] public static extern int FPDFBitmap_FillRect(IntPtr bitmap, int left, int top, int width, int height, uint color);
        [DllImport(Dll)] public static extern void FPDFBitmap_Destroy(IntPtr bitmap);
        [DllImport(Dll)] public static extern void FPDF_RenderPageBitmap(IntPtr bitmap, IntPtr page, int startX, int startY, int sizeX, int sizeY, int rotate, int flags);
        [DllImport(Dll)] public static extern IntPtr FPDFText_LoadPage(IntPtr page);
        [DllImport(Dll)] public static extern void FPDFText_ClosePage(IntPtr textPage);
        [DllImport(Dll)] public static extern int FPDFText_CountChars(IntPtr textPage);
        [DllImport(Dll)] public static extern uint FPDFText_GetUnicode(IntPtr textPage, int index);
        [DllImport(Dll)] public static extern int FPDFText_GetLooseCharBox(IntPtr textPage, int index, out RectF rect);
        [DllImport(Dll)] private static extern int FPDF_SaveAsCopy(IntPtr doc, ref FileWrite write, uint flags);
        [DllImport(Dll)] public static extern int FPDF_ImportPagesByIndex(IntPtr dest, IntPtr src, int[] indexes, UIntPtr length, int at);
        [DllImport(Dll)] public static extern void FPDFPage_Delete(IntPtr doc, int index);
        [DllImport(Dll)] public static extern IntPtr FPDFPage_New(IntPtr doc, int index, double width, double height);
        [DllImport(Dll)] public static extern IntPtr FPDFPageObj_NewImageObj(IntPtr doc);
        [DllImport(Dll)] public static extern int FPDFImageObj_SetBitmap(IntPtr[] pages, int count, IntPtr imageObject, IntPtr bitmap);
        [DllImport(Dll)] private static extern int FPDFImageObj_LoadJpegFileInline(IntPtr[] pages, int count, IntPtr imageObject, ref FileAccess file);
        [DllImport(Dll)] public static extern int FPDFImageObj_SetMatrix(IntPtr imageObject, double a, double b, double c, double d, double e, double f);
        [DllImport(Dll)] public static extern void FPDFPage_InsertObject(IntPtr page, IntPtr pageObject);
        [DllImport(Dll)] public static extern int FPDFPage_GenerateContent(IntPtr page);

        /// <summary>文書を書き出す（flags は SaveIncremental / SaveNoIncremental）。</summary>
        public static bool Save(IntPtr doc, Stream output, uint flags)
        {
            WriteBlock write = delegate(IntPtr self, IntPtr data, UIntPtr size)
            {
                var bytes = new byte[(long)size.ToUInt64()];
                Marshal.Copy(data, bytes, 0, bytes.Length);
                output.Write(bytes, 0, bytes.Length);
                return 1;
            };
            var file = new FileWrite { Version = 1, Write = write };
            bool ok = FPDF_SaveAsCopy(doc, ref file, flags) != 0;
            GC.KeepAlive(write);
            return ok;
        }

        /// <summary>JPEG のバイト列を、そのまま画像オブジェクトの中身にする。</summary>
        public static bool LoadJpeg(IntPtr page, IntPtr imageObject, byte[] jpeg)
        {
            GetBlock get = delegate(IntPtr param, UIntPtr position, IntPtr buffer, UIntPtr size)
            {
                long at = (long)position.ToUInt64(), count = (long)size.ToUInt64();
                if (at < 0 || at + count > jpeg.Length) return 0;
                Marshal.Copy(jpeg, (int)at, buffer, (int)count);
                return 1;
            };
            var file = new FileAccess { Length = (UIntPtr)(ulong)jpeg.Length, Get = get };
            bool ok = FPDFImageObj_LoadJpegFileInline(new[] { page }, 1, imageObject, ref file) != 0;
            GC.KeepAlive(get);
            return ok;
        }
    }
}
