/*
 * Holds one warning that a core reported while reading. Each warning has a code, a message and an
 * optional page number, and ToString gives the message. FromReply builds the list from the
 * "warnings" array in a reply's result.
 */
using System;
using System.Collections.Generic;
using BelvoRo.Pdf2.Core;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 読み込み時に見つかった、処理は続く警告 1 件。
    /// </summary>
    public sealed class PdfWarning
    {
        public PdfWarningCode Code { get; }

        public string Message { get; }

        public int? PageNumber { get; }

        internal PdfWarning(PdfWarningCode code, string message, int? pageNumber)
        {
            Code = code;
            Message = message;
            PageNumber = pageNumber;
        }

        public override string ToString() => Message;

        internal static List<PdfWarning> FromReply(Dictionary<string, object> result)
        {
            var warnings = new List<PdfWarning>();
            // Items that are not objects are skipped, so the list may be shorter than the array.
            foreach (object item in Json.List(result, "warnings"))
            {
                var row = item as Dictionary<string, object>;
                if (row == null)
                {
                    continue;
                }
                // A missing page gives a null PageNumber; when present, it is cast down to int.
                long? page = Json.LongOrNull(row, "page");
                // The code is cast to PdfWarningCode without checking that the enum defines it.
                warnings.Add(new PdfWarning(
                    (PdfWarningCode)Json.Long(row, "code"),
                    Json.String(row, "message"),
                    page == null ? (int?)null : (int)page.Value));
            }
            return warnings;
        }
    }
}
