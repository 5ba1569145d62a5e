/*
 * Runs shape checks on recognized form-field text and turns detected text boxes into one string in
 * reading order. Check normalizes the text and returns one Item (kind label and pass flag) for
 * each check that applies: era or Western year/month/day dates, slash dates, postal codes and
 * comma-grouped numbers. AnyBad and Accept read those lists to judge a retry's result against the
 * first pass. RetryPx and RetryScale hold the margin and scale pairs for those retries. OrderText
 * groups boxes into rows by vertical overlap and joins the texts. Nothing here holds mutable
 * state; all regexes are static and read-only.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace BelvoRo.Ocr
{
    /// <summary>
    /// 定型フォーム欄の認識結果に対する前提チェックと、relocate 再試行結果の採否判定、検出箱の読み順整列。
    /// </summary>
    internal static class FieldCheck
    {
        /// <summary>
        /// One check result: Kind is the label Check assigns ("日付", "日付/", "郵便番号", "3桁区切り") and Ok
        /// says whether the text passed that check.
        /// </summary>
        public struct Item
        {
            public string Kind;
            public bool Ok;

            public Item(string aKind, bool aOk)
            {
                Kind = aKind;
                Ok = aOk;
            }
        }

        /// <summary>relocate 再試行の (余白px, 倍率) 表。</summary>
        public static readonly int[] RetryPx = new int[] { 30, 60, 60 };
        /// <summary>
        /// Read in parallel with RetryPx by index, so the pairs are (30, 1.0), (60, 1.5) and (60,
        /// 1.0); the two arrays must stay the same length.
        /// </summary>
        public static readonly double[] RetryScale = new double[] { 1.0, 1.5, 1.0 };

        // 和暦の元号（令和/平成/昭和/R/H/S）。
        private const string Era = "(?:令和|平成|昭和|[RHS])";

        /// <summary>
        /// Group 1 is a four-digit Western year and group 2 an era year (digits or 元); groups 3 and
        /// 4 are month and day. The year itself is never range-checked.
        /// </summary>
        private static readonly Regex YMD = new Regex(@"(?:([0-9]{4})|" + Era + @"([0-9]{1,2}|元))年([0-9]{1,2})月([0-9]{1,2})日");
        private static readonly Regex YM = new Regex(@"(?:([0-9]{4})|" + Era + @"([0-9]{1,2}|元))年([0-9]{1,2})月");
        /// <summary>
        /// The lookbehind stops the month from being the tail of a longer digit run. For example,
        /// "123月4日" has no match and so fails.
        /// </summary>
        private static readonly Regex MD = new Regex(@"(?<![0-9])([0-9]{1,2})月([0-9]{1,2})日");
        /// <summary>
        /// Used to tell real date text from bare labels: a marker counts only when a digit or 元
        /// comes right before it.
        /// </summary>
        private static readonly Regex NumMark = new Regex(@"(?:[0-9]|元)[年月日]");
        private static readonly Regex MonthBetweenDigits = new Regex(@"[0-9]月[0-9]");
        private static readonly Regex SlashSpaces = new Regex(@"\s*/\s*");
        /// <summary>
        /// Also matches incomplete shapes such as "2024/1/" or "12//", so a broken slash date
        /// yields a failing item instead of being skipped.
        /// </summary>
        private static readonly Regex SlashCand = new Regex(@"[0-9]{1,4}/[0-9]{0,2}/[0-9]{0,2}|[0-9]{1,4}//");
        /// <summary>
        /// The year may be four digits, two digits or an era letter plus digits. The lookarounds
        /// reject matches inside longer digit or slash runs, so "123/1/2" passes SlashCand but
        /// fails here.
        /// </summary>
        private static readonly Regex SlashDate = new Regex(
            @"(?<![0-9/])([0-9]{4}|[0-9]{2}|" + Era + @"[0-9]{1,2})/([0-9]{1,2})/([0-9]{1,2})(?![0-9/])");
        private static readonly Regex Postal = new Regex(@"〒[0-9]{3}-[0-9]{4}(?![0-9])");
        private static readonly Regex CommaToken = new Regex(@"[0-9]+(?:,[0-9]+)+");
        /// <summary>
        /// A whole token is valid only when every group after the first has exactly three digits:
        /// "12,345,678" passes, while "1,2345" and "12,34" fail.
        /// </summary>
        private static readonly Regex Grouped = new Regex(@"^[0-9]{1,3}(?:,[0-9]{3})+$");

        /// <summary>
        /// 文字列中の日付（年月日表記・スラッシュ表記）、郵便番号、3桁区切りの数値について、
        /// 形式と月・日の範囲を検査する。数字を含まない文字列は空のリストを返す。
        /// </summary>
        public static List<Item> Check(string aText)
        {
            // With whitespace gone, OCR output such as "2024 年 1 月 5 日" still matches the marker
            // regexes.
            string lText = Norm(aText);
            List<Item> lItems = new List<Item>();
            bool lNum = false;
            // Text with no digit at all, including null or empty input, gets no checks and returns
            // an empty list.
            foreach (char lC in lText)
            {
                if (char.IsDigit(lC)) { lNum = true; break; }
            }
            if (!lNum) return lItems;

            {
                bool lY = lText.IndexOf('年') >= 0, lM = lText.IndexOf('月') >= 0, lD = lText.IndexOf('日') >= 0;
                int lK = (lY ? 1 : 0) + (lM ? 1 : 0) + (lD ? 1 : 0);
                // If two or more markers appear but no digit or 元 precedes any of them, the text
                // is treated as a label such as "年月日" and no date item is added.
                if (lK >= 2 && !NumMark.IsMatch(lText))
                {
                    lY = lM = lD = false;
                    lK = 0;
                }

                // Example: "令和5年13月1日" matches YMD, but Ok(13, 1) is false, so a failing 日付 item
                // is added. If all three markers are present but YMD does not match, the item also
                // fails.
                if (lK == 3)
                {
                    var lMt = YMD.Match(lText);
                    lItems.Add(new Item("日付", lMt.Success && Ok(int.Parse(lMt.Groups[3].Value), int.Parse(lMt.Groups[4].Value))));
                }
                else if (lY && lM && !lD)
                {
                    var lMt = YM.Match(lText);
                    // Only the month is range-checked here, 1 to 12.
                    lItems.Add(new Item("日付", lMt.Success && int.Parse(lMt.Groups[3].Value) >= 1 && int.Parse(lMt.Groups[3].Value) <= 12));
                }
                else if (lM && lD && !lY && MonthBetweenDigits.IsMatch(lText))
                {
                    var lMt = MD.Match(lText);
                    lItems.Add(new Item("日付", lMt.Success && Ok(int.Parse(lMt.Groups[1].Value), int.Parse(lMt.Groups[2].Value))));
                }
                else if (lY && lD && !lM)
                {
                    // A year and day with no month always fail.
                    lItems.Add(new Item("日付", false));
                }
            }

            // 「/」日付と 3桁区切りは、空白を詰めずに正規化した文字列で判定する。
            string lNormed = (aText ?? "").Normalize(NormalizationForm.FormKC);
            {
                // Joins split slashes, so "2024 / 1 / 5" becomes "2024/1/5". Other whitespace
                // stays, so separate numbers do not merge.
                string lCands = SlashSpaces.Replace(lNormed, "/");
                if (SlashCand.IsMatch(lCands))
                {
                    var lMt = SlashDate.Match(lCands);
                    lItems.Add(new Item("日付/", lMt.Success && Ok(int.Parse(lMt.Groups[2].Value), int.Parse(lMt.Groups[3].Value))));
                }
            }

            // The postal code is tested on the whitespace-free text, so "〒 123 - 4567" passes.
            // Text without 〒 gets no postal item.
            if (lText.IndexOf('〒') >= 0)
            {
                lItems.Add(new Item("郵便番号", Postal.IsMatch(lText)));
            }

            {
                // Uses the text with whitespace kept, so "1, 000" splits into separate tokens
                // instead of becoming "1,000".
                var lMatches = CommaToken.Matches(lNormed);
                if (lMatches.Count > 0)
                {
                    bool lOk = true;
                    foreach (Match lMt in lMatches)
                    {
                        if (!Grouped.IsMatch(lMt.Value)) { lOk = false; break; }
                    }
                    // A single item covers every comma token; one bad token fails all of them.
                    lItems.Add(new Item("3桁区切り", lOk));
                }
            }

            return lItems;
        }

        private static string Norm(string aText)
        {
            string lText = (aText ?? "").Normalize(NormalizationForm.FormKC);
            StringBuilder lSb = new StringBuilder(lText.Length);
            foreach (char lC in lText) if (!char.IsWhiteSpace(lC)) lSb.Append(lC);
            return lSb.ToString();
        }

        /// <summary>
        /// Only the general bounds are checked, so 2月31日 passes.
        /// </summary>
        private static bool Ok(int aMonth, int aDay)
        {
            return 1 <= aMonth && aMonth <= 12 && 1 <= aDay && aDay <= 31;
        }

        /// <summary>
        /// An empty list gives false.
        /// </summary>
        public static bool AnyBad(List<Item> aItems)
        {
            foreach (Item lI in aItems) if (!lI.Ok) return true;
            return false;
        }

        /// <summary>
        /// relocate 再試行結果を採用してよいか。
        /// 再試行側の前提チェックがすべて妥当で、かつ初回にあった前提チェックの種類を
        /// 再試行側がすべて含む場合だけ採用する。
        /// </summary>
        public static bool Accept(List<Item> aFirst, List<Item> aRetry)
        {
            // Collects the kinds present in the retry list. Any failing retry item rejects at
            // once.
            HashSet<string> lBad = new HashSet<string>();
            foreach (Item lI in aRetry)
            {
                if (!lI.Ok) return false;
                lBad.Add(lI.Kind);
            }
            // Every kind from the first pass must reappear. Example: first has 日付 and 郵便番号, retry
            // has only a passing 日付, so it is rejected. An empty retry is accepted only when the
            // first list is empty too.
            foreach (Item lI in aFirst)
            {
                if (!lBad.Contains(lI.Kind)) return false;
            }
            return true;
        }

        /// <summary>
        /// A row under construction: its vertical span, which grows as boxes join, and its box
        /// indexes in join order.
        /// </summary>
        private sealed class RowAcc
        {
            public double Top;
            public double Bottom;
            public List<int> Items;
        }

        /// <summary>
        /// 検出箱を縦中心→左端→元順で並べ、縦方向の重なりが低い方の箱高の 0.4 倍以上ある箱を同じ行にまとめる。
        /// 行は上端順、行内は左端順（同値は元順）で連結する。
        /// </summary>
        public static string OrderText(List<PaddleOcrEngine.Line> aLines, string aSep)
        {
            List<double[]> lBox = new List<double[]>();
            List<string> lTexts = new List<string>();
            foreach (PaddleOcrEngine.Line lLine in aLines)
            {
                // Reduces each quad to its axis-aligned bounds.
                double lL = double.MaxValue, lT = double.MaxValue, lR = double.MinValue, lB = double.MinValue;
                foreach (Pt lP in lLine.Quad)
                {
                    if (lP.X < lL) lL = lP.X;
                    if (lP.X > lR) lR = lP.X;
                    if (lP.Y < lT) lT = lP.Y;
                    if (lP.Y > lB) lB = lP.Y;
                }
                // Layout is [left, top, right, bottom, original index]. Texts share the same index
                // through lTexts.
                lBox.Add(new double[] { lL, lT, lR, lB, lTexts.Count });
                lTexts.Add(lLine.Text);
            }

            List<int> lOrder = new List<int>();
            for (int i = 0; i < lBox.Count; i++) lOrder.Add(i);
            // The final index tie-break makes the order deterministic, since List.Sort is not
            // stable.
            lOrder.Sort(delegate (int a, int b)
            {
                double lyA = (lBox[a][1] + lBox[a][3]) / 2.0, lyB = (lBox[b][1] + lBox[b][3]) / 2.0;
                int lC = lyA.CompareTo(lyB);
                if (lC == 0) lC = lBox[a][0].CompareTo(lBox[b][0]);
                if (lC == 0) lC = a.CompareTo(b);
                return lC;
            });

            List<RowAcc> lRows = new List<RowAcc>();
            foreach (int lIdx in lOrder)
            {
                double[] lB = lBox[lIdx];
                double lH = lB[3] - lB[1];
                RowAcc lHit = null;
                // A box joins the first row, in creation order, that overlaps it enough. Example:
                // a box 10..30 (height 20) against row 12..32 (height 20) overlaps by 18, which is
                // at least 8, so it joins and the row becomes 10..32.
                foreach (RowAcc lR in lRows)
                {
                    double lOv = Math.Min(lB[3], lR.Bottom) - Math.Max(lB[1], lR.Top);
                    if (lOv >= 0.4 * Math.Min(lH, lR.Bottom - lR.Top)) { lHit = lR; break; }
                }
                if (lHit != null)
                {
                    // Widening the row means later boxes are compared against the merged span, not
                    // the first box's span.
                    lHit.Top = Math.Min(lHit.Top, lB[1]);
                    lHit.Bottom = Math.Max(lHit.Bottom, lB[3]);
                    lHit.Items.Add(lIdx);
                }
                else
                {
                    lRows.Add(new RowAcc { Top = lB[1], Bottom = lB[3], Items = new List<int> { lIdx } });
                }
            }
            List<int> lRowOrder = new List<int>();
            for (int i = 0; i < lRows.Count; i++) lRowOrder.Add(i);
            lRowOrder.Sort(delegate (int a, int b)
            {
                int lC = lRows[a].Top.CompareTo(lRows[b].Top);
                if (lC == 0) lC = a.CompareTo(b);
                return lC;
            });

            List<string> lLines = new List<string>();
            foreach (int lRi in lRowOrder)
            {
                List<int> lRow = new List<int>(lRows[lRi].Items);
                // Records each box's join position so equal left edges keep that order.
                Dictionary<int, int> lPos = new Dictionary<int, int>();
                for (int i = 0; i < lRow.Count; i++) lPos[lRow[i]] = i;
                lRow.Sort(delegate (int a, int b)
                {
                    int lC = lBox[a][0].CompareTo(lBox[b][0]);
                    if (lC == 0) lC = lPos[a].CompareTo(lPos[b]);
                    return lC;
                });
                List<string> lParts = new List<string>();
                foreach (int lIdx in lRow) lParts.Add(lTexts[lIdx]);
                lLines.Add(string.Join(aSep, lParts));
            }
            // The same separator goes between boxes and between rows, so row breaks are not
            // marked. Empty input gives "".
            return string.Join(aSep, lLines);
        }
    }
}
