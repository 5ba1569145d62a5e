// Stand-in for the Windows desktop calls that 007 makes and Mono answers only for its own windows: SendKeys.SendWait
// (SEND_KEYS), AppActivate (SET_FOREGROUND_WINDOW) and Process.MainWindowTitle (SearchProcess, GET_PROCESS_INFO),
// only those. It works on the X display named by DISPLAY through Debian's libxdo3 (xdotool's library: XTest key
// presses, window names, _NET_WM_PID, focus), libX11 (the list of top-level windows) and libXRes (the X-Resource
// extension: the process of a window without _NET_WM_PID).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;

namespace XDesktop
{
	/// <summary>SendKeys.SendWait: the SendKeys codes become X key presses into the focused window.</summary>
	public static class SendKeys
	{
		static readonly Dictionary<string, string> Names = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
		{
			["BACKSPACE"] = "BackSpace", ["BS"] = "BackSpace", ["BKSP"] = "BackSpace", ["BREAK"] = "Break",
			["CAPSLOCK"] = "Caps_Lock", ["DELETE"] = "Delete", ["DEL"] = "Delete", ["DOWN"] = "Down", ["END"] = "End",
			["ENTER"] = "Return", ["ESC"] = "Escape", ["HELP"] = "Help", ["HOME"] = "Home", ["INSERT"] = "Insert",
			["INS"] = "Insert", ["LEFT"] = "Left", ["NUMLOCK"] = "Num_Lock", ["PGDN"] = "Next", ["PGUP"] = "Prior",
			["PRTSC"] = "Print", ["RIGHT"] = "Right", ["SCROLLLOCK"] = "Scroll_Lock", ["TAB"] = "Tab", ["UP"] = "Up",
			["ADD"] = "KP_Add", ["SUBTRACT"] = "KP_Subtract", ["MULTIPLY"] = "KP_Multiply", ["DIVIDE"] = "KP_Divide",
		};

		public static void SendWait(string keys)
		{
			var strokes = new List<(string key, char text, string mods)>();
			Parse(keys, "", strokes);
			using (var x = new X())
			{
				var text = new StringBuilder();
				foreach (var (key, ch, mods) in strokes.Append((null, '\0', null)))
				{
					if (key == null && mods == "")
					{
						text.Append(ch);
						continue;
					}
					if (text.Length > 0)
						X.xdo_enter_text_window(x.Xdo, IntPtr.Zero, text.ToString(), 12000);
					text.Clear();
					if (mods != null)
						X.xdo_send_keysequence_window(x.Xdo, IntPtr.Zero, mods + (key ?? $"U{(int)ch:X4}"), 12000);
				}
			}
		}

		/// <summary>Windows' grammar: + ^ % (shift, ctrl, alt) before a key or a (group), ~ for ENTER,
		/// {name} or {name n} for a named key or a character n times.</summary>
		static void Parse(string keys, string held, List<(string, char, string)> strokes)
		{
			var mods = held;
			for (int i = 0; i < keys.Length; i++)
			{
				char c = keys[i];
				string name = null;
				int count = 1;
				switch (c)
				{
					case '+': mods += "shift+"; continue;
					case '^': mods += "ctrl+"; continue;
					case '%': mods += "alt+"; continue;
					case '(':
						int depth = 0, end = i;
						for (; end < keys.Length; end++)
							if (keys[end] == '(') depth++;
							else if (keys[end] == ')' && --depth == 0) break;
						if (end == keys.Length)
							throw new ArgumentException("SendKeys string '" + keys + "' is not valid.");
						Parse(keys.Substring(i + 1, end - i - 1), mods, strokes);
						i = end;
						mods = held;
						continue;
					case '~': name = "Return"; break;
					case '{':
						int close = keys.IndexOf('}', i + 2);
						if (close < 0)
							throw new ArgumentException("SendKeys string '" + keys + "' is not valid.");
						var body = keys.Substring(i + 1, close - i - 1);
						int space = body.LastIndexOf(' ');
						if (space > 0 && int.TryParse(body.Substring(space + 1), out count))
							body = body.Substring(0, space);
						else
							count = 1;
						i = close;
						if (body.Length == 1)
							c = body[0];
						else if (!Names.TryGetValue(body, out name))
						{
							if (body.Length > 1 && char.ToUpperInvariant(body[0]) == 'F' && int.TryParse(body.Substring(1), out int f) && f >= 1 && f <= 16)
								name = "F" + f;
							else
								throw new ArgumentException("Keyword '" + body + "' is not valid.");
						}
						break;
				}
				for (int n = 0; n < count; n++)
					strokes.Add((name, c, name == null && mods == "" ? "" : mods));
				mods = held;
			}
		}
	}

	/// <summary>AppActivate: the top-level window whose title is the text (else starts with it, else ends with
	/// it; letter case ignored) is raised and given the focus; none throws ArgumentException.</summary>
	public static class Interaction
	{
		public static void AppActivate(string title)
		{
			using (var x = X.OpenOrNull())
			{
				var windows = x == null ? new List<(IntPtr, string)>() : x.TopLevelWindows().Select(w => (w, x.Name(w))).Where(w => w.Item2 != null).ToList();
				var found = windows.Where(w => string.Equals(w.Item2, title, StringComparison.OrdinalIgnoreCase))
					.Concat(windows.Where(w => w.Item2.StartsWith(title, StringComparison.OrdinalIgnoreCase)))
					.Concat(windows.Where(w => w.Item2.EndsWith(title, StringComparison.OrdinalIgnoreCase)))
					.Select(w => w.Item1).FirstOrDefault();
				if (found == IntPtr.Zero)
					throw new ArgumentException("Process '" + title + "' was not found.");
				x.Activate(found);
			}
		}
	}

	/// <summary>Process.MainWindowTitle: the title of the process's first top-level window (by _NET_WM_PID, else by
	/// the X server's X-Resource extension, which knows the process of each local client), "" when it has none.</summary>
	public static class ProcessWindow
	{
		public static string MainWindowTitle(System.Diagnostics.Process process)
		{
			using (var x = X.OpenOrNull())
				return x?.TopLevelWindows().Where(w => x.Pid(w) == process.Id).Select(x.Name).FirstOrDefault(n => n != null) ?? "";
		}
	}

	/// <summary>The connection to the display, one for the process (libxdo keeps atoms in statics, which would go stale if
	/// the X server reset once its last client left), used by one caller at a time with X errors (a window that went
	/// away) ignored.</summary>
	internal sealed class X : IDisposable
	{
		const string LibXdo = "libxdo.so.3", X11 = "libX11.so.6", XRes = "libXRes.so.1";
		[DllImport(LibXdo)] static extern IntPtr xdo_new(string display);
		[DllImport(LibXdo)] internal static extern int xdo_enter_text_window(IntPtr xdo, IntPtr window, string text, uint delay);
		[DllImport(LibXdo)] internal static extern int xdo_send_keysequence_window(IntPtr xdo, IntPtr window, string keys, uint delay);
		[DllImport(LibXdo)] static extern int xdo_get_pid_window(IntPtr xdo, IntPtr window);
		[DllImport(LibXdo)] static extern int xdo_get_window_name(IntPtr xdo, IntPtr window, out IntPtr name, out int length, out int type);
		[DllImport(LibXdo)] static extern int xdo_get_window_property(IntPtr xdo, IntPtr window, string property, out IntPtr value, out long count, out IntPtr type, out int size);
		[DllImport(LibXdo)] static extern int xdo_activate_window(IntPtr xdo, IntPtr window);
		[DllImport(LibXdo)] static extern int xdo_raise_window(IntPtr xdo, IntPtr window);
		[DllImport(LibXdo)] static extern int xdo_focus_window(IntPtr xdo, IntPtr window);
		[DllImport(X11)] static extern IntPtr XDefaultRootWindow(IntPtr display);
		[DllImport(X11)] static extern int XQueryTree(IntPtr display, IntPtr window, out IntPtr root, out IntPtr parent, out IntPtr children, out uint count);
		[DllImport(X11)] static extern int XGetWindowAttributes(IntPtr display, IntPtr window, out WindowAttributes attributes);
		[DllImport(X11)] static extern IntPtr XInternAtom(IntPtr display, string name, bool onlyIfExists);
		[DllImport(X11)] static extern int XSync(IntPtr display, bool discard);
		[DllImport(X11)] static extern int XFree(IntPtr data);
		[DllImport(X11)] static extern IntPtr XSetErrorHandler(IntPtr handler);
		[DllImport(XRes)] static extern int XResQueryClientIds(IntPtr display, long count, ref ClientIdSpec specs, out long idCount, out IntPtr ids);
		[DllImport(XRes)] static extern int XResGetClientPid(IntPtr id);
		[DllImport(XRes)] static extern void XResClientIdsDestroy(long count, IntPtr ids);

		/// <summary>XResClientIdSpec; an XResClientIdValue is one followed by a long and a pointer.</summary>
		[StructLayout(LayoutKind.Sequential)]
		struct ClientIdSpec
		{
			public IntPtr client;
			public uint mask;
		}

		[StructLayout(LayoutKind.Sequential)]
		struct WindowAttributes
		{
			public int x, y, width, height, border_width, depth;
			public IntPtr visual, root;
			public int @class, bit_gravity, win_gravity, backing_store;
			public IntPtr backing_planes, backing_pixel;
			public int save_under;
			public IntPtr colormap;
			public int map_installed, map_state;
			public IntPtr all_event_masks, your_event_mask, do_not_propagate_mask;
			public int override_redirect;
			public IntPtr screen;
		}

		delegate int ErrorHandler(IntPtr display, IntPtr error);
		static readonly ErrorHandler IgnoreErrors = (d, e) => 0;
		static readonly object Lock = new object();

		static IntPtr sXdo;
		internal readonly IntPtr Xdo;
		readonly IntPtr mDisplay, mPreviousHandler;

		internal X()
		{
			Monitor.Enter(Lock);
			if (sXdo == IntPtr.Zero && (string.IsNullOrEmpty(Environment.GetEnvironmentVariable("DISPLAY")) || (sXdo = xdo_new(null)) == IntPtr.Zero))
			{
				Monitor.Exit(Lock);
				throw new InvalidOperationException("X display '" + Environment.GetEnvironmentVariable("DISPLAY") + "' cannot be opened.");
			}
			Xdo = sXdo;
			// struct xdo starts with its Display *
			mDisplay = Marshal.ReadIntPtr(Xdo);
			mPreviousHandler = XSetErrorHandler(Marshal.GetFunctionPointerForDelegate(IgnoreErrors));
		}

		/// <summary>Without a display there are no windows.</summary>
		internal static X OpenOrNull()
		{
			try { return new X(); } catch (InvalidOperationException) { return null; }
		}

		public void Dispose()
		{
			XSync(mDisplay, false);
			XSetErrorHandler(mPreviousHandler);
			Monitor.Exit(Lock);
		}

		/// <summary>The window manager's client list, else (no window manager) the mapped children of the root.</summary>
		internal List<IntPtr> TopLevelWindows()
		{
			var root = XDefaultRootWindow(mDisplay);
			var clients = Property(root, "_NET_CLIENT_LIST");
			if (clients != null)
				return clients;
			var windows = new List<IntPtr>();
			if (XQueryTree(mDisplay, root, out _, out _, out var children, out var count) == 0)
				return windows;
			for (int i = 0; i < count; i++)
			{
				var w = Marshal.ReadIntPtr(children, i * IntPtr.Size);
				if (XGetWindowAttributes(mDisplay, w, out var a) != 0 && a.map_state == 2 /* IsViewable */)
					windows.Add(w);
			}
			if (children != IntPtr.Zero)
				XFree(children);
			return windows;
		}

		/// <summary>_NET_WM_NAME (UTF-8), else WM_NAME; null when the window has neither.</summary>
		internal string Name(IntPtr window)
		{
			if (xdo_get_window_name(Xdo, window, out var name, out var length, out var type) != 0 || name == IntPtr.Zero)
				return null;
			var bytes = new byte[length];
			Marshal.Copy(name, bytes, 0, length);
			XFree(name);
			return (type == 31 /* STRING */ ? Encoding.GetEncoding("iso-8859-1") : Encoding.UTF8).GetString(bytes);
		}

		/// <summary>_NET_WM_PID, else (many X programs never set it) the process of the client that made the window, from
		/// the X-Resource extension.</summary>
		internal int Pid(IntPtr window)
		{
			int pid = xdo_get_pid_window(Xdo, window);
			if (pid != 0)
				return pid;
			var spec = new ClientIdSpec { client = window, mask = 2 /* XRES_CLIENT_ID_PID_MASK */ };
			XResQueryClientIds(mDisplay, 1, ref spec, out var count, out var ids);
			for (int i = 0; i < count && pid <= 0; i++)
				pid = XResGetClientPid(ids + i * 4 * IntPtr.Size /* sizeof(XResClientIdValue) */);
			XResClientIdsDestroy(count, ids);
			return pid;
		}

		/// <summary>Through the window manager where it offers _NET_ACTIVE_WINDOW, else raise and focus.</summary>
		internal void Activate(IntPtr window)
		{
			var active = XInternAtom(mDisplay, "_NET_ACTIVE_WINDOW", false);
			if (Property(XDefaultRootWindow(mDisplay), "_NET_SUPPORTED")?.Contains(active) == true)
				xdo_activate_window(Xdo, window);
			else
			{
				xdo_raise_window(Xdo, window);
				xdo_focus_window(Xdo, window);
			}
		}

		List<IntPtr> Property(IntPtr window, string name)
		{
			if (xdo_get_window_property(Xdo, window, name, out var value, out var count, out _, out _) != 0 || value == IntPtr.Zero)
				return null;
			var list = Enumerable.Range(0, (int)count).Select(i => Marshal.ReadIntPtr(value, i * IntPtr.Size)).ToList();
			XFree(value);
			return list;
		}
	}
}
