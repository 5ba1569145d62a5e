/*
 * An immutable summary of a document's file-level facts, read from the reply dictionary the
 * document is built from. PdfDocument makes its single instance in its constructor and never
 * replaces it, so saves do not refresh these values.
 */
using System.Collections.Generic;
using Json = BelvoRo.Pdf2.Core.Json;

namespace BelvoRo.Pdf2
{
    public sealed class PdfDocumentInfo
    {
        internal PdfDocumentInfo(Dictionary<string, object> info)
        {
            Version = Json.String(info, "version") ?? "";
            FileSize = Json.Long(info, "file_size");
            // Any xref text other than stream, hybrid or rebuilt, including a missing one, counts
            // as Table.
            switch (Json.String(info, "xref"))
            {
                case "stream": XrefForm = PdfXrefForm.Stream; break;
                case "hybrid": XrefForm = PdfXrefForm.Hybrid; break;
                case "rebuilt": XrefForm = PdfXrefForm.Rebuilt; break;
                default: XrefForm = PdfXrefForm.Table; break;
            }

            // Counts arrive as long and are cast to int.
            IncrementalUpdates = (int)Json.Long(info, "incremental_updates");
            IsLinearized = Json.Bool(info, "linearized");
            IsEncrypted = Json.Bool(info, "encrypted");
            IsSigned = Json.Bool(info, "signed");
            HasForm = Json.Bool(info, "form");
            HasXmp = Json.Bool(info, "xmp");
            PdfA = Json.String(info, "pdfa");
            PageCount = (int)Json.Long(info, "page_count");
        }

        public string Version { get; }

        public long FileSize { get; }

        public PdfXrefForm XrefForm { get; }

        public int IncrementalUpdates { get; }

        public bool IsLinearized { get; }

        public bool IsEncrypted { get; }

        public bool IsSigned { get; }

        public bool HasForm { get; }

        public bool HasXmp { get; }

        public string PdfA { get; }

        public int PageCount { get; }
    }
}
