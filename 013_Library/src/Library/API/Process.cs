/*
 * Windows process helpers. These are kernel32 declarations for opening a process, reading its
 * image name and closing its handle, plus two managed helpers. StartWithoutInheritingHandles
 * launches a program directly through ProcessStartInfo. ParentProcessName finds the parent's id
 * with a WMI query on Win32_Process, then looks that id up with GetProcessById.
 */
using System;
using System.Management;
using System.Runtime.InteropServices;
using System.Text;

namespace Library.API
{
    /// <summary>
    /// プロセス操作（Windows API）
    /// </summary>
    public static class Process
    {
        /// <summary>
        /// Values are the Windows access-right bits and can be OR'ed when passed to OpenProcess.
        /// </summary>
        [Flags]
        public enum PROCESS_ACCESS_RIGHTS : uint
        {
            VM_READ = 0x0010,
            QUERY_LIMITED_INFORMATION = 0x1000,
        }

        [DllImport("kernel32.dll", SetLastError = true)]
        public static extern IntPtr OpenProcess(PROCESS_ACCESS_RIGHTS dwDesiredAccess, bool bInheritHandle, uint dwProcessId);

        /// <summary>
        /// lpdwSize is in/out: on input the buffer capacity in characters, on return the number of
        /// characters written.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError = true, CharSet = CharSet.Unicode, EntryPoint = "QueryFullProcessImageNameW")]
        public static extern bool QueryFullProcessImageName(IntPtr hProcess, uint dwFlags, StringBuilder lpExeName, ref int lpdwSize);

        [DllImport("kernel32.dll", SetLastError = true)]
        public static extern bool CloseHandle(IntPtr hObject);

        /// <summary>
        /// 標準入出力などのハンドルを引き継がずにプロセスを起動する（シェルを介さず、新しいウィンドウを作らない）
        /// </summary>
        public static System.Diagnostics.Process StartWithoutInheritingHandles(string fileName, string arguments)
        {
            // UseShellExecute = false starts the file itself rather than through the shell.
            var startInfo = new System.Diagnostics.ProcessStartInfo(fileName, arguments)
            {
                UseShellExecute = false,
                CreateNoWindow = true,
            };
            return System.Diagnostics.Process.Start(startInfo);
        }

        /// <summary>
        /// 親プロセスの名前（取得できない場合は空文字列）
        /// </summary>
        public static string ParentProcessName(int processId)
        {
            // Any failure becomes "". This covers no WMI match (ParentProcessId throws), a parent
            // that has exited (GetProcessById throws) and WMI errors.
            try
            {
                return System.Diagnostics.Process.GetProcessById(ParentProcessId(processId)).ProcessName;
            }
            catch
            {
                return "";
            }
        }

        private static int ParentProcessId(int processId)
        {
            // Returns the first match. Reaching the throw means the query found no process with
            // that id.
            using (var searcher = new ManagementObjectSearcher($"SELECT ParentProcessId FROM Win32_Process WHERE ProcessId = {processId}"))
            {
                foreach (ManagementObject process in searcher.Get())
                {
                    return Convert.ToInt32(process["ParentProcessId"]);
                }
            }
            throw new ArgumentException("プロセスが存在しません。 " + processId);
        }
    }
}
