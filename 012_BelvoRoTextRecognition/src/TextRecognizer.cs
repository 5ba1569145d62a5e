/*
 * Turns one page into positioned text blocks, either from the characters a DocuWorks page already
 * stores or from OCR of a page image, and can also write the stored characters into a PDF page as
 * a text layer. ExtractXdw and AddXdwLayer both start from ReadXdw, which gets per-character boxes
 * through XdwText and, on rotated pages, caps them again for the detected reading direction. Ocr
 * works through OcrClient and OcrText instead. The XDW paths check the grouped blocks with
 * HasPlacedText, and every path reports gaps between counts as warnings. Characters are grouped
 * with one shared PdfSession, and after Dispose the three extracting methods throw.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using BelvoRo.Pdf2;

namespace BelvoRo.TextRecognition
{
    public sealed class TextRecognizer : IDisposable
    {
        /// <summary>
        /// Shared by every method that groups characters into blocks; it is created once in the
        /// constructor and released only by Dispose.
        /// </summary>
        private readonly PdfSession mSession;
        private bool mDisposed;

        /// <summary>
        /// Written into the Engine field of each OCR result; it is not passed to the OCR client.
        /// </summary>
        public const string OcrEngineName = "PaddleOCR PP-OCRv6_small";

        /// <summary>
        /// With no options, or options whose Pdf is null, the session is hosted in process;
        /// otherwise the caller's PdfOptions are used as given.
        /// </summary>
        public TextRecognizer(TextRecognizerOptions aOptions = null)
        {
            PdfOptions lPdf = aOptions == null || aOptions.Pdf == null
                ? new PdfOptions { Hosting = PdfHosting.InProcess }
                : aOptions.Pdf;
            mSession = new PdfSession(lPdf);
        }

        /// <summary>
        /// Returns the page's stored text as blocks in page units, plus one TextRegionText for each
        /// entry of aRegions in the same order, and treats a null aRegions as empty. Chars is the
        /// visible-character count from the page text, Placed is the count that got a box, and the
        /// difference becomes an UnplacedChars warning.
        /// </summary>
        public PageText ExtractXdw(DocuWorksPage aPage, IList<TextRegion> aRegions = null)
        {
            if (mDisposed) throw new ObjectDisposedException("TextRecognizer");
            if (aPage == null) throw new ArgumentNullException("aPage");

            Stopwatch lClock = Stopwatch.StartNew();
            XdwPageChars lRead = ReadXdw(aPage);
            double lWidth = lRead.Width;
            double lHeight = lRead.Height;

            IList<TextRegion> lRegions = aRegions ?? new List<TextRegion>();
            PageText lResult = new PageText
            {
                Source = "XDW",
                Version = 2,
                Width = TextLayer.Round2(lWidth),
                Height = TextLayer.Round2(lHeight),
                Blocks = new List<TextBlock>(),
                Regions = new List<TextRegionText>(),
                Warnings = new List<TextWarning>(),
                Chars = lRead.Visible
            };
            // Every region, even a null or skipped one, gets an empty list here, so the output
            // keeps one entry per input region.
            List<TextBlock>[] lRegionBlocks = new List<TextBlock>[lRegions.Count];
            for (int i = 0; i < lRegions.Count; i++) lRegionBlocks[i] = new List<TextBlock>();

            // Visible counts only non-space, non-control characters, so a page whose text is only
            // whitespace also lands here.
            if (lResult.Chars == 0)
            {
                lResult.Warnings.Add(new TextWarning { Code = TextWarningCode.NoText, Message = "ページにテキストがありません（イメージのページなど）。" });
            }
            else
            {
                List<PdfTextChar> lChars = lRead.Chars;
                int lPlaced = lRead.Placed;
                lResult.Placed = lPlaced;

                // lGroupIndexes maps the n-th region handed to BuildText back to its index in
                // lRegions, because null or non-finite regions are skipped; for example, regions
                // [A, null, C] give [0, 2].
                PdfTextOptions lOptions = new PdfTextOptions { Method = PdfTextMethod.Layered };
                List<int> lGroupIndexes = new List<int>();
                for (int i = 0; i < lRegions.Count; i++)
                {
                    TextRegion lRegion = lRegions[i];
                    if (lRegion == null || !IsFinite(lRegion.X, lRegion.Y, lRegion.Width, lRegion.Height)) continue;
                    lOptions.Regions.Add(new PdfTextRegion(
                        lRegion.Name ?? "", new PdfRect(lRegion.X, lRegion.Y, lRegion.Width, lRegion.Height)));
                    lGroupIndexes.Add(i);
                }

                // When there is visible text but no character got a box, BuildText is not called.
                // The empty block list then passes HasPlacedText, so Blocks stays empty and every
                // character is reported as unplaced.
                PdfPageText lParsed = lChars.Count > 0 ? mSession.BuildText(lChars, lOptions) : null;
                List<TextBlock> lBlocks = lParsed != null ? TextLayer.Blocks(lParsed.Blocks, null) : new List<TextBlock>();
                // The check fails when most blocks span more than half the page, which is treated
                // as characters without real positions; Blocks and all region blocks are then left
                // empty.
                if (!HasPlacedText(lBlocks, lWidth, lHeight))
                {
                    lResult.Warnings.Add(new TextWarning
                    {
                        Code = TextWarningCode.NoPosition,
                        Count = lResult.Chars,
                        Message = "テキストを持っていますが、字の位置が取れないため、かたまりを空にしました" +
                                  "（DocuWorks Printer で作った XDW などで起きます）。"
                    });
                }
                else
                {
                    lResult.Blocks = lBlocks;

                    if (lParsed != null)
                    {
                        // Both bounds are checked so that a parsed region list of a different
                        // length cannot index past either list.
                        for (int i = 0; i < lGroupIndexes.Count && i < lParsed.Regions.Count; i++)
                        {
                            lRegionBlocks[lGroupIndexes[i]] = TextLayer.Blocks(lParsed.Regions[i].Blocks, null);
                        }
                    }

                    // Placed counts only non-space characters that got a box, so spaces never
                    // cause this warning.
                    int lUnplaced = lResult.Chars - lPlaced;
                    if (lUnplaced > 0)
                    {
                        lResult.Warnings.Add(new TextWarning
                        {
                            Code = TextWarningCode.UnplacedChars,
                            Count = lUnplaced,
                            Message = lUnplaced + " 字は位置が取れないため、除きました（cp932 に無い字など）。"
                        });
                    }
                }
            }

            for (int i = 0; i < lRegions.Count; i++)
            {
                lResult.Regions.Add(new TextRegionText { Region = lRegions[i], Blocks = lRegionBlocks[i] });
            }
            lResult.ElapsedMilliseconds = lClock.ElapsedMilliseconds;
            return lResult;
        }

        /// <summary>
        /// Writes the page's stored characters into aPdfPage as a text layer, scaled from XDW page
        /// units to the PDF page size. It follows the same read and position check as ExtractXdw,
        /// but returns early with a warning, writing nothing, when there is no visible text or the
        /// blocks fail HasPlacedText.
        /// </summary>
        public PageLayer AddXdwLayer(DocuWorksPage aPage, PdfPage aPdfPage)
        {
            if (mDisposed) throw new ObjectDisposedException("TextRecognizer");
            if (aPage == null) throw new ArgumentNullException("aPage");
            if (aPdfPage == null) throw new ArgumentNullException("aPdfPage");

            Stopwatch lClock = Stopwatch.StartNew();
            XdwPageChars lRead = ReadXdw(aPage);
            PageLayer lResult = new PageLayer
            {
                Width = TextLayer.Round2(lRead.Width),
                Height = TextLayer.Round2(lRead.Height),
                Warnings = new List<TextWarning>(),
                Chars = lRead.Visible,
                Placed = lRead.Placed
            };

            if (lRead.Visible == 0)
            {
                lResult.Warnings.Add(new TextWarning { Code = TextWarningCode.NoText, Message = "ページにテキストがありません（イメージのページなど）。" });
                lResult.ElapsedMilliseconds = lClock.ElapsedMilliseconds;
                return lResult;
            }

            // The grouped blocks serve only the position check; AddTextLayer builds the layer from
            // the raw characters.
            PdfPageText lParsed = lRead.Chars.Count > 0 ? mSession.BuildText(lRead.Chars, null) : null;
            if (!HasPlacedText(lParsed != null ? TextLayer.Blocks(lParsed.Blocks, null) : new List<TextBlock>(), lRead.Width, lRead.Height))
            {
                lResult.Warnings.Add(new TextWarning
                {
                    Code = TextWarningCode.NoPosition,
                    Count = lResult.Chars,
                    Message = "テキストを持っていますが、字の位置が取れないため、文字の層を書きませんでした" +
                              "（DocuWorks Printer で作った XDW などで起きます）。"
                });
                lResult.ElapsedMilliseconds = lClock.ElapsedMilliseconds;
                return lResult;
            }

            // The scale maps XDW units to PDF units on each axis. For example, an XDW width of 200
            // and a PDF width of 600 give 3, so a box at X 10 with width 5 is written at X 30 with
            // width 15. A non-positive XDW size leaves that axis unscaled.
            double lScaleX = lRead.Width > 0 ? aPdfPage.Width / lRead.Width : 1;
            double lScaleY = lRead.Height > 0 ? aPdfPage.Height / lRead.Height : 1;
            PdfTextLayerResult lWritten = aPdfPage.AddTextLayer(Scale(lRead.Chars, lScaleX, lScaleY));

            lResult.ScaleX = lScaleX;
            lResult.ScaleY = lScaleY;
            lResult.Written = lWritten.Chars;
            lResult.Spaces = lWritten.Spaces;
            lResult.Blocks = lWritten.Blocks;

            // Spaces are excluded from Placed, so only non-space characters without a box are
            // reported here.
            int lUnplaced = lResult.Chars - lResult.Placed;
            if (lUnplaced > 0)
            {
                lResult.Warnings.Add(new TextWarning
                {
                    Code = TextWarningCode.UnplacedChars,
                    Count = lUnplaced,
                    Message = lUnplaced + " 字は位置が取れないため、文字の層に入れませんでした（cp932 に無い字など）。"
                });
            }
            lResult.ElapsedMilliseconds = lClock.ElapsedMilliseconds;
            return lResult;
        }

        /// <summary>
        /// Reads text from the image at aImagePath with OCR and returns blocks in page units of
        /// aWidth by aHeight. The page size must be positive, and NaN fails that check too.
        /// Availability is checked before the clock starts, so a missing OCR setup throws before
        /// the image is opened.
        /// </summary>
        public PageText Ocr(string aImagePath, double aWidth, double aHeight, IList<TextRegion> aRegions = null, OcrPageOptions aOptions = null)
        {
            if (mDisposed) throw new ObjectDisposedException("TextRecognizer");
            if (string.IsNullOrEmpty(aImagePath)) throw new ArgumentNullException("aImagePath");
            if (!(aWidth > 0) || !(aHeight > 0)) throw new ArgumentOutOfRangeException("aWidth", "ページの大きさが分かりません。");

            OcrPageOptions lOptions = aOptions ?? new OcrPageOptions();
            OcrClient lClient = lOptions.Client ?? OcrClient.Default;
            CheckOcrAvailable(lClient);
            Stopwatch lClock = Stopwatch.StartNew();

            int lPixelWidth;
            int lPixelHeight;
            // Gives pixels per page unit; for example, a 2480-pixel-wide image of a page 210 wide
            // gives about 11.81. OcrText.Compose uses this to map OCR boxes back to page units.
            ImageSize(aImagePath, out lPixelWidth, out lPixelHeight);
            double lScaleX = lPixelWidth / aWidth;
            double lScaleY = lPixelHeight / aHeight;

            IList<TextRegion> lRegions = aRegions ?? new List<TextRegion>();
            PageText lResult = new PageText
            {
                Source = "OCR",
                Engine = OcrEngineName,
                Version = 2,
                Width = TextLayer.Round2(aWidth),
                Height = TextLayer.Round2(aHeight),
                Blocks = new List<TextBlock>(),
                Regions = new List<TextRegionText>(),
                Warnings = new List<TextWarning>()
            };
            List<TextBlock>[] lRegionBlocks = new List<TextBlock>[lRegions.Count];
            for (int i = 0; i < lRegions.Count; i++) lRegionBlocks[i] = new List<TextBlock>();

            // Only regions with finite numbers that are not outside the page are read; the others
            // keep their empty block list.
            List<int> lPassed = new List<int>();
            for (int i = 0; i < lRegions.Count; i++)
            {
                TextRegion lRegion = lRegions[i];
                if (lRegion == null || !IsFinite(lRegion.X, lRegion.Y, lRegion.Width, lRegion.Height)) continue;
                if (OcrText.OutsidePage(RectOf(lRegion), aWidth, aHeight)) continue;
                lPassed.Add(i);
            }

            // Lets OcrText group OCR symbols with this instance's session.
            TextBuilder lBuild = (chars, options) => mSession.BuildText(chars, options);

            // One whole-page read is made when there are no regions, when WholePage is requested,
            // or in Auto mode when the margin-grown region areas sum to more than half the page.
            // For a 100 by 100 page, regions totalling 6000 give 12000 > 10000 and read the whole
            // page, while exactly 5000 reads each region separately.
            if (lRegions.Count == 0
                || lOptions.Area == OcrAreaMode.WholePage
                || (lOptions.Area == OcrAreaMode.Auto && ReadAreaTotal(lRegions, lPassed, aWidth, aHeight, lOptions.Margin) * 2 > aWidth * aHeight))
            {
                OcrResult lRead = Read(lClient, aImagePath, null, lOptions);
                OcrPageText lAll = OcrText.Compose(lRead, lScaleX, lScaleY, null, false, lBuild);

                lResult.Chars = lResult.Placed = lAll.Symbols;
                if (lAll.Symbols == 0)
                {
                    lResult.Warnings.Add(new TextWarning { Code = TextWarningCode.NoText, Message = "ページに読み取れる文字がありません（白紙のページなど）。" });
                }
                else
                {
                    lResult.Blocks = lAll.Blocks;

                    // Region blocks are cut from the same whole-page read, so regions cost no
                    // further OCR calls, and Chars and Placed count the whole page only.
                    foreach (int i in lPassed)
                    {
                        lRegionBlocks[i] = new List<TextBlock>(
                            OcrText.Compose(lRead, lScaleX, lScaleY, RectOf(lRegions[i]), false, lBuild).Blocks);
                    }
                }
            }
            else
            {
                // Each passing region is read on its own with a margin-grown crop, and counts are
                // summed per region, so symbols in overlapping regions are counted once per
                // region. With no passing region no OCR runs, Chars stays 0, and no NoText warning
                // is added.
                foreach (int i in lPassed)
                {
                    double[] lBox = RectOf(lRegions[i]);
                    OcrResult lRead = Read(lClient, aImagePath, OcrText.ReadArea(lBox, aWidth, aHeight, lScaleX, lScaleY, lOptions.Margin), lOptions);
                    OcrPageText lOne = OcrText.Compose(lRead, lScaleX, lScaleY, lBox, false, lBuild);
                    lResult.Chars += lOne.Symbols;
                    lResult.Placed += lOne.Symbols;
                    lRegionBlocks[i] = new List<TextBlock>(lOne.Blocks);
                }
            }

            for (int i = 0; i < lRegions.Count; i++)
            {
                lResult.Regions.Add(new TextRegionText { Region = lRegions[i], Blocks = lRegionBlocks[i] });
            }
            lResult.ElapsedMilliseconds = lClock.ElapsedMilliseconds;
            return lResult;
        }

        /// <summary>
        /// Throws InvalidOperationException when the OS is not 64-bit or the client reports it is
        /// not available; a null client means OcrClient.Default.
        /// </summary>
        public static void CheckOcrAvailable(OcrClient aClient)
        {
            OcrClient lClient = aClient ?? OcrClient.Default;
            if (!Environment.Is64BitOperatingSystem)
            {
                throw new InvalidOperationException("OCR を使うには 64 ビットの Windows が必要です。");
            }
            if (!lClient.Available)
            {
                throw new InvalidOperationException(
                    "OCR の部品がありません（" + "BelvoRo.Ocr" + "\\" + "BelvoRo.Ocr.Module.exe"
                    + " と PaddleOCR のモデル）。 フォルダ: " + lClient.Folder);
            }
        }

        /// <summary>
        /// aRegion is the pixel crop from OcrText.ReadArea, or null for the whole image. A null
        /// result throws with the client's LastError when one is set, and a result not marked Ok
        /// throws with its Error text, so callers only ever receive a successful read.
        /// </summary>
        private static OcrResult Read(OcrClient aClient, string aImagePath, int[] aRegion, OcrPageOptions aOptions)
        {
            OcrResult lRead = aClient.Recognize(aImagePath, aRegion, aOptions.TimeoutMilliseconds, false, 300);
            if (lRead == null) throw new InvalidOperationException(aClient.LastError ?? "OCR の子が答えませんでした。");
            if (!lRead.Ok) throw new InvalidOperationException("OCR で読み取れませんでした。 " + lRead.Error);
            return lRead;
        }

        /// <summary>
        /// Gets the pixel size by loading the image through System.Drawing without validating the
        /// image data; the file is open only for this call.
        /// </summary>
        private static void ImageSize(string aImagePath, out int aWidth, out int aHeight)
        {
            using (System.IO.FileStream lStream = System.IO.File.OpenRead(aImagePath))
            using (System.Drawing.Image lImage = System.Drawing.Image.FromStream(lStream, false, false))
            {
                aWidth = lImage.Width;
                aHeight = lImage.Height;
            }
        }

        private static double[] RectOf(TextRegion aRegion)
        {
            return new[] { aRegion.X, aRegion.Y, aRegion.Width, aRegion.Height };
        }

        /// <summary>
        /// Sums the area of each passing region after growing it by aMargin on every side and
        /// clipping it to the page; a region that clips to nothing adds 0, and overlaps are counted
        /// once per region. For example, a 10 by 10 region at (0,0) with margin 2 on a 100 by 100
        /// page becomes 0..12 by 0..12 and adds 144.
        /// </summary>
        private static double ReadAreaTotal(IList<TextRegion> aRegions, List<int> aPassed, double aW, double aH, double aMargin)
        {
            double lTotal = 0;
            foreach (int i in aPassed)
            {
                TextRegion lR = aRegions[i];
                double lLeft = Math.Max(0, lR.X - aMargin), lTop = Math.Max(0, lR.Y - aMargin);
                double lRight = Math.Min(aW, lR.X + lR.Width + aMargin);
                double lBottom = Math.Min(aH, lR.Y + lR.Height + aMargin);
                if (lRight > lLeft && lBottom > lTop) lTotal += (lRight - lLeft) * (lBottom - lTop);
            }
            return lTotal;
        }

        /// <summary>
        /// The integer page sizes from the page info are divided by 100 to give the page units that
        /// every box uses. A page with no visible text returns early with an empty character list
        /// and Placed 0.
        /// </summary>
        private static XdwPageChars ReadXdw(DocuWorksPage aPage)
        {
            aPage.ClearInfo();
            DocuWorksAPI.XDW_PAGE_INFO_EX lInfo = aPage.Info;
            string lText = aPage.Text ?? "";

            XdwPageChars lRead = new XdwPageChars
            {
                Width = lInfo.Width.Value / 100.0,
                Height = lInfo.Height.Value / 100.0,
                Visible = XdwText.VisibleCount(lText),
                Chars = new List<PdfTextChar>()
            };
            if (lRead.Visible == 0) return lRead;

            int lUnplaced;
            XdwText.RawChars lRaw = XdwText.Raw(aPage, lText);
            List<PdfTextChar> lHorizontal = XdwText.Capped(lRaw, 0, out lUnplaced);
            double lPageAngle;
            List<PdfTextChar> lChars = lHorizontal;
            // Boxes are first capped as horizontal text. Only when the page's Degree is not a
            // multiple of 360 and ReadingAngle finds a dominant direction other than rightward are
            // they capped again for that angle, with each character tagged with it.
            if (Convert.ToInt32(lInfo.Degree.Value) % 360 != 0 && ReadingAngle(lHorizontal, out lPageAngle))
            {
                lChars = XdwText.Capped(lRaw, lPageAngle, out lUnplaced);
                foreach (PdfTextChar lC in lChars) lC.Angle = lPageAngle;
            }

            // The count from Capped is not used here; Placed counts only kept characters that are
            // not whitespace, in the same way Visible skips whitespace.
            foreach (PdfTextChar lChar in lChars)
            {
                if (!XdwText.IsSpace(lChar.Text)) lRead.Placed++;
            }
            lRead.Chars = lChars;
            return lRead;
        }

        /// <summary>
        /// Returns new characters with the same text and angle instead of changing aChars, so
        /// lRead.Chars stays in XDW units.
        /// </summary>
        private static List<PdfTextChar> Scale(List<PdfTextChar> aChars, double aScaleX, double aScaleY)
        {
            List<PdfTextChar> lResult = new List<PdfTextChar>(aChars.Count);
            foreach (PdfTextChar lChar in aChars)
            {
                PdfRect lBox = lChar.Box;
                lResult.Add(new PdfTextChar(lChar.Text,
                    new PdfRect(lBox.X * aScaleX, lBox.Y * aScaleY, lBox.Width * aScaleX, lBox.Height * aScaleY))
                { Angle = lChar.Angle });
            }
            return lResult;
        }

        /// <summary>
        /// Returns true for no blocks or a non-positive page size, so those cases never raise a
        /// NoPosition warning. Otherwise a block counts as reasonable when it is at most half the
        /// page in both width and height, and at least half of all blocks must be reasonable; with
        /// 4 blocks, 2 reasonable pass and 1 fails.
        /// </summary>
        public static bool HasPlacedText(IList<TextBlock> aBlocks, double aWidth, double aHeight)
        {
            if (aBlocks == null || aBlocks.Count == 0 || aWidth <= 0 || aHeight <= 0) return true;

            int lReasonable = 0;
            foreach (TextBlock lBlock in aBlocks)
            {
                if (lBlock.Width <= aWidth * 0.5 && lBlock.Height <= aHeight * 0.5) lReasonable++;
            }
            return lReasonable * 2 >= aBlocks.Count;
        }

        /// <summary>
        /// Guesses the reading direction from consecutive non-space characters. Each pair whose
        /// centres lie within twice the larger box side on both axes votes by its larger offset:
        /// right (0), positive Y (1), left (2) or negative Y (3). Whitespace breaks the chain, and
        /// ties go to the lower index. It returns false when rightward wins or there are no votes;
        /// otherwise the angle is the winner times 90. For example, centres stepping +12 in Y with
        /// 10-wide boxes vote for 1 and give 90.
        /// </summary>
        public static bool ReadingAngle(IList<PdfTextChar> aChars, out double aAngle)
        {
            aAngle = 0;
            int[] lVotes = new int[4];
            PdfTextChar lPrevious = null;
            foreach (PdfTextChar lChar in aChars)
            {
                if (XdwText.IsSpace(lChar.Text))
                {
                    lPrevious = null;
                    continue;
                }

                if (lPrevious != null)
                {
                    PdfRect lA = lPrevious.Box;
                    PdfRect lB = lChar.Box;
                    double lDeltaX = (lB.X + lB.Width / 2) - (lA.X + lA.Width / 2);
                    double lDeltaY = (lB.Y + lB.Height / 2) - (lA.Y + lA.Height / 2);
                    double lSize = Math.Max(Math.Max(lA.Width, lA.Height), Math.Max(lB.Width, lB.Height));

                    if (lSize > 0 && Math.Abs(lDeltaX) + Math.Abs(lDeltaY) > 0 &&
                        Math.Abs(lDeltaX) <= lSize * 2 && Math.Abs(lDeltaY) <= lSize * 2)
                    {
                        if (Math.Abs(lDeltaX) >= Math.Abs(lDeltaY))
                        {
                            lVotes[lDeltaX > 0 ? 0 : 2]++;
                        }
                        else
                        {
                            lVotes[lDeltaY > 0 ? 1 : 3]++;
                        }
                    }
                }
                lPrevious = lChar;
            }

            int lBest = 0;
            for (int i = 1; i < 4; i++)
            {
                if (lVotes[i] > lVotes[lBest]) lBest = i;
            }
            if (lBest == 0 || lVotes[lBest] == 0) return false;
            aAngle = lBest * 90;
            return true;
        }

        private static bool IsFinite(params double[] aValues)
        {
            foreach (double lValue in aValues)
            {
                if (double.IsNaN(lValue) || double.IsInfinity(lValue)) return false;
            }
            return true;
        }

        /// <summary>
        /// Only the first call disposes the session; later calls do nothing.
        /// </summary>
        public void Dispose()
        {
            if (mDisposed) return;
            mDisposed = true;
            mSession.Dispose();
        }

        /// <summary>
        /// Visible counts non-space characters in the page text and Placed counts non-space
        /// characters that got a box, so their difference is the unplaced count in the warnings;
        /// Width and Height are in page units.
        /// </summary>
        private sealed class XdwPageChars
        {
            public double Width;
            public double Height;
            public int Visible;
            public List<PdfTextChar> Chars;
            public int Placed;
        }
    }
}
