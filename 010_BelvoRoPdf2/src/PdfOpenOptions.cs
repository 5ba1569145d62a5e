/*
 * Settings that Open passes to the session's open step. Each member starts at its type's default,
 * so there is no password.
 */
using System;
using System.Threading;

namespace BelvoRo.Pdf2
{
    public sealed class PdfOpenOptions
    {
        public string Password { get; set; }

        public int WaitMilliseconds { get; set; }

        public bool ReleaseFile { get; set; }

        public IProgress<PdfProgress> Progress { get; set; }

        public CancellationToken CancellationToken { get; set; }
    }
}
