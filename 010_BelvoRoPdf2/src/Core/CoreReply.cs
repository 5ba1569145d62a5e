/*
 * Builds request lines and turns replies into results or exceptions for both kinds of core.
 * Request joins the id, the quoted command and a prepared argument fragment into one JSON object.
 * Result returns the "result" object when "ok" is true and otherwise throws what FromReply builds
 * from the "error" object.
 */
using System.Collections.Generic;

namespace BelvoRo.Pdf2.Core
{
    /// <summary>
    /// コアとやり取りする文字列と、応答の読み取りを決める場所。
    /// </summary>
    internal static class CoreReply
    {
        public static string Request(long id, string command, string arguments)
        {
            // arguments must be empty or begin with a comma, as JsonArgs produces. Request(5,
            // "open", ",\"file\":\"a.pdf\"") gives {"id":5,"cmd":"open","file":"a.pdf"}.
            string text = "{\"id\":" + id + ",\"cmd\":" + MiniJson.Quote(command);
            if (arguments != null)
            {
                text += arguments;
            }
            return text + "}";
        }

        /// <summary>
        /// 失敗なら例外にして投げる。成功なら <c>result</c> の中身を返す。
        /// </summary>
        public static Dictionary<string, object> Result(Dictionary<string, object> message)
        {
            object ok;
            // Only a boolean true counts as success; a missing, false or non-boolean ok is treated
            // as failure.
            if (message.TryGetValue("ok", out ok) && ok is bool && (bool)ok)
            {
                object result;
                message.TryGetValue("result", out result);
                // A missing or non-object result becomes an empty dictionary, so callers never get
                // null.
                return result as Dictionary<string, object> ?? new Dictionary<string, object>();
            }
            throw FromReply(message);
        }

        public static PdfException FromReply(Dictionary<string, object> message)
        {
            object error;
            message.TryGetValue("error", out error);

            var node = error as Dictionary<string, object>;
            // Code 901 and the default text are used when the reply has no error object or those
            // fields are missing.
            int code = 901;
            string text = "コアの応答に、失敗の中身がありません。";
            string targetFile = null;
            int? page = null;
            if (node != null)
            {
                object code_node;
                if (node.TryGetValue("code", out code_node) && code_node is long)
                {
                    // The code is cast to PdfErrorCode as it stands, whether or not the enum
                    // defines it.
                    code = (int)(long)code_node;
                }
                object text_node;
                if (node.TryGetValue("message", out text_node) && text_node is string)
                {
                    text = (string)text_node;
                }
                object file_node;
                if (node.TryGetValue("file", out file_node) && file_node is string)
                {
                    targetFile = (string)file_node;
                }
                object page_node;
                if (node.TryGetValue("page", out page_node) && page_node is long)
                {
                    page = (int)(long)page_node;
                }
            }
            return new PdfException((PdfErrorCode)code, text, null, targetFile, page, null);
        }
    }
}
