/*
 * Declares the managed bindings to the native qpdf C library that derived classes use to read,
 * build, edit and write PDF documents. Every import except qpdf_init and qpdf_oh_free_buffer takes
 * the handle that qpdf_init returns as its first argument, so that handle carries all document
 * state between calls. PDF objects are addressed by uint object handles that are only meaningful
 * with the handle that produced them. Page calls such as qpdf_add_page take a second qpdf handle
 * so a page can come from another document. A small helper separates the standard Info keys from
 * custom ones, and the enumerations mirror the native integer codes.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace Library.IO
{
    /// <summary>
    /// The class holds no instance state, and every import is static. A derived class must create a
    /// handle with qpdf_init, pass it to each call, and release it with qpdf_cleanup.
    /// </summary>
    public class QpdfBase
    {
        #region Constants and static fields

        /// <summary>
        /// The externally-defined shared library file to use.
        /// </summary>
        protected const string QPDF_DLL_FILENAME = "qpdf30.dll";

        /// <summary>
        /// A big-endian UTF-16 encoding that reports a byte order mark. GetBytes never includes the
        /// mark, so code that needs it must prepend GetPreamble() itself.
        /// </summary>
        protected static readonly Encoding UTF16BE = new UnicodeEncoding(
            bigEndian: true,
            byteOrderMark: true
            );

        /// <summary>
        /// Only the keys matter, because IsCustomProperty checks ContainsKey and never reads the
        /// bool values. The default comparer is ordinal and case-sensitive, so "title" is not
        /// treated as the standard "Title" key.
        /// </summary>
        private static readonly Dictionary<string, bool> mDocumentPropertyNameInfo
            = new Dictionary<string, bool>
            {
                ["Title"] = true,
                ["Author"] = true,
                ["Subject"] = true,
                ["Keywords"] = true,
                ["Creator"] = true,
                ["Producer"] = true,
                ["CreationDate"] = true,
                ["ModDate"] = true,
                ["Trapped"] = true,
            };

        #endregion

        #region Direct QPDF function imports

        /// <summary>
        /// Returns an opaque native handle. Every later call needs it, and it stays valid until
        /// qpdf_cleanup is called on it.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern IntPtr qpdf_init();

        /// <summary>
        /// The handle is passed by reference, so the native side receives the address of the
        /// caller's variable and any change it makes to the handle shows up there. Do not use the
        /// old value after this call.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_cleanup(ref IntPtr qpdf);

        /// <summary>
        /// The filename and password are marshalled as null-terminated strings in the system ANSI
        /// code page. Characters outside that code page cannot reach the native side unchanged.
        /// qpdf_read_memory avoids file names entirely.
        /// </summary>
        [DllImport(
            QPDF_DLL_FILENAME,
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl)]
        protected static extern int qpdf_read(
            IntPtr qpdf,
            [MarshalAs(UnmanagedType.LPStr)] string filename,
            [MarshalAs(UnmanagedType.LPStr)] string password);

        /// <summary>
        /// Unlike the other imports, this one is public. The size argument is the number of bytes
        /// to read from the buffer and should match the buffer, for example (ulong)buffer.Length. A
        /// larger value would describe bytes that the array does not have.
        /// </summary>
        [DllImport(
            QPDF_DLL_FILENAME,
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl)]
        public static extern int qpdf_read_memory(
            IntPtr qpdf,
            [MarshalAs(UnmanagedType.LPStr)] string description,
            byte[] buffer,
            ulong size,
            [MarshalAs(UnmanagedType.LPStr)] string password);

        /// <summary>
        /// Gives the handle a new document with no pages to build on, instead of one read from a
        /// file or from memory.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern int qpdf_empty_pdf(IntPtr qpdf);

        /// <summary>
        /// Sets the output file name, marshalled as ANSI text. It is the file counterpart of
        /// qpdf_init_write_memory, and qpdf_write then produces the output.
        /// </summary>
        [DllImport(
            QPDF_DLL_FILENAME,
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl)]
        protected static extern int qpdf_init_write(
            IntPtr qpdf,
            [MarshalAs(UnmanagedType.LPStr)] string filename);

        /// <summary>
        /// Sends output to a native buffer instead of a file. After qpdf_write, read the result
        /// with qpdf_get_buffer_length and qpdf_get_buffer.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern int qpdf_init_write_memory(IntPtr qpdf);

        /// <summary>
        /// The UIntPtr matches the native size type. Convert it with ToUInt64() before using it as
        /// a managed length, and narrow it to int only when the value fits.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern UIntPtr qpdf_get_buffer_length(IntPtr qpdf);

        /// <summary>
        /// Returns a pointer into native memory that belongs to the handle. Copy it to a managed
        /// array, for example with Marshal.Copy and the length from qpdf_get_buffer_length, before
        /// the handle is cleaned up.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern IntPtr qpdf_get_buffer(IntPtr qpdf);

        /// <summary>
        /// The flag is a native int. Pass (int)QPDF_BOOL.TRUE, which is 1, or (int)QPDF_BOOL.FALSE,
        /// which is 0, rather than an arbitrary number.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_set_linearization(
            IntPtr qpdf,
            int value);

        /// <summary>
        /// Also takes an int flag with QPDF_BOOL values. Set it before qpdf_write so it affects the
        /// output.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_set_preserve_unreferenced_objects(
            IntPtr qpdf,
            int value);

        /// <summary>
        /// Runs the write that was set up by qpdf_init_write or qpdf_init_write_memory. Call it
        /// only after one of those has been called.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern int qpdf_write(IntPtr qpdf);

        /// <summary>
        /// The count returned here bounds the zero-based index for qpdf_get_page_n. With 3 pages,
        /// the valid indices are 0, 1 and 2.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern int qpdf_get_num_pages(IntPtr qpdf);

        /// <summary>
        /// Returns the object handle for the page at the given index.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern UInt32 qpdf_get_page_n(
            IntPtr qpdf,
            UIntPtr zero_based_index);

        /// <summary>
        /// Add a page from another instance of QPDF.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern int qpdf_add_page(
            IntPtr qpdf,
            IntPtr newpage_qpdf,
            uint newpage_oh,
            bool before);

        /// <summary>
        /// This variant adds a refpage argument, which gives the page the new page is placed
        /// relative to. The before flag chooses which side of that page it goes on.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern int qpdf_add_page_at(
            IntPtr qpdf,
            IntPtr newpage_qpdf,
            uint newpage_oh,
            bool before,
            IntPtr refpage);

        /// <summary>
        /// The page is identified by its object handle, as returned by qpdf_get_page_n, not by its
        /// position in the document.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern int qpdf_remove_page(
            IntPtr qpdf,
            UInt32 page_oh);

        /// <summary>
        /// This overload marshals the key as ANSI text. The overload that follows takes raw bytes
        /// instead, so keys with characters outside the ANSI code page can be passed as UTF-8.
        /// </summary>
        [DllImport(
            QPDF_DLL_FILENAME,
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl)]
        protected extern static IntPtr qpdf_get_info_key(
            IntPtr qpdf,
            [MarshalAs(UnmanagedType.LPStr)] string key);

        /// <summary>
        /// The byte array is passed as it is, and the marshaller adds no terminator. Build it with
        /// the zero included, for example Encoding.UTF8.GetBytes("Title\0"), which gives 6 bytes.
        /// </summary>
        [DllImport(
            QPDF_DLL_FILENAME,
            CallingConvention = CallingConvention.Cdecl)]
        protected static extern IntPtr qpdf_get_info_key(
            IntPtr qpdf,
            byte[] utf8_null_terminated_key);

        /// <summary>
        /// Both the key and the value are marshalled as ANSI text, so a value with characters
        /// outside the system code page cannot reach the native side unchanged through this import.
        /// </summary>
        [DllImport(
            QPDF_DLL_FILENAME,
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl)]
        protected extern static void qpdf_set_info_key(
            IntPtr qpdf,
            [MarshalAs(UnmanagedType.LPStr)] string key,
            [MarshalAs(UnmanagedType.LPStr)] string value);

        /// <summary>
        /// This is the string overload of the key removal. The dictionary is named by its object
        /// handle, and the key is marshalled as ANSI text.
        /// </summary>
        [DllImport(
            QPDF_DLL_FILENAME,
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_oh_remove_key(
            IntPtr qpdf,
            uint dict_oh,
            [MarshalAs(UnmanagedType.LPStr)] string key);

        [DllImport(
            QPDF_DLL_FILENAME,
            CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_oh_remove_key(
            IntPtr qpdf,
            uint dict_oh,
            byte[] utf8_null_terminated_key);

        /// <summary>
        /// Returns an object handle for the trailer dictionary. It serves as a starting point for
        /// qpdf_oh_get_key lookups such as the Info or Root dictionaries.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern uint qpdf_get_trailer(IntPtr qpdf);

        /// <summary>
        /// Looks up a key in the dictionary named by dict_oh and returns the value as another
        /// object handle. Check the result with qpdf_oh_is_null or qpdf_oh_get_type_code before
        /// using it as a particular type.
        /// </summary>
        [DllImport(
            QPDF_DLL_FILENAME,
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl)]
        protected extern static uint qpdf_oh_get_key(
            IntPtr qpdf,
            uint dict_oh,
            [MarshalAs(UnmanagedType.LPStr)] string key);

        [DllImport(
            QPDF_DLL_FILENAME,
            CallingConvention = CallingConvention.Cdecl)]
        protected extern static uint qpdf_oh_get_key(
            IntPtr qpdf,
            uint dict_oh,
            byte[] utf8_null_terminated_key);

        /// <summary>
        /// Starts a key iteration. qpdf_oh_dict_more_keys and qpdf_oh_dict_next_key take only the
        /// qpdf handle, so the iteration state lives in that handle. A second iteration started on
        /// the same handle before the first finishes replaces it.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_oh_begin_dict_key_iter(
            IntPtr qpdf,
            uint dict_oh);

        /// <summary>
        /// The native function returns a one-byte boolean. UnmanagedType.I1 makes the marshaller
        /// read exactly that byte instead of a four-byte value, and the other bool-returning
        /// imports use it for the same reason.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.I1)]
        protected static extern bool qpdf_oh_dict_more_keys(IntPtr qpdf);

        /// <summary>
        /// Returns a pointer to the next key's text in native memory. Read it into a managed string
        /// right away, before calling more_keys or next_key again.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern IntPtr qpdf_oh_dict_next_key(IntPtr qpdf);

        /// <summary>
        /// The item count sets the valid range for qpdf_oh_get_array_item. With n items, the
        /// indices run from 0 to n - 1.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern int qpdf_oh_get_array_n_items(
            IntPtr qpdf,
            uint array_oh);

        /// <summary>
        /// Returns the item at a zero-based index as an object handle. Bound the index by
        /// qpdf_oh_get_array_n_items.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern uint qpdf_oh_get_array_item(
            IntPtr qpdf,
            uint array_oh,
            int n);

        /// <summary>
        /// Add an item to an array.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_oh_append_item(
            IntPtr qpdf,
            UInt32 array_oh,
            UInt32 item);

        /// <summary>
        /// Inserts item at the index given by at, which moves the later items up one position.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_oh_insert_item(
            IntPtr qpdf,
            UInt32 array_oh,
            Int32 at,
            UInt32 item);

        /// <summary>
        /// Replaces the item at the index in place, so the array length stays the same.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_oh_set_array_item(
            IntPtr qpdf,
            UInt32 array_oh,
            Int32 at,
            UInt32 item);

        /// <summary>
        /// Removes the item at the index, which moves the later items down one position.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_oh_erase_item(
            IntPtr qpdf,
            UInt32 array_oh,
            Int32 at);

        /// <summary>
        /// Replace a dictionary key.
        /// </summary>
        [DllImport(
            QPDF_DLL_FILENAME,
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_oh_replace_key(
            IntPtr qpdf,
            uint dict_oh,
            [MarshalAs(UnmanagedType.LPStr)] string key,
            uint value_oh);

        /// <summary>
        /// This byte overload expects a UTF-8 key with its zero terminator, just as the other
        /// byte-array key overloads do.
        /// </summary>
        [DllImport(
            QPDF_DLL_FILENAME,
            CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_oh_replace_key(
            IntPtr qpdf,
            uint dict_oh,
            byte[] utf8_null_terminated_key,
            uint value_oh);

        /// <summary>
        /// The returned int corresponds to a QPDF_OBJECT_TYPE value. For example, a code of 9 cast
        /// to that enumeration is Dictionary.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern int qpdf_oh_get_type_code(IntPtr qpdf, uint oh);

        /// <summary>
        /// The qpdf_oh_is_* tests each answer a single type question. qpdf_oh_get_type_code gives
        /// the full classification in one call.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.I1)]
        protected static extern bool qpdf_oh_is_null(IntPtr qpdf, uint oh);

        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.I1)]
        protected static extern bool qpdf_oh_is_array(IntPtr qpdf, uint oh);

        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.I1)]
        protected static extern bool qpdf_oh_is_dictionary(IntPtr qpdf, uint oh);

        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.I1)]
        protected static extern bool qpdf_oh_is_stream(IntPtr qpdf, uint oh);

        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.I1)]
        protected static extern bool qpdf_oh_is_string(IntPtr qpdf, uint oh);

        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.I1)]
        protected static extern bool qpdf_oh_is_integer(IntPtr qpdf, uint oh);

        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.I1)]
        protected static extern bool qpdf_oh_is_indirect(IntPtr qpdf, uint oh);

        /// <summary>
        /// The new_* imports create objects that belong to this qpdf handle and return their object
        /// handles. Those handles are only valid with the same qpdf handle.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern uint qpdf_oh_new_dictionary(IntPtr qpdf);

        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern uint qpdf_oh_new_array(IntPtr qpdf);

        /// <summary>
        /// The length is given separately from the array, so the bytes may contain zeros. Pass new
        /// UIntPtr((uint)bytes.Length) for the whole array.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern uint qpdf_oh_new_binary_string(
            IntPtr qpdf,
            byte[] str,
            UIntPtr length);

        /// <summary>
        /// Takes explicit-length bytes like qpdf_oh_new_binary_string, so the data is not cut at
        /// the first zero byte.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern uint qpdf_oh_new_binary_unicode_string(
            IntPtr qpdf,
            byte[] str,
            UIntPtr length);

        /// <summary>
        /// The text must be UTF-8 and must end in a zero byte, because no length is passed.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern uint qpdf_oh_new_unicode_string(
            IntPtr qpdf,
            byte[] utf8_null_terminated_str);

        /// <summary>
        /// The ANSI overload of string creation. The byte-array overload that follows needs its own
        /// zero terminator.
        /// </summary>
        [DllImport(
            QPDF_DLL_FILENAME,
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl)]
        protected static extern uint qpdf_oh_new_string(
            IntPtr qpdf,
            [MarshalAs(UnmanagedType.LPStr)] string str);

        [DllImport(
            QPDF_DLL_FILENAME,
            CallingConvention = CallingConvention.Cdecl)]
        protected static extern uint qpdf_oh_new_string(
            IntPtr qpdf,
            byte[] null_terminated_str);

        /// <summary>
        /// Creates a name object from ANSI text.
        /// </summary>
        [DllImport(
            QPDF_DLL_FILENAME,
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl)]
        protected static extern uint qpdf_oh_new_name(
            IntPtr qpdf,
            [MarshalAs(UnmanagedType.LPStr)] string name);

        /// <summary>
        /// The value is a 64-bit signed integer, so any C# long can be stored without truncation.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern uint qpdf_oh_new_integer(IntPtr qpdf, long value);

        /// <summary>
        /// The number is given as text. Format it with CultureInfo.InvariantCulture so that 1.5
        /// becomes "1.5" and not "1,5" under locales that use a decimal comma.
        /// </summary>
        [DllImport(
            QPDF_DLL_FILENAME,
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl)]
        protected static extern uint qpdf_oh_new_real_from_string(
            IntPtr qpdf,
            [MarshalAs(UnmanagedType.LPStr)] string value);

        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern uint qpdf_oh_new_null(IntPtr qpdf);

        /// <summary>
        /// Frees one object handle. After this, the uint value must no longer be passed to any
        /// call.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_oh_release(IntPtr qpdf, uint oh);

        /// <summary>
        /// Frees every object handle made with this qpdf handle at once, so any handle stored
        /// earlier becomes unusable.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_oh_release_all(IntPtr qpdf);

        /// <summary>
        /// The bool result says whether a value was produced. Read the out pointer and length only
        /// when it is true. Copy length bytes with Marshal.Copy, because the data may contain
        /// zeros.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.I1)]
        protected static extern bool qpdf_oh_get_value_as_string(
            IntPtr qpdf,
            uint oh,
            out IntPtr value,
            out UIntPtr length);

        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.I1)]
        protected static extern bool qpdf_oh_get_value_as_name(
            IntPtr qpdf,
            uint oh,
            out IntPtr value,
            out UIntPtr length);

        /// <summary>
        /// Works for both Integer and Real objects and returns the value as a double through the
        /// out parameter.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.I1)]
        protected static extern bool qpdf_oh_get_value_as_number(
            IntPtr qpdf,
            uint oh,
            out double value);

        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.I1)]
        protected static extern bool qpdf_oh_get_value_as_bool(
            IntPtr qpdf,
            uint oh,
            out bool value);

        /// <summary>
        /// Returns the value as UTF-8 bytes plus a length. Decode them with Encoding.UTF8 after
        /// copying exactly length bytes.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.I1)]
        protected static extern bool qpdf_oh_get_value_as_utf8(
            IntPtr qpdf,
            uint oh,
            out IntPtr value,
            out UIntPtr length);

        /// <summary>
        /// Returns a bare pointer with no length, unlike qpdf_oh_get_value_as_string, which also
        /// returns the length.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern IntPtr qpdf_oh_get_string_value(
            IntPtr qpdf,
            uint oh);

        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern double qpdf_oh_get_numeric_value(
            IntPtr qpdf,
            uint oh);

        /// <summary>
        /// Returns the value as a 32-bit int. Use qpdf_oh_get_value_as_number when the value may
        /// need the 64-bit range of qpdf_oh_new_integer.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern int qpdf_oh_get_int_value_as_int(
            IntPtr qpdf,
            uint oh);

        /// <summary>
        /// Creates an empty stream object. Fill it with qpdf_oh_replace_stream_data, and reach its
        /// dictionary through qpdf_oh_get_dict.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern uint qpdf_oh_new_stream(IntPtr qpdf);

        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern uint qpdf_oh_get_dict(
            IntPtr qpdf,
            uint oh);

        /// <summary>
        /// filter and decode_parms are object handles, for example a name and a dictionary made
        /// with qpdf_oh_new_name and qpdf_oh_new_dictionary. len gives the number of bytes in buf.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_oh_replace_stream_data(
            IntPtr qpdf,
            uint stream_oh,
            byte[] buf,
            UIntPtr len,
            uint filter,
            uint decode_parms);

        /// <summary>
        /// Gets decoded stream data.
        /// The stream is the oh parameter and the decodeLevel parameter determines
        /// what kind of filters are applied.It must be one of the values of the
        /// qpdf_stream_decode_level_e enumeration.In all cases, particular filters
        /// are applied only if supported by the underlying QPDF library.
        ///
        /// If the filtered parameter is true, indicating that not all filters
        /// could be applied, decoding is best-effort.Decoding stops at the first
        /// filter that cannot be applied.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern
            Int32 qpdf_oh_get_stream_data(IntPtr qpdf,
                                          uint oh,
                                          Int32 decode_level,
                                          out Int32 filtered,
                                          out IntPtr bufp,
                                          out UIntPtr len);

        /// <summary>
        /// Returns the page's content data through a native pointer and a length, in the same shape
        /// as qpdf_oh_get_stream_data.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern
            Int32 qpdf_oh_get_page_content_data(IntPtr qpdf,
                                                 UInt32 page_oh,
                                                 out IntPtr bufp,
                                                 out UIntPtr len);

        /// <summary>
        /// Takes the pointer variable by reference, so the native side sees the caller's own
        /// variable and can update it. Copy the bytes out before freeing.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_oh_free_buffer(ref IntPtr bufp);

        /// <summary>
        /// This function returns an object handle for an existing object, given its
        /// object ID and generation. Usually, existing objects are required to be
        /// indirect objects, but direct objects may be specified. The object id
        /// must not be 0 (which is always an error).
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern uint qpdf_get_object_by_id(
            IntPtr qpdf,
            Int32 objid,
            Int32 generation);

        /// <summary>
        /// This function returns the object number of an indirect object. The object
        /// ID is that for the highest generation of the object number in the
        /// file. For a direct object, it returns 0.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern Int32 qpdf_oh_get_object_id(
            IntPtr qpdf,
            uint oh);

        /// <summary>
        /// This function returns the objectgeneration of an indirect object. The
        /// object ID is that for the highest generation of the object number in the
        /// file. For a direct object, it returns 0.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern Int32 qpdf_oh_get_generation(
            IntPtr qpdf,
            uint oh);

        /// <summary>
        /// This bool parameter has no MarshalAs attribute, so it uses the marshaller's default bool
        /// form.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_set_suppress_warnings(
            IntPtr qpdf,
            bool value);

        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern void qpdf_silence_errors(IntPtr qpdf);

        /// <summary>
        /// Reports whether an error is pending on this handle. It is meant to be checked after
        /// calls whose int results show a failure.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        [return: MarshalAsAttribute(UnmanagedType.I1)]
        protected static extern bool qpdf_has_error(IntPtr qpdf);

        /// <summary>
        /// The error is returned as a plain int, and its meaning is not defined here.
        /// </summary>
        [DllImport(QPDF_DLL_FILENAME, CallingConvention = CallingConvention.Cdecl)]
        protected static extern int qpdf_get_error(IntPtr qpdf);

        #endregion

        #region Methods

        /// <summary>
        /// A key counts as custom when it is not one of the nine standard Info entries. "Title"
        /// gives false, while "Company" and "title" give true. A null key throws
        /// ArgumentNullException from ContainsKey.
        /// </summary>
        protected bool IsCustomProperty(string key)
        {
            return !mDocumentPropertyNameInfo.ContainsKey(key);
        }

        #endregion

        #region Enumerations

        /// <summary>
        /// The numeric values are what the native int flags expect. Cast to int when passing them.
        /// </summary>
        protected enum QPDF_BOOL { FALSE = 0, TRUE = 1 };

        /// <summary>
        /// The numbers must stay the same as the codes returned by qpdf_oh_get_type_code, because a
        /// cast maps each code straight to a member. Renumbering would misclassify objects.
        /// </summary>
        protected enum QPDF_OBJECT_TYPE
        {
            Uninitialized = 0,
            Reserved = 1,
            Null = 2,
            Boolean = 3,
            Integer = 4,
            Real = 5,
            String = 6,
            Name = 7,
            Array = 8,
            Dictionary = 9,
            Stream = 10,
            Operator = 11,
            InlineImage = 12,
            Unresolved = 13,
            Destroyed = 14,
            Reference = 15,
        }

        /// <summary>
        /// Passed as the decode_level argument of qpdf_oh_get_stream_data, cast to Int32. The
        /// values rise from None at 0 to All at 3 and must match the native codes.
        /// </summary>
        protected enum QPDF_STREAM_DECODE_LEVEL
        {
            None = 0,
            Generalized = 1,
            Specialized = 2,
            All = 3
        }

        #endregion
    }
}
