/*
 * An exception that carries a numeric error code plus an optional detail, file name and page
 * number. Create builds the message from an E-prefixed code label, a fixed text for some codes,
 * and the detail.
 */
using System;

namespace BelvoRo.Pdf2
{
    public class PdfException : Exception
    {
        private readonly PdfErrorCode mCode;
        private readonly string mFileName;
        private readonly int? mPageNumber;
        private readonly string mDetail;

        internal PdfException(PdfErrorCode code, string message, string detail = null,
                              string fileName = null, int? pageNumber = null, Exception innerException = null)
            : base(message, innerException)
        {
            mCode = code;
            mDetail = detail;
            mFileName = fileName;
            mPageNumber = pageNumber;
        }

        public PdfErrorCode Code
        {
            get { return mCode; }
        }

        public string FileName
        {
            get { return mFileName; }
        }

        public int? PageNumber
        {
            get { return mPageNumber; }
        }

        public string Detail
        {
            get { return mDetail; }
        }

        /// <summary>
        /// The message is label, text and detail, each separated by a space. A code with value 7
        /// and detail X gives E-7, its text, then X. A code without text leaves two spaces before
        /// the detail. Create never sets a page number.
        /// </summary>
        internal static PdfException Create(PdfErrorCode code, string detail = null, string fileName = null,
                                            Exception innerException = null)
        {
            var message = Label(code) + " " + Text(code);
            if (!string.IsNullOrEmpty(detail))
            {
                message += " " + detail;
            }

            return new PdfException(code, message, detail, fileName, null, innerException);
        }

        internal static string Label(PdfErrorCode code)
        {
            // The label is the enum's integer value, so renumbering a code changes the label
            // callers see.
            return "E-" + (int)code;
        }

        private static string Text(PdfErrorCode code)
        {
            switch (code)
            {
                case PdfErrorCode.InvalidArgument: return "引数が正しくありません。";
                case PdfErrorCode.Internal: return "内部エラーです。";
                case PdfErrorCode.CoreMismatch: return "コアの DLL・子プロセスの exe が見つからないか、版が合いません。";
                case PdfErrorCode.ModuleStalled: return "子プロセスが応答しないので、強制終了しました。その子で開いていた文書は、保存しないで閉じました。";
                case PdfErrorCode.ModuleCrashed: return "子プロセスが異常終了しました。その子で開いていた文書は、保存しないで閉じました。";
                case PdfErrorCode.ModuleStartFailed: return "子プロセスを起動できません。";
                default: return "";
            }
        }
    }
}
