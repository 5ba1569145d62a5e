// Stand-in for the PDF core (BelvoRo.Pdf2.Module.exe): reads and writes the document information dictionary
// through Debian's libqpdf, which PDFium can only read key by key and cannot write.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;

namespace BelvoRo.Pdf2.Module
{
    /// <summary>文書の属性 1 件（Info 辞書の 1 項目。名前オブジェクトの値は IsName）。</summary>
    internal sealed class Attr
    {
        public string Name;
        public string Value;
        public bool IsName;
    }

    internal static class Qpdf
    {
        private const string Dll = "qpdf";

        [DllImport(Dll)] private static extern IntPtr qpdf_init();
        [DllImport(Dll)] private static extern void qpdf_cleanup(ref IntPtr qpdf);
        [DllImport(Dll)] private static extern void qpdf_set_suppress_warnings(IntPtr qpdf, int value);
        [DllImport(Dll)] private static extern int qpdf_read_memory(IntPtr qpdf, byte[] description, byte[] buffer, ulong size, byte[] password);
        [DllImport(Dll)] private static extern int qpdf_has_error(IntPtr qpdf);
        [DllImport(Dll)] private static extern IntPtr qpdf_get_error(IntPtr qpdf);
        [DllImport(Dll)] private static extern IntPtr qpdf_get_error_full_text(IntPtr qpdf, IntPtr error);
        [DllImport(Dll)] private static extern uint qpdf_get_trailer(IntPtr qpdf);
        [DllImport(Dll)] private static extern uint qpdf_oh_get_key(IntPtr qpdf, uint oh, byte[] key);
        [DllImport(Dll)] private static extern void qpdf_oh_replace_key(IntPtr qpdf, uint oh, byte[] key, uint item);
        [DllImport(Dll)] private static extern int qpdf_oh_is_dictionary(IntPtr qpdf, uint oh);
        [DllImport(Dll)] private static extern int qpdf_oh_is_string(IntPtr qpdf, uint oh);
        [DllImport(Dll)] private static extern int qpdf_oh_is_name(IntPtr qpdf, uint oh);
        [DllImport(Dll)] private static extern IntPtr qpdf_oh_get_utf8_value(IntPtr qpdf, uint oh);
        [DllImport(Dll)] private static extern IntPtr qpdf_oh_get_name(IntPtr qpdf, uint oh);
        [DllImport(Dll)] private static extern void qpdf_oh_begin_dict_key_iter(IntPtr qpdf, uint oh);
        [DllImport(Dll)] private static extern int qpdf_oh_dict_more_keys(IntPtr qpdf);
        [DllImport(Dll)] private static extern IntPtr qpdf_oh_dict_next_key(IntPtr qpdf);
        [DllImport(Dll)] private static extern uint qpdf_oh_new_dictionary(IntPtr qpdf);
        [DllImport(Dll)] private static extern uint qpdf_oh_new_unicode_string(IntPtr qpdf, byte[] utf8);
        [DllImport(Dll)] private static extern uint qpdf_oh_new_name(IntPtr qpdf, byte[] name);
        [DllImport(Dll)] private static extern uint qpdf_make_indirect_object(IntPtr qpdf, uint oh);
        [DllImport(Dll)] private static extern int qpdf_init_write(IntPtr qpdf, byte[] fileName);
        [DllImport(Dll)] private static extern int qpdf_write(IntPtr qpdf);

        /// <summary>Info 辞書の文字列と名前の項目を、名前の順に読む。</summary>
        public static List<Attr> ReadInfo(byte[] pdf, string password)
        {
            return Use(pdf, password, q =>
            {
                var result = new List<Attr>();
                uint info = qpdf_oh_get_key(q, qpdf_get_trailer(q), Z("/Info"));
                if (qpdf_oh_is_dictionary(q, info) == 0) return result;
                var keys = new List<string>();
                qpdf_oh_begin_dict_key_iter(q, info);
                while (qpdf_oh_dict_more_keys(q) != 0) keys.Add(Text(qpdf_oh_dict_next_key(q)));
                foreach (string key in keys)
                {
                    uint value = qpdf_oh_get_key(q, info, Z(key));
                    if (qpdf_oh_is_string(q, value) != 0)
                        result.Add(new Attr { Name = key.Substring(1), Value = Text(qpdf_oh_get_utf8_value(q, value)) });
                    else if (qpdf_oh_is_name(q, value) != 0)
                        result.Add(new Attr { Name = key.Substring(1), Value = Text(qpdf_oh_get_name(q, value)).Substring(1), IsName = true });
                }
                return result;
            });
        }

        /// <summary>Info 辞書を <paramref name="attrs"/> だけにして <paramref name="path"/> へ書き出す（暗号化はそのまま）。</summary>
        public static void WriteWithInfo(byte[] pdf, string password, List<Attr> attrs, string path)
        {
            Use(pdf, password, q =>
            {
                uint info = qpdf_oh_new_dictionary(q);
                foreach (Attr a in attrs)
                {
                    uint value = a.IsName ? qpdf_oh_new_name(q, Z("/" + a.Value)) : qpdf_oh_new_unicode_string(q, Z(a.Value));
                    qpdf_oh_replace_key(q, info, Z("/" + a.Name), value);
                }
                qpdf_oh_replace_key(q, qpdf_get_trailer(q), Z("/Info"), qpdf_make_indirect_object(q, info));
                Check(q, qpdf_init_write(q, Z(path)));
                Check(q, qpdf_write(q));
                return 0;
            });
        }

        private static T Use<T>(byte[] pdf, string password, Func<IntPtr, T> work)
        {
            IntPtr q = qpdf_init();
            try
            {
                qpdf_set_suppress_warnings(q, 1);
                Check(q, qpdf_read_memory(q, Z("pdf"), pdf, (ulong)pdf.Length, password == null ? null : Z(password)));
                T result = work(q);
                Check(q, 0);
                return result;
            }
            finally
            {
                qpdf_cleanup(ref q);
            }
        }

        private static void Check(IntPtr q, int code)
        {
            // QPDF_ERRORS is 2; warnings alone (1) are no failure.
            if ((code & 2) != 0 || qpdf_has_error(q) != 0)
            {
                throw new CoreException(PdfErrorCode.InvalidPdf, "qpdf: " + Text(qpdf_get_error_full_text(q, qpdf_get_error(q))));
            }
        }

        private static byte[] Z(string text)
        {
            return Encoding.UTF8.GetBytes(text + "\0");
        }

        private static string Text(IntPtr utf8)
        {
            if (utf8 == IntPtr.Zero) return "";
            int length = 0;
            while (Marshal.ReadByte(utf8, length) != 0) length++;
            var bytes = new byte[length];
            Marshal.Copy(utf8, bytes, 0, length);
            return Encoding.UTF8.GetString(bytes);
        }
    }
}
