/*
 * shell32 and kernel32 P/Invoke declarations for subclasses: SHFileOperation with its struct,
 * operation code and flags; SHGetFileInfo with its struct and query flags; and GetDiskFreeSpaceEx.
 * The structs use sequential Unicode layout, so the field order and types must match the native
 * definitions for marshalling to work.
 */
using System;
using System.Runtime.InteropServices;

namespace Library
{
    /// <summary>
    /// Windows API (shell32/kernel32) を使うクラスの基底クラス
    /// </summary>
    public class Base
    {
        /// <summary>
        /// Values are the shell's FOF_ bits and can be combined; FOF_SILENT, FOF_NOCONFIRMATION and
        /// FOF_NOERRORUI together suppress UI.
        /// </summary>
        [Flags]
        public enum FOFlags : ushort
        {
            FOF_SILENT = 0x0004,
            FOF_NOCONFIRMATION = 0x0010,
            FOF_ALLOWUNDO = 0x0040,
            FOF_FILESONLY = 0x0080,
            FOF_NOCONFIRMMKDIR = 0x0200,
            FOF_NOERRORUI = 0x0400,
        }

        public enum FOFunc : uint
        {
            FO_DELETE = 0x0003,
        }

        /// <summary>
        /// SHFileOperation reads pFrom and pTo as lists ending in a double null, so callers must
        /// append an extra "\0" to each path list.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        public struct SHFILEOPSTRUCT
        {
            public IntPtr hwnd;
            public FOFunc wFunc;
            [MarshalAs(UnmanagedType.LPWStr)]
            public string pFrom;
            [MarshalAs(UnmanagedType.LPWStr)]
            public string pTo;
            public FOFlags fFlags;
            [MarshalAs(UnmanagedType.Bool)]
            public bool fAnyOperationsAborted;
            public IntPtr hNameMappings;
            [MarshalAs(UnmanagedType.LPWStr)]
            public string lpszProgressTitle;
        }

        [Flags]
        public enum SHGFI : uint
        {
            SHGFI_DISPLAYNAME = 0x000000200,
            SHGFI_TYPENAME = 0x000000400,
        }

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        public struct SHFILEINFO
        {
            public IntPtr hIcon;
            public int iIcon;
            public uint dwAttributes;
            /// <summary>
            /// The fixed sizes are the native buffer lengths, 260 and 80 characters. Longer strings
            /// are truncated when marshalled.
            /// </summary>
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 260)]
            public string szDisplayName;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 80)]
            public string szTypeName;
        }

        [DllImport("shell32.dll", CharSet = CharSet.Unicode)]
        public static extern int SHFileOperation(ref SHFILEOPSTRUCT lpFileOp);

        /// <summary>
        /// cbFileInfo must be Marshal.SizeOf of SHFILEINFO, and uFlags chooses which of its fields
        /// are filled.
        /// </summary>
        [DllImport("shell32.dll", CharSet = CharSet.Unicode)]
        public static extern IntPtr SHGetFileInfo(string pszPath, uint dwFileAttributes, ref SHFILEINFO psfi, uint cbFileInfo, SHGFI uFlags);

        /// <summary>
        /// All three outputs are in bytes. A false return means failure, with the error code
        /// available through SetLastError.
        /// </summary>
        [DllImport("kernel32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        [return: MarshalAs(UnmanagedType.Bool)]
        public static extern bool GetDiskFreeSpaceEx(string lpDirectoryName, out ulong lpFreeBytesAvailable, out ulong lpTotalNumberOfBytes, out ulong lpTotalNumberOfFreeBytes);
    }
}
