/*
 * Writes JSON strings and parses one JSON text into plain .NET objects, reading it by recursive
 * descent over a shared index. Parse calls ReadValue, which skips whitespace and picks the object,
 * array, string, literal or number reader by the first character. Each reader moves the ref index
 * past what it consumed. Malformed input ends in a FormatException whose message gives a 1-based
 * character position. The assembly attribute opens the internals to the CSharp.Tests assembly.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("CSharp.Tests")]

namespace BelvoRo.Pdf2.Core
{
    /// <summary>
    /// コアとの間の 1 行の JSON を書く・読むための最小限の道具。
    /// 読むと、オブジェクトは Dictionary&lt;string, object&gt;、配列は List&lt;object&gt;、
    /// 小数点も指数もない整数は long、ほかの数は double、ほかは string・bool・null になる。
    /// </summary>
    internal static class MiniJson
    {
        /// <summary>JSON の文字列にする。null は null と書く。</summary>
        public static string Quote(string value)
        {
            if (value == null)
            {
                return "null";
            }
            var text = new StringBuilder(value.Length + 2).Append('"');
            foreach (char c in value)
            {
                switch (c)
                {
                    case '"': text.Append("\\\""); break;
                    case '\\': text.Append("\\\\"); break;
                    case '\n': text.Append("\\n"); break;
                    case '\r': text.Append("\\r"); break;
                    case '\t': text.Append("\\t"); break;
                    case '\b': text.Append("\\b"); break;
                    case '\f': text.Append("\\f"); break;
                    default:
                        if (c < 0x20)
                        {
                            text.Append("\\u").Append(((int)c).ToString("x4", CultureInfo.InvariantCulture));
                        }
                        else
                        {
                            text.Append(c);
                        }
                        break;
                }
            }
            return text.Append('"').ToString();
        }

        /// <summary>読む。JSON でなければ <see cref="FormatException"/>。</summary>
        public static object Parse(string json)
        {
            if (json == null)
            {
                throw new FormatException("JSON がありません。");
            }
            int at = 0;
            object value = ReadValue(json, ref at);
            SkipSpace(json, ref at);
            // Only whitespace may follow the value. Example: "1 2" reads 1 and then fails at the
            // 2, reported as character 3.
            if (at != json.Length)
            {
                throw Bad(json, at);
            }
            return value;
        }

        private static object ReadValue(string s, ref int at)
        {
            SkipSpace(s, ref at);
            if (at >= s.Length)
            {
                throw Bad(s, at);
            }
            char c = s[at];
            if (c == '{')
            {
                var node = new Dictionary<string, object>();
                at++;
                SkipSpace(s, ref at);
                // An empty object returns at once. Otherwise every member needs a quoted name, so
                // a trailing comma, as in {"a":1,}, fails at the closing brace.
                if (at < s.Length && s[at] == '}') { at++; return node; }
                while (true)
                {
                    SkipSpace(s, ref at);
                    if (at >= s.Length || s[at] != '"') { throw Bad(s, at); }
                    string name = ReadString(s, ref at);
                    SkipSpace(s, ref at);
                    Expect(s, ref at, ':');
                    // A repeated name keeps the last value.
                    node[name] = ReadValue(s, ref at);
                    SkipSpace(s, ref at);
                    if (at < s.Length && s[at] == ',') { at++; continue; }
                    Expect(s, ref at, '}');
                    return node;
                }
            }
            if (c == '[')
            {
                var list = new List<object>();
                at++;
                SkipSpace(s, ref at);
                // An empty array returns at once. A trailing comma, as in [1,], hands the ] to
                // ReadNumber, which fails on the empty text.
                if (at < s.Length && s[at] == ']') { at++; return list; }
                while (true)
                {
                    list.Add(ReadValue(s, ref at));
                    SkipSpace(s, ref at);
                    if (at < s.Length && s[at] == ',') { at++; continue; }
                    Expect(s, ref at, ']');
                    return list;
                }
            }
            if (c == '"') { return ReadString(s, ref at); }
            // Word checks only a prefix, so "trueX" yields true here, and the stray X then fails
            // at the caller's next check.
            if (Word(s, ref at, "true")) { return true; }
            if (Word(s, ref at, "false")) { return false; }
            if (Word(s, ref at, "null")) { return null; }
            return ReadNumber(s, ref at);
        }

        private static string ReadString(string s, ref int at)
        {
            var text = new StringBuilder();
            // Steps over the opening quote, which the caller has already checked.
            at++;
            while (at < s.Length)
            {
                char c = s[at++];
                if (c == '"') { return text.ToString(); }
                if (c != '\\') { text.Append(c); continue; }
                // A backslash as the last character leaves the loop and is reported as an unclosed
                // string.
                if (at >= s.Length) { break; }
                char e = s[at++];
                switch (e)
                {
                    case '"': case '\\': case '/': text.Append(e); break;
                    case 'n': text.Append('\n'); break;
                    case 'r': text.Append('\r'); break;
                    case 't': text.Append('\t'); break;
                    case 'b': text.Append('\b'); break;
                    case 'f': text.Append('\f'); break;
                    case 'u':
                        int code;
                        if (at + 4 > s.Length || !int.TryParse(s.Substring(at, 4), NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture, out code))
                        {
                            throw Bad(s, at);
                        }
                        // Surrogate pairs arrive as two \u escapes and are appended one half at a time.
                        text.Append((char)code);
                        at += 4;
                        break;
                    // Any other escape letter fails, reported at the letter's position.
                    default: throw Bad(s, at - 1);
                }
            }
            throw new FormatException("文字列が閉じていません。");
        }

        private static object ReadNumber(string s, ref int at)
        {
            int start = at;
            bool integral = true;
            // Takes the longest run of number characters without checking their order, then leaves
            // the decision to the parsers.
            while (at < s.Length && "+-0123456789.eE".IndexOf(s[at]) >= 0)
            {
                if (s[at] == '.' || s[at] == 'e' || s[at] == 'E') { integral = false; }
                at++;
            }
            string text = s.Substring(start, at - start);
            long whole;
            // An integer too large for long falls through to double; for example,
            // 9223372036854775808 becomes a double. Text such as "-", or an empty run, fails both
            // parsers and is reported at its start.
            if (integral && long.TryParse(text, NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, out whole))
            {
                return whole;
            }
            double number;
            if (text.Length > 0 && double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out number))
            {
                return number;
            }
            throw Bad(s, start);
        }

        private static bool Word(string s, ref int at, string word)
        {
            if (string.CompareOrdinal(s, at, word, 0, word.Length) != 0) { return false; }
            at += word.Length;
            return true;
        }

        private static void Expect(string s, ref int at, char c)
        {
            if (at >= s.Length || s[at] != c) { throw Bad(s, at); }
            at++;
        }

        private static void SkipSpace(string s, ref int at)
        {
            while (at < s.Length && (s[at] == ' ' || s[at] == '\t' || s[at] == '\r' || s[at] == '\n')) { at++; }
        }

        private static FormatException Bad(string s, int at)
        {
            // at counts from 0, but the message counts from 1.
            return new FormatException(string.Format("JSON を読めません（{0} 文字目）。", at + 1));
        }
    }
}
