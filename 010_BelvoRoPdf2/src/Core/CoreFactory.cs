/*
 * Builds the core that the options ask for: the DLL loaded into this process when Hosting is
 * InProcess, otherwise the child process. Null options are replaced with defaults. The core's
 * version string must exactly equal the assembly's Major.Minor.Build. A mismatch, or any failure
 * while asking for the version, disposes the core and rethrows.
 */
using System;

namespace BelvoRo.Pdf2.Core
{
    /// <summary>
    /// どのコアを使うかを決め、版を確かめて渡す。
    /// </summary>
    internal static class CoreFactory
    {
        /// <summary>
        /// 子プロセスにするか、この領域で動かすかは、<see cref="PdfOptions"/> だけで決まる。
        /// </summary>
        public static ICore Create(PdfOptions options)
        {
            if (options == null)
            {
                options = new PdfOptions();
            }

            ICore core = options.Hosting == PdfHosting.InProcess
                ? (ICore)InProcessCore.Load(options)
                : ChildProcessCore.Start(options);

            try
            {
                string actual = core.GetVersion();
                string expected = LibraryVersion;
                if (actual != expected)
                {
                    throw PdfException.Create(PdfErrorCode.CoreMismatch,
                        string.Format("コアの版 [{0}] と .NET ライブラリの版 [{1}] が違います。",
                            actual, expected));
                }
                return core;
            }
            catch
            {
                core.Dispose();
                throw;
            }
        }

        public static string LibraryVersion
        {
            get
            {
                Version version = typeof(CoreFactory).Assembly.GetName().Version;
                return string.Format("{0}.{1}.{2}", version.Major, version.Minor, version.Build);
            }
        }
    }
}
