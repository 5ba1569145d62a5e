/*
 * user32 window helpers. EnumWindows runs a callback for each top-level window.
 * GetWindowHandleList collects the handles whose window and owning process id pass a predicate.
 * The public filters build that predicate from a process id, or from a process name plus a title
 * substring. Other helpers read a window's title and class name, map it to its parent, and read
 * window data through an entry point chosen for 32- or 64-bit processes.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;

namespace Library.API
{
    /// <summary>
    /// ウィンドウ操作（Windows API）
    /// </summary>
    public static class Window
    {
        public enum GWL : int
        {
            STYLE = -16,
        }

        public enum WM : uint
        {
            CLOSE = 0x0010,
        }

        /// <summary>
        /// POPUPWINDOW combines POPUP, BORDER and SYSMENU, matching the Windows style of the same
        /// name.
        /// </summary>
        [Flags]
        public enum WS : uint
        {
            BORDER = 0x00800000,
            SYSMENU = 0x00080000,
            POPUP = 0x80000000,
            POPUPWINDOW = POPUP | BORDER | SYSMENU,
        }

        [Flags]
        public enum WS_EX : uint
        {
            DLGMODALFRAME = 0x00000001,
        }

        private delegate bool EnumWindowsProc(IntPtr hWnd, IntPtr lParam);

        [DllImport("user32.dll")]
        private static extern bool EnumWindows(EnumWindowsProc lpEnumFunc, IntPtr lParam);

        [DllImport("user32.dll")]
        private static extern uint GetWindowThreadProcessId(IntPtr hWnd, out uint lpdwProcessId);

        [DllImport("user32.dll")]
        private static extern IntPtr GetParent(IntPtr hWnd);

        [DllImport("user32.dll", CharSet = CharSet.Unicode, EntryPoint = "GetWindowTextLengthW")]
        private static extern int GetWindowTextLength(IntPtr hWnd);

        [DllImport("user32.dll", CharSet = CharSet.Unicode, EntryPoint = "GetWindowTextW")]
        private static extern int GetWindowText(IntPtr hWnd, StringBuilder lpString, int nMaxCount);

        [DllImport("user32.dll", CharSet = CharSet.Unicode, EntryPoint = "GetClassNameW")]
        private static extern int GetClassName(IntPtr hWnd, StringBuilder lpClassName, int nMaxCount);

        /// <summary>
        /// GetWindowLongPtrW is not exported by 32-bit user32, so both entry points are declared
        /// and GetWindowLongPtr picks one.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetWindowLongW")]
        private static extern int GetWindowLong32(IntPtr hWnd, GWL nIndex);

        [DllImport("user32.dll", EntryPoint = "GetWindowLongPtrW")]
        private static extern IntPtr GetWindowLongPtr64(IntPtr hWnd, GWL nIndex);

        [DllImport("user32.dll")]
        public static extern bool IsWindowVisible(IntPtr hWnd);

        [DllImport("user32.dll", CharSet = CharSet.Unicode, EntryPoint = "SendMessageW")]
        public static extern IntPtr SendMessage(IntPtr hWnd, WM msg, IntPtr wParam, IntPtr lParam);

        /// <summary>
        /// ウィンドウの情報を取得する（32 ビットでは GetWindowLong を使う）
        /// </summary>
        public static IntPtr GetWindowLongPtr(IntPtr hWnd, GWL nIndex)
        {
            // IntPtr.Size is 8 only in a 64-bit process. Otherwise the 32-bit result is widened
            // into an IntPtr.
            return IntPtr.Size == 8 ? GetWindowLongPtr64(hWnd, nIndex) : new IntPtr(GetWindowLong32(hWnd, nIndex));
        }

        /// <summary>
        /// ウィンドウのタイトル
        /// </summary>
        public static string GetWindowTitle(IntPtr hWnd)
        {
            // The extra 1 is room for the terminating null, since GetWindowText copies at most
            // nMaxCount-1 characters. A title that grows between the two calls is cut off.
            var title = new StringBuilder(GetWindowTextLength(hWnd) + 1);
            GetWindowText(hWnd, title, title.Capacity);
            return title.ToString();
        }

        /// <summary>
        /// ウィンドウのクラス名
        /// </summary>
        public static string GetWindowClass(IntPtr hWnd)
        {
            // The buffer holds 256 characters, so any class name beyond 255 characters is
            // truncated.
            var className = new StringBuilder(256);
            GetClassName(hWnd, className, className.Capacity);
            return className.ToString();
        }

        /// <summary>
        /// トップレベルウィンドウのうち、条件に合うものを列挙する
        /// </summary>
        private static IEnumerable<IntPtr> GetWindowHandleList(Func<IntPtr, uint, bool> match)
        {
            var windowHandles = new List<IntPtr>();
            // EnumWindows is synchronous, so the lambda and the list are only used during this
            // call. Returning true keeps the enumeration going over all top-level windows.
            EnumWindows((hWnd, lParam) =>
            {
                GetWindowThreadProcessId(hWnd, out uint processId);
                if (match(hWnd, processId))
                {
                    windowHandles.Add(hWnd);
                }
                return true;
            }, IntPtr.Zero);
            return windowHandles;
        }

        /// <summary>
        /// プロセス ID のプロセスが持つトップレベルウィンドウ
        /// </summary>
        public static IEnumerable<IntPtr> GetWindowHandleListFromPid(int processId)
        {
            return GetWindowHandleList((hWnd, windowProcessId) => windowProcessId == (uint)processId);
        }

        /// <summary>
        /// プロセス名のプロセスが持つトップレベルウィンドウのうち、タイトルに文字列を含むもの
        /// </summary>
        public static IEnumerable<IntPtr> GetWindowHandleListThatContainTitle(string processName, string title)
        {
            // Ids are gathered once up front, and each Process object is disposed. The callback
            // then only needs a set lookup per window.
            var processIds = new HashSet<uint>();
            foreach (var process in System.Diagnostics.Process.GetProcessesByName(processName))
            {
                using (process)
                {
                    processIds.Add((uint)process.Id);
                }
            }
            // The title match is ordinal and case-sensitive. An empty title matches every window
            // of those processes.
            return GetWindowHandleList((hWnd, windowProcessId) => processIds.Contains(windowProcessId) && 0 <= GetWindowTitle(hWnd).IndexOf(title, StringComparison.Ordinal));
        }

        /// <summary>
        /// 各ウィンドウの親ウィンドウ（同じ順）
        /// </summary>
        public static IEnumerable<IntPtr> GetParentWindowHandleListFromWindowHandleList(IEnumerable<IntPtr> windowHandles)
        {
            // ToList calls GetParent at once, giving one handle per input in the same order, or
            // IntPtr.Zero where none is returned.
            return windowHandles.Select(hWnd => GetParent(hWnd)).ToList();
        }
    }
}
