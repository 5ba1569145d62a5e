/*
 * Recovers a box for each character of a DocuWorks page's text and turns the boxes into
 * PdfTextChar values. Raw splits the text into units, then uses the exact boxes from XdwTextInfo
 * if SameAsFindText confirms them against the page's text search. Otherwise it searches each
 * distinct cp932 character and pairs the k-th hit with its k-th occurrence. Capped then drops
 * units without a box and narrows over-wide boxes for the reading direction. VisibleCount, IsSpace
 * and IsCp932 are also used by TextRecognizer for counting and filtering.
 */
using System;
using System.Collections.Generic;
using System.Text;
using BelvoRo.Pdf2;

namespace BelvoRo.TextRecognition
{
    public static class XdwText
    {
        /// <summary>
        /// Horizontal-only shortcut over Raw and Capped; aPlaced counts every kept character,
        /// spaces included.
        /// </summary>
        public static List<PdfTextChar> Chars(DocuWorksPage aPage, string aText, out int aPlaced)
        {
            return Capped(Raw(aPage, aText), 0, out aPlaced);
        }

        /// <summary>
        /// Units and Boxes are indexed by UTF-16 position in the page text. A surrogate pair sits
        /// at its first index and leaves the second null, and control characters and characters
        /// whose box was not found are null as well.
        /// </summary>
        internal sealed class RawChars
        {
            internal string[] Units;
            internal double[][] Boxes;
        }

        internal static RawChars Raw(DocuWorksPage aPage, string aText)
        {
            // Each distinct unit maps to its positions in text order, and lOrder keeps the units
            // in first-seen order, so later searches run in a fixed order.
            Dictionary<string, List<int>> lOccurrences = new Dictionary<string, List<int>>(StringComparer.Ordinal);
            List<string> lOrder = new List<string>();

            string[] lUnits = new string[aText.Length];
            for (int i = 0; i < aText.Length; i++)
            {
                char lFirst = aText[i];
                string lUnit;
                if (char.IsHighSurrogate(lFirst) && i + 1 < aText.Length && char.IsLowSurrogate(aText[i + 1]))
                {
                    lUnit = aText.Substring(i, 2);
                    i++;
                    lUnits[i - 1] = lUnit;
                }
                else
                {
                    lUnit = lFirst.ToString();
                    lUnits[i] = lUnit;
                }

                if (lUnit == "\r" || lUnit == "\n" || lUnit == "\t" ||
                    (lUnit.Length == 1 && char.IsControl(lUnit[0])))
                {
                    lUnits[i] = null;   // 改行・タブはテキストになるが、字には残さない
                    continue;
                }

                List<int> lIndexes;
                if (!lOccurrences.TryGetValue(lUnit, out lIndexes))
                {
                    lIndexes = new List<int>();
                    lOccurrences[lUnit] = lIndexes;
                    lOrder.Add(lUnit);
                }
                // A pair is recorded at its first index, because i has already moved past the low
                // surrogate.
                lIndexes.Add(lUnit.Length == 2 ? i - 1 : i);
            }

            double[][] lBoxes = new double[aText.Length][];
            XdwTextInfo.Source lSource;
            List<string> lShift;
            // Exact boxes are left, top, right, bottom integers, and they are used only after
            // SameAsFindText agrees, which may also shift all of them by one offset. For example,
            // [1000, 2000, 1500, 2600] becomes X 10, Y 20, width 5, height 6.
            if (XdwTextInfo.TryBoxes(aPage, aText, out int[][] lExact, out lSource, out lShift)
                && SameAsFindText(aPage, lExact, lOccurrences, lOrder, lSource != default(XdwTextInfo.Source), lSource == XdwTextInfo.Source.OcrUnits, lShift))
            {
                foreach (string lUnit in lOrder)
                {
                    foreach (int i in lOccurrences[lUnit])
                    {
                        int[] lValue = lExact[i];
                        if (lValue == null) continue;
                        lBoxes[i] = new[]
                        {
                            lValue[0] / 100.0, lValue[1] / 100.0,
                            (lValue[2] - lValue[0]) / 100.0, (lValue[3] - lValue[1]) / 100.0
                        };
                    }
                }
                // Folding happens after the occurrences were collected, so searches use the
                // unfolded text while the returned units are folded.
                return new RawChars { Units = Folded(lUnits), Boxes = lBoxes };
            }

            // Fallback path: the k-th hit of the search for a unit is given to the k-th occurrence
            // of that unit in the text. When the counts differ, extra occurrences keep no box and
            // extra hits are ignored. Units outside cp932, or whose search throws, keep no box,
            // and Capped drops them.
            foreach (string lUnit in lOrder)
            {
                if (!IsCp932(lUnit)) continue;   // cp932 の外の字は XDW_FIND_TEXT に通らない

                DocuWorksAPI.XDW_FOUND_RECT[][] lFound;
                try
                {
                    lFound = aPage.FindText(Escape(lUnit));
                }
                catch (DocuWorksException)
                {
                    continue;
                }
                if (lFound == null) continue;

                List<int> lIndexes = lOccurrences[lUnit];
                int lCount = Math.Min(lFound.Length, lIndexes.Count);
                for (int i = 0; i < lCount; i++)
                {
                    if (lFound[i] == null || lFound[i].Length == 0) continue;   // 同じ字が無い
                    DocuWorksAPI.XDW_FOUND_RECT lBox = lFound[i][0];
                    lBoxes[lIndexes[i]] = new[]
                    {
                        lBox.Left.Value / 100.0, lBox.Top.Value / 100.0,
                        lBox.Width.Value / 100.0, lBox.Height.Value / 100.0
                    };
                }
            }
            return new RawChars { Units = Folded(lUnits), Boxes = lBoxes };
        }

        /// <summary>
        /// Changes aUnits in place and returns the same array; only single-char units are folded,
        /// so surrogate pairs stay as they are.
        /// </summary>
        private static string[] Folded(string[] aUnits)
        {
            for (int i = 0; i < aUnits.Length; i++)
            {
                if (aUnits[i] != null && aUnits[i].Length == 1) aUnits[i] = CjkRadicals.Fold(aUnits[i]);
            }
            return aUnits;
        }

        /// <summary>
        /// Spot-checks the exact boxes against the page's text search. Any cp932 unit with a
        /// missing box fails at once, and when there is no cp932 unit the check succeeds without
        /// searching.
        /// </summary>
        private static bool SameAsFindText(DocuWorksPage aPage, int[][] aBoxes,
            Dictionary<string, List<int>> aOccurrences, List<string> aOrder, bool aMore, bool aShift, List<string> aExtra)
        {
            List<string> lSamples = new List<string>();
            string lRarest = null;
            foreach (string lUnit in aOrder)
            {
                if (!IsCp932(lUnit)) continue;
                foreach (int i in aOccurrences[lUnit])
                {
                    if (aBoxes[i] == null) return false;
                }
                int lCount = aOccurrences[lUnit].Count;
                if (lCount == 1) lSamples.Add(lUnit);   // 一つしか現れない字は標本にする（同じ座標の取り違えがない）
                if (lRarest == null || lCount < aOccurrences[lRarest].Count) lRarest = lUnit;
            }
            if (lRarest == null) return true;   // 確かめられる字がない

            // The units to check are the rarest unit when no unit occurs only once. Otherwise they
            // are the first single-occurrence unit, the middle one when aMore is set and there are
            // at least three, and the last one when there are at least two. Any aExtra units
            // present in the text are added.
            List<string> lChecks = new List<string>();
            if (lSamples.Count == 0)
            {
                lChecks.Add(lRarest);
            }
            else
            {
                lChecks.Add(lSamples[0]);
                if (aMore && lSamples.Count >= 3) lChecks.Add(lSamples[lSamples.Count / 2]);
                if (lSamples.Count >= 2) lChecks.Add(lSamples[lSamples.Count - 1]);
            }
            if (aExtra != null)
            {
                foreach (string lUnit in aExtra)
                {
                    if (!lChecks.Contains(lUnit) && aOccurrences.ContainsKey(lUnit)) lChecks.Add(lUnit);
                }
            }

            // With aShift set, the first hit only measures the offset between the search box and
            // the exact box, moves every exact box by it, and is not counted; later hits must
            // match exactly. Widths and heights must match on every hit, including the first.
            bool lShift = !aShift;
            int lConfirmed = 0;
            foreach (string lUnit in lChecks)
            {
                DocuWorksAPI.XDW_FOUND_RECT[][] lFound;
                try
                {
                    lFound = aPage.FindText(Escape(lUnit));
                }
                catch (DocuWorksException)
                {
                    return false;
                }

                List<int> lIndexes = aOccurrences[lUnit];
                if (lFound == null || lFound.Length != lIndexes.Count) return false;
                for (int i = 0; i < lIndexes.Count; i++)
                {
                    if (lFound[i] == null || lFound[i].Length == 0) return false;
                    DocuWorksAPI.XDW_FOUND_RECT lBox = lFound[i][0];
                    int[] lLocal = aBoxes[lIndexes[i]];
                    if (lBox.Width.Value != lLocal[2] - lLocal[0] || lBox.Height.Value != lLocal[3] - lLocal[1]) return false;

                    if (!lShift)
                    {
                        int lDx = lBox.Left.Value - lLocal[0];
                        int lDy = lBox.Top.Value - lLocal[1];
                        if (lDx != 0 || lDy != 0)
                        {
                            foreach (int[] lBox2 in aBoxes)
                            {
                                if (lBox2 == null) continue;
                                lBox2[0] += lDx; lBox2[1] += lDy; lBox2[2] += lDx; lBox2[3] += lDy;
                            }
                        }
                        lShift = true;
                        continue;
                    }

                    if (lBox.Left.Value != lLocal[0] || lBox.Top.Value != lLocal[1]) return false;
                    lConfirmed++;
                }
            }
            // At least one hit must be confirmed, so with aShift and a single check unit that
            // occurs once, the only hit goes to the offset and the result is false.
            return lConfirmed > 0;
        }

        /// <summary>
        /// lQuarter maps any angle to 0..3 by the nearest quarter turn; for example, -90 gives 3
        /// and 450 gives 1.
        /// </summary>
        internal static List<PdfTextChar> Capped(RawChars aRaw, double aAngle, out int aPlaced)
        {
            int lQuarter = ((int)Math.Round(aAngle / 90.0) % 4 + 4) % 4;
            List<PdfTextChar> lChars = new List<PdfTextChar>();
            aPlaced = 0;

            for (int i = 0; i < aRaw.Units.Length; i++)
            {
                string lUnit = aRaw.Units[i];
                double[] lBox = aRaw.Boxes[i];
                if (lUnit == null || lBox == null) continue;   // 取れなかった字は置きっぱなしにしない

                double lX = lBox[0], lY = lBox[1], lW = lBox[2], lH = lBox[3];
                // At 0 and 180 the width is capped at 0.75 times the height for half-width
                // characters and 1.15 times otherwise. For example, a full-width box 20 wide and
                // 10 high becomes 11.5 wide, and at 180 X moves by 8.5 so the right edge stays
                // put. A box without height is dropped, and one without width gets half or all of
                // its height.
                if (lQuarter == 0 || lQuarter == 2)
                {
                    if (lH <= 0) continue;
                    double lLimit = lH * (IsHalfWidth(lUnit) ? 0.75 : 1.15);   // Height × 0.75 / 1.15 に詰める
                    if (lW > lLimit)
                    {
                        if (lQuarter == 2) lX += lW - lLimit;
                        lW = lLimit;
                    }
                    if (lW <= 0) lW = lH * (IsHalfWidth(lUnit) ? 0.5 : 1.0);
                }
                else
                {
                    // The same rule runs on the other axis at 90 and 270, keeping the bottom edge
                    // at 270.
                    if (lW <= 0) continue;
                    double lLimit = lW * (IsHalfWidth(lUnit) ? 0.75 : 1.15);   // Width × 0.75 / 1.15 に詰める
                    if (lH > lLimit)
                    {
                        if (lQuarter == 3) lY += lH - lLimit;
                        lH = lLimit;
                    }
                    if (lH <= 0) lH = lW * (IsHalfWidth(lUnit) ? 0.5 : 1.0);
                }

                lChars.Add(new PdfTextChar(lUnit, new PdfRect(lX, lY, lW, lH)));
                aPlaced++;
            }
            return lChars;
        }

        /// <summary>
        /// Counts a surrogate pair once and skips control and whitespace characters; null or empty
        /// text gives 0.
        /// </summary>
        public static int VisibleCount(string aText)
        {
            int lCount = 0;
            if (string.IsNullOrEmpty(aText)) return 0;

            for (int i = 0; i < aText.Length; i++)
            {
                char ch = aText[i];
                if (char.IsHighSurrogate(ch) && i + 1 < aText.Length && char.IsLowSurrogate(aText[i + 1]))
                {
                    lCount++;
                    i++;
                    continue;
                }

                if (!char.IsControl(ch) && !char.IsWhiteSpace(ch))
                {
                    lCount++;
                }
            }
            return lCount;
        }

        public static bool IsSpace(string aChar)
        {
            return aChar != null && aChar.Length == 1 && char.IsWhiteSpace(aChar[0]);
        }

        /// <summary>
        /// GetBytes throws through the exception fallback when any character has no cp932 mapping.
        /// </summary>
        internal static bool IsCp932(string aText)
        {
            try
            {
                Cp932.GetBytes(aText);
                return true;
            }
            catch (EncoderFallbackException)
            {
                return false;
            }
        }

        private static string Escape(string aChar)
        {
            switch (aChar)
            {
                case " ": return "\\ ";   // 半角スペースは空白の区切りに取られてしまうので先頭に \ を付ける
                case "　": return "\\　";  // 全角スペースも \　 と書く
                case "\\": return "\\\\";
                case "\"": return "\\\"";
                default: return aChar;
            }
        }

        /// <summary>
        /// Half-width means ASCII or the U+FF61..U+FF9F half-width forms, and any multi-char unit
        /// counts as full-width.
        /// </summary>
        private static bool IsHalfWidth(string aChar)
        {
            if (aChar.Length != 1) return false;
            char lChar = aChar[0];
            return lChar < 0x80 || (lChar >= 0xFF61 && lChar <= 0xFF9F);
        }

        /// <summary>
        /// The exception fallback on encoding is what lets IsCp932 detect unmappable text.
        /// </summary>
        private static readonly Encoding Cp932 = Encoding.GetEncoding(
            932, new EncoderExceptionFallback(), DecoderFallback.ReplacementFallback);
    }
}
