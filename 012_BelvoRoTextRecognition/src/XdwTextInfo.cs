/*
 * Finds one box per character of a page's known text by asking XDW_GetPageTextInformation for the
 * page's text drawing as an EMF, and for OCR text units when that call returns E_INVALIDARG.
 * TryBoxes drives the work. Read fetches and frees the native block. EmfComputer replays the EMF
 * on a memory DC and turns each text-out record into character boxes. Shadows drops offset
 * duplicate glyphs, and OcrUnits expands units into characters. The characters must match aText
 * one for one, and their boxes are then mapped from the unrotated page frame into the frame
 * rotated by RotateDegree. The static sUnavailable flag, once set by a missing DLL or entry point,
 * makes every later call return false at once.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace BelvoRo.TextRecognition {

    /// <summary>
    /// XDW_GetPageTextInformation 経由でページの文字配置を読み取る。
    /// </summary>
    internal static class XdwTextInfo {

        private const int EMR_HEADER = 1;
        private const int EMR_EXTTEXTOUTA = 83;
        private const int EMR_EXTTEXTOUTW = 84;
        private const int GPTI_TYPE_EMF = 0;
        private const int GPTI_TYPE_OCRTEXT = 1;
        private const int E_INVALIDARG = unchecked((int)0x80070057);
        private const int E_ACCESSDENIED = unchecked((int)0x80070005);
        private const uint TA_BASELINE = 24;
        private const uint ETO_PDY = 0x2000;
        private const uint OBJ_FONT = 6;
        private const byte ANSI_CHARSET = 0;

        [DllImport("xdwapi.dll")]
        private static extern int XDW_GetPageTextInformation(IntPtr handle, int page, ref GptiInfo info, IntPtr reserved);

        [DllImport("kernel32.dll")]
        private static extern IntPtr GlobalLock(IntPtr h);
        [DllImport("kernel32.dll")]
        private static extern bool GlobalUnlock(IntPtr h);
        [DllImport("kernel32.dll")]
        private static extern IntPtr GlobalFree(IntPtr h);

        [DllImport("gdi32.dll")]
        private static extern IntPtr SetEnhMetaFileBits(uint size, byte[] data);
        [DllImport("gdi32.dll")]
        private static extern bool DeleteEnhMetaFile(IntPtr hemf);
        [DllImport("user32.dll")]
        private static extern IntPtr GetDC(IntPtr hwnd);
        [DllImport("user32.dll")]
        private static extern int ReleaseDC(IntPtr hwnd, IntPtr hdc);
        [DllImport("gdi32.dll")]
        private static extern IntPtr CreateCompatibleDC(IntPtr hdc);
        [DllImport("gdi32.dll")]
        private static extern IntPtr CreateCompatibleBitmap(IntPtr hdc, int cx, int cy);
        [DllImport("gdi32.dll")]
        private static extern IntPtr SelectObject(IntPtr hdc, IntPtr obj);
        [DllImport("gdi32.dll")]
        private static extern bool DeleteObject(IntPtr obj);
        [DllImport("gdi32.dll")]
        private static extern bool DeleteDC(IntPtr hdc);
        [DllImport("gdi32.dll")]
        private static extern bool EnumEnhMetaFile(IntPtr hdc, IntPtr hemf, EnhMetaFileProc proc, IntPtr data, ref RECT rect);
        [DllImport("gdi32.dll")]
        private static extern bool PlayEnhMetaFileRecord(IntPtr hdc, IntPtr table, IntPtr record, uint objects);
        [DllImport("gdi32.dll")]
        private static extern IntPtr GetCurrentObject(IntPtr hdc, uint type);
        [DllImport("gdi32.dll", CharSet = CharSet.Unicode)]
        private static extern int GetObjectW(IntPtr obj, int size, ref LOGFONTW font);
        [DllImport("gdi32.dll")]
        private static extern uint GetTextAlign(IntPtr hdc);
        [DllImport("gdi32.dll", CharSet = CharSet.Unicode)]
        private static extern bool GetTextMetricsW(IntPtr hdc, out TEXTMETRICW tm);
        [DllImport("gdi32.dll")]
        private static extern bool LPtoDP(IntPtr hdc, [In, Out] POINT[] points, int count);

        [StructLayout(LayoutKind.Sequential)]
        private struct POINT { public int X, Y; }
        [StructLayout(LayoutKind.Sequential)]
        private struct RECT { public int Left, Top, Right, Bottom; }

        [StructLayout(LayoutKind.Sequential)]
        private struct GptiInfo {
            public int Size;
            public int InfoType;
            public int PageWidth;
            public int PageHeight;
            public int RotateDegree;
            public int DataSize;
            public IntPtr Data;
        }

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        private struct LOGFONTW {
            public int lfHeight, lfWidth, lfEscapement, lfOrientation, lfWeight;
            public byte lfItalic, lfUnderline, lfStrikeOut, lfCharSet;
            public byte lfOutPrecision, lfClipPrecision, lfQuality, lfPitchAndFamily;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)]
            public string lfFaceName;
        }

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        private struct TEXTMETRICW {
            public int tmHeight, tmAscent, tmDescent, tmInternalLeading, tmExternalLeading;
            public int tmAveCharWidth, tmMaxCharWidth, tmWeight, tmOverhang;
            public int tmDigitizedAspectX, tmDigitizedAspectY;
            public char tmFirstChar, tmLastChar, tmDefaultChar, tmBreakChar;
            public byte tmItalic, tmUnderlined, tmStruckOut, tmPitchAndFamily, tmCharSet;
        }

        private delegate int EnhMetaFileProc(IntPtr hdc, IntPtr table, IntPtr record, int objects, IntPtr data);

        /// <summary>
        /// Read once when the type is first used; only the exact value "0" turns this lookup off.
        /// </summary>
        private static readonly bool Disabled = Environment.GetEnvironmentVariable("BELVORO_TEXTRECOGNITION_XDWTEXTINFO") == "0";
        /// <summary>
        /// The two decoders used for ANSI text-out records: code page 932 when the font is not
        /// ANSI_CHARSET, 1252 otherwise.
        /// </summary>
        private static readonly System.Text.Encoding Cp932Decode = System.Text.Encoding.GetEncoding(932);
        private static readonly System.Text.Encoding Cp1252Decode = System.Text.Encoding.GetEncoding(1252);
        /// <summary>
        /// Set by Read when the native DLL or entry point cannot be loaded, and never cleared.
        /// </summary>
        private static bool sUnavailable;

        /// <summary>
        /// Box is the character's box after escapement rotation. Flat is the same box before
        /// rotation and is what Shadows compares. OCR characters have no Flat, and the CR/LF pairs
        /// inserted between OCR units have no Box.
        /// </summary>
        private struct Ch {
            public char Text;
            public int[] Box;
            public int[] Flat;
            public bool Turned;
        }

        internal enum Source {
            Emf,       // テキスト描画の EMF を読んだ
            OcrUnits,  // GPTI_TYPE_OCRTEXT の単位を読んだ
            WholePage, // 配置が取れず、ページ全体を各文字の箱にした
        }

        /// <summary>
        /// Returns true with aBoxes holding one entry per character of aText; an entry stays null
        /// where the character has no box. Returns false, leaving aBoxes null, when the lookup is
        /// off or unavailable, the text is empty, the characters do not match aText, or the
        /// rotation is not a right angle.
        /// </summary>
        internal static bool TryBoxes(
            DocuWorksPage aPage, string aText, out int[][] aBoxes, out Source aSource, out List<string> aChecks)
        {
            aBoxes = null;
            aSource = Source.Emf;
            aChecks = new List<string>();
            if (Disabled || sUnavailable || string.IsNullOrEmpty(aText))
                return false;
            DocuWorksDocument doc = aPage.ParentPages == null ? null : aPage.ParentPages.ParentDocument;
            if (doc == null || doc.Handle == null || doc.Handle.Value == IntPtr.Zero)
                return false;
            IntPtr h = doc.Handle.Value;
            int result;
            GptiInfo info;
            byte[] data = Read(h, aPage.No, GPTI_TYPE_EMF, out info, out result);
            if (sUnavailable)
                return false;
            List<Ch> chars = null;
            if (data != null) {
                // The unrotated page width and height are given as the playback rectangle, so
                // device coordinates come out in the unrotated frame that the rotation step below
                // converts.
                chars = new EmfComputer().Run(data, Unturned(info, true), Unturned(info, false));
                if (chars != null) {
                    HashSet<char> dropped = new HashSet<char>();
                    // A null here, meaning no shadow-removal variant or more than one matched
                    // aText, leaves chars null so the count check below returns false.
                    chars = Shadows(chars, aText, dropped);
                    if (chars != null) {
                        var turned = new HashSet<char>();
                        foreach (Ch c in chars)
                            if (c.Turned)
                                turned.Add(c.Text);
                        // Each Pick adds at most one representative character: first for text
                        // found in rotated runs, then for glyphs dropped as shadows.
                        Pick(turned, aText, aChecks);
                        Pick(dropped, aText, aChecks);
                    }
                }
                aSource = Source.Emf;
            } else if (result == E_INVALIDARG) {
                data = Read(h, aPage.No, GPTI_TYPE_OCRTEXT, out info, out result);
                if (data != null) {
                    chars = OcrUnits(data);
                    aSource = Source.OcrUnits;
                }
                else if (result == E_ACCESSDENIED && info.PageWidth > 0 && info.PageHeight > 0) {
                    int[][] full = new int[aText.Length][];
                    for (int i = 0; i < aText.Length; i++)
                        full[i] = new[] { 0, 0, info.PageWidth, info.PageHeight };
                    aBoxes = full;
                    aSource = Source.WholePage;
                    return true;
                }
            }
            if (chars == null || chars.Count != aText.Length)
                return false;

            // Normalises negative angles, e.g. -90 gives (-90 + 360) % 360 = 270.
            int rot = (info.RotateDegree % 360 + 360) % 360;
            if (rot % 90 != 0)
                return false;
            int unturned = Unturned(info, true);
            int extY = Unturned(info, false);
            int[][] boxes = new int[aText.Length][];
            for (int i = 0; i < chars.Count; i++) {
                if (chars[i].Text != aText[i])
                    return false;
                int[] b = chars[i].Box;
                if (b != null) {
                    int x0 = b[0], y0 = b[1], x1 = b[2], y1 = b[3];
                    // Example for rot 90 with an unrotated height extY of 800: box (10, 20, 30,
                    // 50) becomes (800-50, 10, 800-20, 30) = (750, 10, 780, 30).
                    if (rot == 90)
                        b = new[] { extY - y1, x0, extY - y0, x1 };
                    else if (rot == 180)
                        b = new[] { unturned - x1, extY - y1, unturned - x0, extY - y0 };
                    else if (rot == 270)
                        b = new[] { y0, unturned - x1, y1, unturned - x0 };
                    else
                        b = new[] { x0, y0, x1, y1 };
                    // Each branch above built a new array, so widening does not touch the box that
                    // all characters of an OCR unit share. A zero-width OCR box at x = 100 becomes
                    // 100..101, while inverted boxes, and zero width from the EMF, fail.
                    if (b[2] <= b[0]) {
                        if (aSource != Source.OcrUnits || b[2] < b[0])
                            return false;
                        b[2] = b[0] + 1;
                    }
                    // A box without positive height is never accepted, whatever its source.
                    if (b[3] <= b[1])
                        return false;
                    boxes[i] = b;
                }
            }
            aBoxes = boxes;
            return true;
        }

        /// <summary>
        /// Picks one candidate that occurs in aText, skipping control characters, surrogates and
        /// anything XdwText.IsCp932 rejects. It prefers non-whitespace, then the fewest
        /// occurrences. For text "AAB " with candidates A, B and space, the counts are A=2, B=1 and
        /// space=1, so B is picked in any enumeration order.
        /// </summary>
        private static void Pick(HashSet<char> aCandidates, string aText, List<string> aChecks) {
            if (aCandidates.Count == 0)
                return;
            var order = new Dictionary<char, int>();
            foreach (char c in aText)
                if (aCandidates.Contains(c)) {
                    int n;
                    order.TryGetValue(c, out n);
                    order[c] = n + 1;
                }
            string pick = null;
            int count = 0;
            bool pickIsSpace = false;
            foreach (KeyValuePair<char, int> p in order) {
                char c = p.Key;
                if (char.IsControl(c) || char.IsSurrogate(c) || !XdwText.IsCp932(c.ToString()))
                    continue;
                bool isSpace = char.IsWhiteSpace(c);
                // On an equal count and equal whitespace kind, the character already picked stays.
                if (pick == null || (pickIsSpace && !isSpace) || (pickIsSpace == isSpace && p.Value < count)) {
                    pick = c.ToString();
                    count = p.Value;
                    pickIsSpace = isSpace;
                }
            }
            if (pick != null && !aChecks.Contains(pick))
                aChecks.Add(pick);
        }

        // 回転前のページの幅（aWidth）または高さ
        private static int Unturned(GptiInfo aInfo, bool aWidth) {
            int rot = (aInfo.RotateDegree % 360 + 360) % 360;
            // Example: a page reported as 800 wide and 600 high at 90 degrees had an unrotated
            // width of 600 and an unrotated height of 800.
            bool swapped = rot == 90 || rot == 270;
            if (aWidth)
                return swapped ? aInfo.PageHeight : aInfo.PageWidth;
            return swapped ? aInfo.PageWidth : aInfo.PageHeight;
        }

        /// <summary>
        /// Size and InfoType must be set before the call. aResult is returned even when the data is
        /// null, so TryBoxes can choose its fallback, and aInfo keeps whatever page size the call
        /// reported.
        /// </summary>
        private static byte[] Read(IntPtr aHandle, int aPage, int aType, out GptiInfo aInfo, out int aResult) {
            aInfo = new GptiInfo { Size = Marshal.SizeOf(typeof(GptiInfo)), InfoType = aType };
            try {
                aResult = XDW_GetPageTextInformation(aHandle, aPage, ref aInfo, IntPtr.Zero);
            } catch (EntryPointNotFoundException) {
                sUnavailable = true;
                aResult = -1;
                return null;
            } catch (DllNotFoundException) {
                sUnavailable = true;
                aResult = -1;
                return null;
            }
            // With no block there is nothing to free, so this returns before the GlobalFree in the
            // finally below.
            if (aInfo.Data == IntPtr.Zero)
                return null;
            try {
                // These checks sit inside the try so that a rejected block is still freed.
                if (aResult != 0 || aInfo.InfoType != aType || aInfo.DataSize <= 0 || aInfo.PageWidth <= 0 || aInfo.PageHeight <= 0)
                    return null;
                IntPtr block = GlobalLock(aInfo.Data);
                if (block == IntPtr.Zero)
                    return null;
                try {
                    // OCR data holds pointers into the block, so it is rewritten into a
                    // self-contained copy before the block is freed. EMF bytes are copied as they
                    // are.
                    if (aType == GPTI_TYPE_OCRTEXT)
                        return OcrCopy(block, aInfo.DataSize);
                    byte[] data = new byte[aInfo.DataSize];
                    Marshal.Copy(block, data, 0, aInfo.DataSize);
                    return data;
                } finally {
                    GlobalUnlock(aInfo.Data);
                }
            } finally {
                GlobalFree(aInfo.Data);
            }
        }

        // OCR 単位の配列を、件数・(文字列位置, 長さ, 箱 4 値) の並び・文字列バイトの形に写す
        private static byte[] OcrCopy(IntPtr aBlock, int aSize) {
            long start = aBlock.ToInt64();
            long end = start + aSize;
            // The block starts with a unit count at offset 0 and a unit-array pointer at offset 4.
            // Units are 20 bytes apart, each with a string pointer at 0 and four box ints from
            // offset 4.
            int count = Marshal.ReadInt32(aBlock, 0);
            IntPtr units = Marshal.ReadIntPtr(aBlock, 4);
            // The whole unit array must lie inside the block; for example, count 3 needs 60 bytes
            // from units onward.
            if (count <= 0 || units == IntPtr.Zero || units.ToInt64() < start || units.ToInt64() + count * 20L > end)
                return null;
            var header = new List<int> { count };
            var text = new List<byte>();
            for (int i = 0; i < count; i++) {
                IntPtr unit = units + i * 20;
                IntPtr str = Marshal.ReadIntPtr(unit, 0);
                int length = 0;
                if (str != IntPtr.Zero) {
                    if (str.ToInt64() < start || str.ToInt64() >= end)
                        return null;
                    // Scans for the NUL terminator without reading past the block; a string that
                    // reaches the end without one rejects the whole block.
                    while (str.ToInt64() + length < end && Marshal.ReadByte(str, length) != 0)
                        length++;
                    if (str.ToInt64() + length >= end)
                        return null;
                }
                // Each unit adds six ints: offset into the text bytes, byte length, and four box
                // values. Units "AB" and "C" give 1 + 2*6 = 13 ints followed by the bytes A, B and
                // C, 55 bytes in all.
                header.Add(text.Count);
                header.Add(length);
                for (int k = 0; k < 4; k++)
                    header.Add(Marshal.ReadInt32(unit, 4 + k * 4));
                for (int k = 0; k < length; k++)
                    text.Add(Marshal.ReadByte(str, k));
            }
            byte[] result = new byte[header.Count * 4 + text.Count];
            Buffer.BlockCopy(header.ToArray(), 0, result, 0, header.Count * 4);
            text.CopyTo(result, header.Count * 4);
            return result;
        }

        /// <summary>
        /// Reverses OcrCopy's layout. Text bytes start after the header, e.g. (1 + 2*6) * 4 = 52
        /// for two units. Every character of a unit shares that unit's box array. A CR/LF pair with
        /// no box separates units, so aText must have CR/LF at the same places for TryBoxes to
        /// accept the result.
        /// </summary>
        private static List<Ch> OcrUnits(byte[] aData) {
            int count = BitConverter.ToInt32(aData, 0);
            int textStart = (1 + count * 6) * 4;
            var chars = new List<Ch>();
            for (int i = 0; i < count; i++) {
                int at = (1 + i * 6) * 4;
                int offset = BitConverter.ToInt32(aData, at);
                int length = BitConverter.ToInt32(aData, at + 4);
                int[] box = {
                    BitConverter.ToInt32(aData, at + 8), BitConverter.ToInt32(aData, at + 12),
                    BitConverter.ToInt32(aData, at + 16), BitConverter.ToInt32(aData, at + 20)
                };
                if (i > 0) {
                    chars.Add(new Ch { Text = '\r' });
                    chars.Add(new Ch { Text = '\n' });
                }
                // The byte count comes from the copy, but the character count depends on how
                // Encoding.Default decodes those bytes.
                string s = length > 0 ? System.Text.Encoding.Default.GetString(aData, textStart + offset, length) : "";
                foreach (char c in s)
                    chars.Add(new Ch { Text = c, Box = box });
            }
            return chars;
        }

        // 斜めにずらして重ね描きした文字（影）を落とし、aText と一致する並びがただ一つのときだけ返す
        private static List<Ch> Shadows(List<Ch> aChars, string aText, HashSet<char> aDropped) {
            List<Ch> result = null;
            bool[] resultMask = null;
            var masks = new List<bool[]>();
            // The 12 variants combine three angle tests, strict or loose distance, and two ways of
            // chaining. For example, variant 7 gives skipChain true, method 7/2%3 = 0, and strict
            // distance.
            for (int variant = 0; variant < 12; variant++) {
                bool skipChain = variant % 2 == 1;
                int method = variant / 2 % 3;
                bool loose = variant < 6;
                bool[] mask = new bool[aChars.Count];
                int prev = -1;
                int droppedCount = 0;
                for (int i = 0; i < aChars.Count; i++) {
                    int[] flat = aChars[i].Flat;
                    // A character is tested only against the previous character with the same text
                    // and an unrotated box.
                    if (flat != null && prev >= 0 && aChars[prev].Text == aChars[i].Text) {
                        int[] prevFlat = aChars[prev].Flat;
                        int dx = Math.Abs(flat[0] - prevFlat[0]);
                        int dy = Math.Abs(flat[1] - prevFlat[1]);
                        int width = prevFlat[2] - prevFlat[0];
                        int height = prevFlat[3] - prevFlat[1];
                        // A shadow must be offset along both axes by no more than one box width
                        // and height: up to the size when loose, strictly under it otherwise.
                        if (dx > 0 && dy > 0 && (loose ? dx <= width && dy <= height : dx < width && dy < height)) {
                            // Each method tests for an offset near 45 degrees. With dx=20 and
                            // dy=22: method 0 gives 2*10 <= 20, method 1 gives 2 <= 20/10, and
                            // method 2 gives atan2(22, 20) of about 47.7 degrees, within 3 of 45.
                            // All three pass.
                            if (method == 0)
                                mask[i] = Math.Abs(dx - dy) * 10 <= dx;
                            else if (method == 1)
                                mask[i] = Math.Abs(dx - dy) <= dx / 10;
                            else
                                mask[i] = Math.Abs(Math.Atan2(dy, dx) * 180 / Math.PI - 45) < 3;
                        }
                    }
                    if (mask[i])
                        droppedCount++;
                    // A character without a Flat box breaks the chain. With skipChain, a dropped
                    // shadow does not become prev, so each later copy is compared with the last
                    // kept glyph rather than with the previous shadow.
                    if (flat == null)
                        prev = -1;
                    else if (!skipChain || !mask[i])
                        prev = i;
                }
                // Different variants often produce the same mask; skipping repeats keeps one
                // result from counting as ambiguous.
                bool seen = false;
                foreach (bool[] m in masks)
                    if (Same(m, mask)) {
                        seen = true;
                        break;
                    }
                if (seen)
                    continue;
                masks.Add(mask);
                if (aChars.Count - droppedCount != aText.Length)
                    continue;
                bool match = true;
                int t = 0;
                for (int i = 0; i < aChars.Count && match; i++)
                    if (!mask[i])
                        match = aChars[i].Text == aText[t++];
                if (!match)
                    continue;
                // A second, different mask that also matches aText makes the result ambiguous, so
                // nothing is returned.
                if (result != null)
                    return null;
                result = new List<Ch>(aText.Length);
                for (int i = 0; i < aChars.Count; i++)
                    if (!mask[i])
                        result.Add(aChars[i]);
                resultMask = mask;
            }
            if (result == null)
                return null;
            // Only characters dropped by the accepted mask are reported.
            for (int i = 0; i < aChars.Count; i++)
                if (resultMask[i])
                    aDropped.Add(aChars[i].Text);
            return result;
        }

        /// <summary>
        /// Compares masks element by element; every mask here has aChars.Count entries.
        /// </summary>
        private static bool Same(bool[] a, bool[] b) {
            for (int i = 0; i < a.Length; i++)
                if (a[i] != b[i])
                    return false;
            return true;
        }

        /// <summary>
        /// Collects characters into mChars across the records of one EMF playback. mFailed marks
        /// that a text record was rejected, so one instance serves one Run.
        /// </summary>
        private sealed class EmfComputer {
            private bool mFailed;
            private readonly List<Ch> mChars = new List<Ch>();

            public List<Ch> Run(byte[] aEmf, int aWidth, int aHeight) {
                // 先頭は EMR_HEADER、40 バイト目に " EMF" の署名
                if (aEmf.Length < 88 || BitConverter.ToInt32(aEmf, 0) != EMR_HEADER || BitConverter.ToInt32(aEmf, 40) != 0x464D4520)
                    return null;
                IntPtr emf = SetEnhMetaFileBits((uint)aEmf.Length, aEmf);
                if (emf == IntPtr.Zero)
                    return null;
                IntPtr screen = IntPtr.Zero;
                IntPtr dc = IntPtr.Zero;
                IntPtr bitmap = IntPtr.Zero;
                IntPtr oldBitmap = IntPtr.Zero;
                try {
                    screen = GetDC(IntPtr.Zero);
                    if (screen == IntPtr.Zero)
                        return null;
                    dc = CreateCompatibleDC(screen);
                    if (dc == IntPtr.Zero)
                        return null;
                    // Records replay into a 1x1 bitmap; only the DC's state matters here: the
                    // font, text alignment and transform that Text reads.
                    bitmap = CreateCompatibleBitmap(screen, 1, 1);
                    if (bitmap == IntPtr.Zero)
                        return null;
                    oldBitmap = SelectObject(dc, bitmap);
                    var rect = new RECT { Left = 0, Top = 0, Right = aWidth, Bottom = aHeight };
                    // The delegate is held in a local and kept alive so it is not collected while
                    // native code enumerates through it.
                    EnhMetaFileProc proc = Record;
                    bool ok = EnumEnhMetaFile(dc, emf, proc, IntPtr.Zero, ref rect);
                    GC.KeepAlive(proc);
                    // One rejected text record discards the whole page's characters.
                    return ok && !mFailed ? mChars : null;
                } finally {
                    // The original bitmap is selected back before the DC and bitmap are deleted.
                    if (oldBitmap != IntPtr.Zero)
                        SelectObject(dc, oldBitmap);
                    if (bitmap != IntPtr.Zero)
                        DeleteObject(bitmap);
                    if (dc != IntPtr.Zero)
                        DeleteDC(dc);
                    if (screen != IntPtr.Zero)
                        ReleaseDC(IntPtr.Zero, screen);
                    DeleteEnhMetaFile(emf);
                }
            }

            /// <summary>
            /// Records that are not text are played so the DC state stays current. Text records are
            /// only measured, never drawn. Returning 0 stops the enumeration, which makes Run
            /// return null.
            /// </summary>
            private int Record(IntPtr aDC, IntPtr aTable, IntPtr aRecord, int aObjects, IntPtr aData) {
                int type = Marshal.ReadInt32(aRecord, 0);
                if (type != EMR_EXTTEXTOUTA && type != EMR_EXTTEXTOUTW) {
                    PlayEnhMetaFileRecord(aDC, aTable, aRecord, (uint)aObjects);
                    return 1;
                }
                if (Text(aDC, aRecord, type == EMR_EXTTEXTOUTA))
                    return 1;
                mFailed = true;
                return 0;
            }

            private bool Text(IntPtr aDC, IntPtr aRecord, bool aAnsi) {
                // The record's size and fixed fields come first: the reference point at 36 and 40,
                // character count at 44, string offset at 48, options at 52, and spacing-array
                // offset at 72. A record under 76 bytes cannot hold them.
                int size = Marshal.ReadInt32(aRecord, 4);
                if (size < 76)
                    return false;
                int refX = Marshal.ReadInt32(aRecord, 36);
                int refY = Marshal.ReadInt32(aRecord, 40);
                int count = Marshal.ReadInt32(aRecord, 44);
                int offString = Marshal.ReadInt32(aRecord, 48);
                int offDx = Marshal.ReadInt32(aRecord, 72);
                uint options = (uint)Marshal.ReadInt32(aRecord, 52);
                // With ETO_PDY set, the spacing array has x and y values per character, which the
                // one-int-per-character reading below cannot handle.
                if (count < 0 || (options & ETO_PDY) != 0)
                    return false;
                if (count == 0)
                    return true;
                int stringBytes = aAnsi ? count : count * 2;
                // Both offsets must be positive, and the string and the spacing array must fit
                // inside the record.
                if (offDx <= 0 || offString <= 0 || offString + stringBytes > size || offDx + count * 4 > size)
                    return false;
                LOGFONTW font = default(LOGFONTW);
                if (GetObjectW(GetCurrentObject(aDC, OBJ_FONT), Marshal.SizeOf(typeof(LOGFONTW)), ref font) == 0)
                    return false;
                // Only baseline-aligned text with zero orientation and a negative lfHeight, read
                // as the character height, is accepted.
                if (GetTextAlign(aDC) != TA_BASELINE || font.lfOrientation != 0 || font.lfHeight >= 0)
                    return false;
                // Escapement is in tenths of a degree, normalised to 0..3599; e.g. -900 becomes
                // 2700, which is 270 degrees.
                int escapement = (font.lfEscapement % 3600 + 3600) % 3600;
                double cos = 1;
                double sin = 0;
                if (escapement != 0) {
                    double angle = escapement * Math.PI / 1800;
                    cos = Math.Cos(angle);
                    sin = Math.Sin(angle);
                }
                TEXTMETRICW tm;
                if (!GetTextMetricsW(aDC, out tm) || tm.tmHeight <= 0)
                    return false;
                int[] dx = new int[count];
                Marshal.Copy(aRecord + offDx, dx, 0, count);
                var chars = new List<char>();
                var advances = new List<int>();
                if (aAnsi) {
                    // Double-byte parsing uses the lead-byte ranges of code page 932 whenever
                    // either the font or the metrics report a non-ANSI charset. A pair's advance
                    // must all sit on its lead byte, and each byte run must decode to exactly one
                    // char.
                    bool dbcs = font.lfCharSet != ANSI_CHARSET || tm.tmCharSet != ANSI_CHARSET;
                    byte[] bytes = new byte[count];
                    Marshal.Copy(aRecord + offString, bytes, 0, count);
                    int pos = 0;
                    while (pos < count) {
                        byte lead = bytes[pos];
                        bool isLead = (lead >= 0x81 && lead <= 0x9F) || (lead >= 0xE0 && lead <= 0xFC);
                        int len = dbcs && isLead && pos + 1 < count ? 2 : 1;
                        if (len == 2 && dx[pos + 1] != 0)
                            return false;
                        string s = (dbcs ? Cp932Decode : Cp1252Decode).GetString(bytes, pos, len);
                        if (s.Length != 1)
                            return false;
                        chars.Add(s[0]);
                        advances.Add(dx[pos]);
                        pos += len;
                    }
                } else {
                    char[] text = new char[count];
                    Marshal.Copy(aRecord + offString, text, 0, count);
                    for (int k = 0; k < count; k++) {
                        chars.Add(text[k]);
                        advances.Add(dx[k]);
                    }
                }
                // Example: lfHeight -24, tmHeight 30 and tmAscent 26 give em 24 and ascent
                // 26*24/30 = 20 after integer division. The box then spans refY-20 to refY+4 in
                // logical units.
                int em = -font.lfHeight;
                int ascent = tm.tmAscent * em / tm.tmHeight;
                int total = 0;
                foreach (int advance in advances)
                    total += advance;
                POINT[] box = {
                    new POINT { X = refX, Y = refY - ascent },
                    new POINT { X = refX + total, Y = refY - ascent + em }
                };
                // A character's device width is the converted advance minus the converted origin,
                // so translation cancels and only scaling remains.
                POINT[] origin = { new POINT { X = 0, Y = 0 } };
                POINT[] reference = { new POINT { X = refX, Y = refY } };
                if (!LPtoDP(aDC, box, 2) || !LPtoDP(aDC, origin, 1) || !LPtoDP(aDC, reference, 1))
                    return false;
                int pivotX = reference[0].X;
                int pivotY = reference[0].Y;
                int x = box[0].X;
                POINT[] step = new POINT[1];
                for (int k = 0; k < chars.Count; k++) {
                    step[0] = new POINT { X = advances[k], Y = 0 };
                    if (!LPtoDP(aDC, step, 1))
                        return false;
                    int width = step[0].X - origin[0].X;
                    // x starts at the run's left edge in device units and moves by each
                    // character's width, while every character shares the run's top and bottom.
                    int[] flat = { x, box[0].Y, x + width, box[1].Y };
                    int[] turned = (int[])flat.Clone();
                    x += width;
                    // Rotated boxes turn about the run's reference point in device units; Flat
                    // keeps the unrotated box for shadow tests.
                    if (escapement != 0 && !Turn(turned, pivotX, pivotY, cos, sin))
                        return false;
                    mChars.Add(new Ch { Text = chars[k], Box = turned, Flat = flat, Turned = escapement != 0 });
                }
                return true;
            }

            // 基準点まわりに回した箱の外接矩形。丸めが 0.5 ちょうどに掛かるときは失敗にする
            private static bool Turn(int[] aBox, int aX, int aY, double aCos, double aSin) {
                double minX = double.MaxValue;
                double minY = double.MaxValue;
                double maxX = double.MinValue;
                double maxY = double.MinValue;
                for (int k = 0; k < 4; k++) {
                    double px = (k % 2 == 0 ? aBox[0] : aBox[2]) - aX;
                    double py = (k < 2 ? aBox[1] : aBox[3]) - aY;
                    // Example: a corner 10 units right of the pivot at 90 degrees (cos 0, sin 1)
                    // gives rx = 0 and ry = -10.
                    double rx = px * aCos + py * aSin;
                    double ry = -px * aSin + py * aCos;
                    minX = Math.Min(minX, rx);
                    maxX = Math.Max(maxX, rx);
                    minY = Math.Min(minY, ry);
                    maxY = Math.Max(maxY, ry);
                }
                double[] values = { minX, minY, maxX, maxY };
                for (int k = 0; k < 4; k++) {
                    if (Math.Abs(values[k] - Math.Floor(values[k]) - 0.5) < 1e-6)
                        return false;
                    // Rounds half up, then adds the pivot back; e.g. a minX of 3.2 relative to
                    // pivot 100 gives 103.
                    aBox[k] = (int)Math.Floor(values[k] + 0.5) + (k % 2 == 0 ? aX : aY);
                }
                return true;
            }
        }
    }
}
