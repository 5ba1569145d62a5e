/*
 * Turns a free-form page selection into distinct 0-based indexes, kept in the order first seen.
 * Parse handles "all" at once. Otherwise Split cuts the text into runs of digits, x and dash, and
 * each run becomes a step, a single page or a range. Number checks the digits and rejects zero,
 * while Push keeps only first occurrences through a shared set. For example, "1-3,5,2x" with 6
 * pages gives 0, 1, 2, 4: the step adds 0, 2, 4, all already present.
 */
using System;
using System.Collections.Generic;
using System.Globalization;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 「1-3,5,2x」のようなページの指定を読みます。
    /// </summary>
    public static class PdfPageSelection
    {
        /// <summary>
        /// ページの指定を、ページの番号（0 始まり）の並びにします（同じページは最初の 1 回だけ）。
        /// "all" はすべてのページ、「n」は n ページ目、「a-b」は範囲（片方を省くと端まで）、「nx」は 1 ページ目から n ページおきです。
        /// 数と「x」「-」のほかの文字は区切りです。
        /// </summary>
        public static IReadOnlyList<int> Parse(string text, int pageCount)
        {
            if (text == null) throw PdfException.Create(PdfErrorCode.InvalidArgument, "ページの指定が null です。");
            if (pageCount < 0) throw PdfException.Create(PdfErrorCode.InvalidArgument, "ページ数が負です。指定された値 [" + pageCount + "]");
            string trimmed = text.Trim();
            List<int> result = new List<int>();
            // "all" is matched after trimming, ignoring case. With pageCount 0 it returns an empty
            // list rather than an error.
            if (string.Equals(trimmed, "all", StringComparison.OrdinalIgnoreCase))
            {
                for (int i = 0; i < pageCount; i++) { result.Add(i); }
                return result;
            }
            HashSet<int> seen = new HashSet<int>();
            List<string> tokens = Split(trimmed);
            // Text with no digits, x or dash, such as "  ,  ", has no tokens and is reported as
            // empty.
            if (tokens.Count == 0) throw Bad(text, "空です");
            foreach (string token in tokens)
            {
                // Split never yields an empty token, so reading the last character is always
                // possible.
                char last = token[token.Length - 1];
                if (last == 'x' || last == 'X')
                {
                    // The step must be a positive number. For example, "3x" with 7 pages visits 0,
                    // 3, 6.
                    int step = Number(token.Substring(0, token.Length - 1), text, pageCount);
                    // A long counter keeps i += step from overflowing when the step is near
                    // int.MaxValue.
                    for (long i = 0; i < pageCount; i += step)
                    {
                        Push((int)i, result, seen);
                    }
                }
                else
                {
                    int dash = token.IndexOf('-');
                    if (dash < 0)
                    {
                        int number = Number(token, text, pageCount);
                        // A single number is 1-based. For example, "3" with 5 pages gives index 2,
                        // while "6" throws out of range.
                        if (number > pageCount) throw OutOfRange(text, pageCount);
                        Push(number - 1, result, seen);
                    }
                    else
                    {
                        string head = token.Substring(0, dash);
                        string tail = token.Substring(dash + 1);
                        // A lone "-" has no ends and is malformed. "-3" runs from 1 to 3, and "3-"
                        // runs from 3 to the last page.
                        if (head.Length == 0 && tail.Length == 0) throw Bad(text, "範囲の両端がありません");
                        int from = head.Length == 0 ? 1 : Number(head, text, pageCount);
                        int to;
                        if (tail.Length == 0)
                        {
                            // An open end needs at least one page. Otherwise "3-" would resolve to
                            // the end 0.
                            if (pageCount == 0) throw OutOfRange(text, pageCount);
                            to = pageCount;
                        }
                        else
                        {
                            to = Number(tail, text, pageCount);
                        }
                        // Reversed ends are accepted and still walked upward. For example, "5-2"
                        // gives indexes 1 to 4.
                        int low = Math.Min(from, to);
                        int high = Math.Max(from, to);
                        // Only the higher end needs the bound check, because Number already makes
                        // both ends at least 1.
                        if (high > pageCount) throw OutOfRange(text, pageCount);
                        for (int n = low; n <= high; n++)
                        {
                            Push(n - 1, result, seen);
                        }
                    }
                }
            }
            return result;
        }

        // 数と「x」「-」の続きを 1 つの項目として切り出す。
        private static List<string> Split(string text)
        {
            List<string> tokens = new List<string>();
            int start = -1;
            // The loop runs one past the end, so a token that reaches the end of the text is still
            // flushed.
            for (int i = 0; i <= text.Length; i++)
            {
                bool inToken = i < text.Length && IsToken(text[i]);
                if (inToken && start < 0)
                {
                    start = i;
                }
                else if (!inToken && start >= 0)
                {
                    tokens.Add(text.Substring(start, i - start));
                    start = -1;
                }
            }
            return tokens;
        }

        private static bool IsToken(char c)
        {
            return (c >= '0' && c <= '9') || c == 'x' || c == 'X' || c == '-';
        }

        private static int Number(string t, string text, int pageCount)
        {
            if (t.Length == 0) throw Bad(text, "数ではありません");
            foreach (char c in t)
            {
                // Only ASCII digits pass. A second dash or an x inside a range end, as in "1-2-3",
                // is rejected here as malformed.
                if (c < '0' || c > '9') throw Bad(text, "数ではありません");
            }
            int value;
            // With digits only and NumberStyles.None, TryParse fails only on overflow, which is
            // reported as out of range rather than malformed.
            if (!int.TryParse(t, NumberStyles.None, CultureInfo.InvariantCulture, out value)) throw OutOfRange(text, pageCount);
            if (value == 0) throw Bad(text, "ページ番号は 1 から");
            return value;
        }

        private static void Push(int index, List<int> result, HashSet<int> seen)
        {
            if (seen.Add(index)) result.Add(index);
        }

        private static PdfException Bad(string text, string why)
        {
            return PdfException.Create(PdfErrorCode.InvalidArgument, string.Format("ページの指定が正しくありません（{0}）。指定された値 [{1}]", why, text));
        }

        private static PdfException OutOfRange(string text, int pageCount)
        {
            return PdfException.Create(PdfErrorCode.IndexOutOfRange, string.Format("（ページは {0} 枚）指定された値 [{1}]", pageCount, text));
        }
    }
}
