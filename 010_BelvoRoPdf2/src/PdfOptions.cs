/*
 * Settings for a session: font and temporary folders, where the core module lives, how the core is
 * hosted, logging, and default font and author.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace BelvoRo.Pdf2
{
    public sealed class PdfOptions
    {
        public IList<string> FontFolders { get; set; } = new List<string>();

        public PdfHosting Hosting { get; set; }

        public string TempFolder { get; set; }

        public string ModuleFolder { get; set; }

        public Action<string> Log { get; set; }

        public string DefaultFontName { get; set; }

        public string DefaultAuthor { get; set; }

        public int ModuleStallSeconds { get; set; } = 30;

        internal string ModuleArguments { get; set; }

        internal PdfOptions Clone()
        {
            // MemberwiseClone copies references, so the font list is replaced with a fresh copy,
            // or with an empty list when it is null. Later edits to the caller's list do not reach
            // the copy.
            var copy = (PdfOptions)MemberwiseClone();
            copy.FontFolders = FontFolders == null ? new List<string>() : new List<string>(FontFolders);
            // The in-process core loads its DLL through kernel32, which only Windows has; elsewhere
            // the child process is the core.
            if (copy.Hosting == PdfHosting.InProcess && Environment.OSVersion.Platform != PlatformID.Win32NT)
            {
                copy.Hosting = PdfHosting.ChildProcess;
            }
            return copy;
        }

        internal string ResolveModuleFolder()
        {
            // An explicit ModuleFolder wins. Otherwise this library's assembly folder is used, and
            // the application's base directory when the assembly has no file location.
            if (!string.IsNullOrEmpty(ModuleFolder))
            {
                return ModuleFolder;
            }

            var location = typeof(PdfOptions).Assembly.Location;
            var directory = string.IsNullOrEmpty(location) ? null : Path.GetDirectoryName(location);
            return !string.IsNullOrEmpty(directory) ? directory : AppContext.BaseDirectory;
        }

        internal void WriteLog(string text)
        {
            // The callback is read once into a local, so a concurrent reset to null between the
            // check and the call does no harm. Exceptions it throws are swallowed, so a failing
            // log callback never breaks the caller.
            var callback = Log;
            if (callback == null)
            {
                return;
            }

            try
            {
                callback(text);
            }
            catch
            {
            }
        }
    }
}
