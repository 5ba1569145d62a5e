/*
 * Exposes a command-style front end over a PDF session: Execute takes a command name and a
 * DataClass of parameters and returns a DataClass that always carries "resultCode" and "message",
 * with extra threads or values on success. Stateless commands (image conversion, merging) open and
 * dispose their own documents. The keyed commands work on documents that Open has put into a
 * shared registry, and those documents stay open until Close, CloseAll, Forget or Dispose. Each
 * command validates its inputs in a fixed order, and each failed check returns its own numbered
 * result code. Exceptions that mean the PDF module is gone are the only ones let through to the
 * caller; all others become result code -1.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using BelvoRo.Data;

namespace BelvoRo.Pdf2.Compat
{
	/// <summary>
	/// Must be created before any command and disposed once at the end; every keyed command relies
	/// on the registry in mPdfFiles.
	/// </summary>
	internal sealed class CompatModule : IDisposable
	{
		/// <summary>
		/// Passed as WaitMilliseconds to every session open that gives options; the reopen of the
		/// merge work file in MergeFiles passes null instead.
		/// </summary>
		private const int OpenWaitMilliseconds = 3000;

		/// <summary>
		/// Format string with one placeholder, {0}, which receives the key that the caller asked
		/// for; the keyed commands share it.
		/// </summary>
		private const string KeyNotFoundMessage = "指定されたキーのPDFファイルは見つかりません。キーが間違っている、指定のキーでPDFファイルをオープンしていない、などが考えられます。 キー: {0}";

		private readonly PdfSession mSession;

		/// <summary>
		/// Called as (done, total) so that the caller can show progress; each operation reports 0
		/// first and a full count last.
		/// </summary>
		private readonly Action<int, int> mWriteProgress;

		/// <summary>
		/// Invoked once when each render or image-to-PDF operation starts, so each operation picks
		/// up the token that is current at that moment.
		/// </summary>
		private readonly Func<CancellationToken> mCancellationToken;

		/// <summary>
		/// Registry of open documents by caller-chosen key; Open adds entries, and Close, CloseAll,
		/// Forget and Dispose remove them.
		/// </summary>
		private readonly Dictionary<string, PdfFile> mPdfFiles = new Dictionary<string, PdfFile>();

		/// <summary>
		/// Builds the session from the options right away; the two callbacks are only stored here
		/// and are used later by the commands.
		/// </summary>
		public CompatModule(PdfOptions options, Action<int, int> writeProgress, Func<CancellationToken> cancellationToken)
		{
			mSession = new PdfSession(options);
			mWriteProgress = writeProgress;
			mCancellationToken = cancellationToken;
		}

		/// <summary>
		/// Disposes the session and then drops the registry; the entries never go through
		/// ClosePdfFile, so no auto-save runs here.
		/// </summary>
		public void Dispose()
		{
			mSession.Dispose();
			mPdfFiles.Clear();
		}

		/// <summary>
		/// Empties the registry without saving or disposing the documents, so later keyed commands
		/// report their keys as not found.
		/// </summary>
		public void Forget()
		{
			mPdfFiles.Clear();
		}

		/// <summary>
		/// Command names match exactly, with case significant; each handler builds its own result
		/// object.
		/// </summary>
		public DataClass Execute(string command, DataClass paramData)
		{
			switch (command)
			{
				case "ConvertToImage":
					return ConvertToImage(paramData);
				case "ConvertPageToImage":
					return ConvertPageToImage(paramData);
				case "ConvertFromImage":
					return ConvertFromImage(paramData);
				case "GetPdfInfos":
					return GetPdfInfos(paramData);
				case "Open":
					return Open(paramData);
				case "Close":
					return Close(paramData);
				case "CloseAll":
					return CloseAll(paramData);
				case "ExtractText":
					return ExtractText(paramData);
				case "SplitPages":
					return SplitPages(paramData);
				case "MergeFiles":
					return MergeFiles(paramData);
				case "RemovePages":
					return RemovePages(paramData);
				case "GetDocumentInfo":
					return GetDocumentInfo(paramData);
				case "GetDocumentProperties":
					return GetDocumentProperties(paramData);
				case "SetDocumentProperties":
					return SetDocumentProperties(paramData);
				case "RemoveDocumentProperties":
					return RemoveDocumentProperties(paramData);
				// An unknown command gets the same -1 shape as an unexpected exception, but with
				// an empty "ex" value.
				default:
					DataClass resultData = new DataClass();
					resultData.AddData("-1", "resultCode");
					resultData.AddData("対応していないコマンドです。 " + command, "message");
					resultData.AddData("", "ex");
					return resultData;
			}
		}

		/// <summary>
		/// Renders every page of a PDF file given by path to TIFF files named after the page number
		/// in the output folder, returning the list of written paths in page order.
		/// </summary>
		private DataClass ConvertToImage(DataClass paramData)
		{
			DataClass resultData = new DataClass();
			try
			{
				string inputPdfFileName = string.Empty;
				if (IsString(paramData, "inputPdfFileName"))
				{
					inputPdfFileName = paramData.DataValue("inputPdfFileName");
				}
				else
				{
					return Error(resultData, "1", "入力PDFファイル名を指定してください。パラメーター: inputPdfFileName");
				}
				string outputImageFolderName = string.Empty;
				if (IsString(paramData, "outputImageFolderName"))
				{
					outputImageFolderName = paramData.DataValue("outputImageFolderName");
				}
				else
				{
					return Error(resultData, "2", "出力イメージフォルダー名を指定してください。パラメーター: outputImageFolderName");
				}
				// DPI defaults to 144; a given value must parse as a float within 10 to 600, so
				// for example "5" or "abc" gives code 3.
				float dpi = 144f;
				if (IsString(paramData, "dpi"))
				{
					string dpiText = paramData.DataValue("dpi");
					// The negated comparisons also reject NaN, since every comparison with NaN is
					// false.
					if (!float.TryParse(dpiText, out dpi) || !(10f <= dpi) || !(dpi <= 600f))
					{
						return Error(resultData, "3", "DPIは10～600の範囲で指定してください。 dpi: " + dpiText);
					}
				}
				bool smoothText = ReadSwitch(paramData, "smoothText");
				bool smoothImage = ReadSwitch(paramData, "smoothImage");
				bool smoothPath = ReadSwitch(paramData, "smoothPath");
				// An empty or whitespace folder name skips creation, and the files then go
				// relative to the current directory.
				if (!string.IsNullOrWhiteSpace(outputImageFolderName) && !Directory.Exists(outputImageFolderName))
				{
					try
					{
						Directory.CreateDirectory(outputImageFolderName);
					}
					catch
					{
						return Error(resultData, "4", "出力イメージフォルダーの作成に失敗しました。 " + outputImageFolderName);
					}
				}
				DataClass convertedImageFileNames = new DataClass();
				PdfDocument document;
				// Opened read-only and disposed below, so this command never touches the registry.
				try
				{
					document = mSession.Open(inputPdfFileName, PdfOpenMode.ReadOnly, new PdfOpenOptions
					{
						WaitMilliseconds = OpenWaitMilliseconds
					});
				}
				catch (PdfException ex) when (!IsModuleLost(ex))
				{
					return Unexpected("PDFファイルのオープン(PDFium)に失敗しました。", ex);
				}
				// The finally block disposes the document on success, on cancellation and on any
				// exception from rendering.
				try
				{
					int pageCount = document.Pages.Count;
					// Totals are page counts, so a 7-page file reports 0/7 first and 7/7 when
					// RenderToTiff finishes.
					mWriteProgress(0, pageCount);
					List<string> fileNames = RenderToTiff(document, Enumerable.ToList(Enumerable.Range(1, pageCount)), outputImageFolderName, dpi, smoothText, smoothImage, smoothPath, delegate(int done)
					{
						mWriteProgress(done, pageCount);
					});
					// A null list from RenderToTiff means the token was cancelled; files already
					// written stay on disk.
					if (fileNames == null)
					{
						return Error(resultData, "5", "キャンセルされました。");
					}
					foreach (string fileName in fileNames)
					{
						convertedImageFileNames.AddData(fileName, "");
					}
				}
				finally
				{
					// The null-conditional is only defensive, since document was assigned in the
					// try above.
					document?.Dispose();
				}
				resultData.AddData("0", "resultCode");
				resultData.AddData("", "message");
				resultData.SetThread("convertedImageFileNames", convertedImageFileNames);
			}
			catch (Exception ex) when (!IsModuleLost(ex))
			{
				return Unexpected(ex);
			}
			return resultData;
		}

		/// <summary>
		/// Renders a chosen set of pages of a registered document to TIFF, returning each path
		/// keyed by its page number together with the source file name and page count.
		/// </summary>
		private DataClass ConvertPageToImage(DataClass paramData)
		{
			DataClass resultData = new DataClass();
			try
			{
				if (!IsString(paramData, "key"))
				{
					return Error(resultData, "1", "キーを指定してください。 パラメーター: key");
				}
				string key = paramData.DataValue("key");
				// The key must already be registered by Open; the document stays open after this
				// command.
				if (!mPdfFiles.ContainsKey(key))
				{
					return Error(resultData, "2", string.Format(KeyNotFoundMessage, key));
				}
				PdfFile pdfFile = mPdfFiles[key];
				PdfDocument document = pdfFile.Document;
				string outputImageFolderName = string.Empty;
				if (IsString(paramData, "outputImageFolderName"))
				{
					outputImageFolderName = paramData.DataValue("outputImageFolderName");
				}
				else
				{
					return Error(resultData, "4", "出力イメージフォルダー名を指定してください。パラメーター: outputImageFolderName");
				}
				if (!paramData.Exists("page"))
				{
					return Error(resultData, "5", "ページを指定してください。 パラメーター: page");
				}
				string page = paramData.DataValue("page");
				int pageCount = document.Pages.Count;
				// A dictionary used as a set removes duplicate pages, so "1,1-2" selects pages 1
				// and 2 once each.
				Dictionary<int, bool> targetPages = new Dictionary<int, bool>();
				try
				{
					// Parse yields zero-based indexes, stored here as one-based page numbers; any
					// parse error text is returned as code 6.
					foreach (int index in PdfPageSelection.Parse(page, pageCount)) targetPages[index + 1] = true;
				}
				catch (Exception ex)
				{
					return Error(resultData, "6", ex.Message);
				}
				// An empty selection, for example one that lies wholly past the last page, gives
				// code 7 instead of an empty success.
				if (targetPages.Count < 1)
				{
					return Error(resultData, "7", string.Format("指定されたページはPDFファイルのページ範囲外です。 ページ: {0}  PDFファイルのページ数: {1}", page, pageCount));
				}
				float dpi = 144f;
				if (IsString(paramData, "dpi"))
				{
					string dpiText = paramData.DataValue("dpi");
					if (!float.TryParse(dpiText, out dpi) || !(10f <= dpi) || !(dpi <= 600f))
					{
						return Error(resultData, "8", "DPIは10～600の範囲で指定してください。 dpi: " + dpiText);
					}
				}
				bool smoothText = ReadSwitch(paramData, "smoothText");
				bool smoothImage = ReadSwitch(paramData, "smoothImage");
				bool smoothPath = ReadSwitch(paramData, "smoothPath");
				if (!string.IsNullOrWhiteSpace(outputImageFolderName) && !Directory.Exists(outputImageFolderName))
				{
					try
					{
						Directory.CreateDirectory(outputImageFolderName);
					}
					catch
					{
						return Error(resultData, "9", "出力イメージフォルダーの作成に失敗しました。 " + outputImageFolderName);
					}
				}
				DataClass convertedImageFileNames = new DataClass();
				mWriteProgress(0, targetPages.Count);
				// Filtering 1..pageCount puts the pages in ascending order whatever the input
				// order, so "5,2" renders 2 then 5.
				List<int> pageNos = Enumerable.ToList(Enumerable.Where<int>(Enumerable.Range(1, pageCount), targetPages.ContainsKey));
				List<string> fileNames = RenderToTiff(document, pageNos, outputImageFolderName, dpi, smoothText, smoothImage, smoothPath, delegate(int done)
				{
					mWriteProgress(done, targetPages.Count);
				});
				if (fileNames == null)
				{
					return Error(resultData, "10", "キャンセルされました。");
				}
				// fileNames is built from pageNos in the same order, so index i pairs each path
				// with its page number as the key.
				for (int i = 0; i < pageNos.Count; i++)
				{
					convertedImageFileNames.AddData(fileNames[i], pageNos[i].ToString());
				}
				resultData.AddData("0", "resultCode");
				resultData.AddData("", "message");
				resultData.AddData(pdfFile.FileName, "pdfFileName");
				resultData.AddData(pageCount.ToString(), "pageCount");
				resultData.SetThread("convertedImageFileNames", convertedImageFileNames);
			}
			catch (Exception ex) when (!IsModuleLost(ex))
			{
				return Unexpected(ex);
			}
			return resultData;
		}

		/// <summary>
		/// Returns one path per page, in the order of pageNos, or null when the render was
		/// cancelled.
		/// </summary>
		private List<string> RenderToTiff(PdfDocument document, List<int> pageNos, string outputImageFolderName, float dpi, bool smoothText, bool smoothImage, bool smoothPath, Action<int> progress)
		{
			// Names are "{pageNo}.tiff" under the folder, so pages [2, 5] in "out" give out\2.tiff
			// and out\5.tiff; existing files are overwritten.
			List<string> fileNames = Enumerable.ToList(Enumerable.Select(pageNos, (int pageNo) => Path.Combine(outputImageFolderName, $"{pageNo}.tiff")));
			if (pageNos.Count == 0)
			{
				return fileNames;
			}
			// The render call takes a directory, so it is taken from the full path of the first
			// name, which resolves an empty folder name to the current directory.
			string directory = Path.GetDirectoryName(Path.GetFullPath(fileNames[0]));
			PdfRenderOptions options = new PdfRenderOptions
			{
				Dpi = dpi,
				SmoothText = smoothText,
				SmoothImage = smoothImage,
				SmoothPath = smoothPath,
				Format = PdfRenderFormat.Tiff,
				Overwrite = true,
				Progress = new ProgressTo(delegate(PdfProgress p)
				{
					progress((int)p.Done);
				}),
				CancellationToken = mCancellationToken()
			};
			try
			{
				// The render API takes zero-based indexes, so page 2 is passed as 1.
				document.RenderPages(Enumerable.Select(pageNos, (int pageNo) => pageNo - 1), directory, options);
			}
			catch (PdfException ex) when (ex.Code == PdfErrorCode.Canceled)
			{
				// Cancellation is turned into null so that each caller can map it to its own
				// result code; other PdfExceptions go up.
				return null;
			}
			// A final report of the full count is sent even if the library's last progress report
			// fell short.
			progress(pageNos.Count);
			return fileNames;
		}

		/// <summary>
		/// Builds one PDF from a list of image files, with an optional grayscale conversion at a
		/// given JPEG quality.
		/// </summary>
		private DataClass ConvertFromImage(DataClass paramData)
		{
			DataClass resultData = new DataClass();
			try
			{
				List<string> inputImageFileNames = new List<string>();
				// Only string items of the array are taken, in key order; other items are skipped
				// without error.
				if (paramData.Exists("inputImageFileNames") && paramData.DataType("inputImageFileNames") == DataClass.eDataType.Array)
				{
					DataClass fileNamesData = paramData.Thread("inputImageFileNames");
					foreach (string itemKey in fileNamesData.Key)
					{
						if (fileNamesData.DataType(itemKey) == DataClass.eDataType.String)
						{
							inputImageFileNames.Add(fileNamesData.DataValue(itemKey));
						}
					}
				}
				if (inputImageFileNames.Count == 0)
				{
					return Error(resultData, "1", "入力イメージファイル名リストを指定してください。パラメーター: inputImageFileNames");
				}
				// Every image must exist before anything is written, so one missing file gives
				// code 2 and no output.
				foreach (string inputImageFileName in inputImageFileNames)
				{
					if (!File.Exists(inputImageFileName))
					{
						return Error(resultData, "2", "入力イメージファイルが存在しません。 " + inputImageFileName);
					}
				}
				string outputPdfFileName = string.Empty;
				if (IsString(paramData, "outputPdfFileName"))
				{
					outputPdfFileName = paramData.DataValue("outputPdfFileName");
				}
				else
				{
					return Error(resultData, "3", "出力PDFファイル名を指定してください。パラメーター: outputPdfFileName");
				}
				bool grayScale = ReadSwitch(paramData, "grayScale");
				// Quality defaults to 75 and must be an integer from 0 to 100 when it is given,
				// even if grayScale is off.
				int jpegQuality = 75;
				if (IsString(paramData, "grayScaleJpegQuality"))
				{
					string jpegQualityText = paramData.DataValue("grayScaleJpegQuality");
					if (!int.TryParse(jpegQualityText, out jpegQuality) || 0 > jpegQuality || jpegQuality > 100)
					{
						return Error(resultData, "4", "グレースケールjpegの品質は0～100の範囲で指定してください。 grayScaleJpegQuality: " + jpegQualityText);
					}
				}
				// A bare file name gives an empty directory and skips creation; a failure to
				// create the directory is caught as an unexpected error.
				string directoryName = Path.GetDirectoryName(outputPdfFileName);
				if (0 < directoryName.Length && !Directory.Exists(directoryName))
				{
					Directory.CreateDirectory(directoryName);
				}
				// Progress here passes on the library's own done and total counts rather than a
				// page count.
				PdfImageOptions options = new PdfImageOptions
				{
					GrayScale = grayScale,
					JpegQuality = jpegQuality,
					Progress = new ProgressTo(delegate(PdfProgress p)
					{
						mWriteProgress((int)p.Done, (int)p.Total);
					}),
					CancellationToken = mCancellationToken()
				};
				// Overwrite replaces an existing output file; a cancelled run returns code 5.
				try
				{
					mSession.CreateFromImages(outputPdfFileName, inputImageFileNames, options, new PdfSaveOptions
					{
						Overwrite = true
					});
				}
				catch (PdfException ex) when (ex.Code == PdfErrorCode.Canceled)
				{
					return Error(resultData, "5", "キャンセルされました。");
				}
				// Reports completion as image count over image count, so three images end at 3/3.
				mWriteProgress(inputImageFileNames.Count, inputImageFileNames.Count);
				resultData.AddData("0", "resultCode");
				resultData.AddData("", "message");
			}
			catch (Exception ex) when (!IsModuleLost(ex))
			{
				return Unexpected(ex);
			}
			return resultData;
		}

		/// <summary>
		/// Lists every registered document as key to file name, ordered by key; it cannot fail on
		/// input, so it ignores paramData.
		/// </summary>
		private DataClass GetPdfInfos(DataClass paramData)
		{
			DataClass resultData = new DataClass();
			try
			{
				resultData.AddData("0", "resultCode");
				resultData.AddData("", "message");
				DataClass pdfInfos = resultData.CreateThread("pdfInfos");
				// Sorting gives a stable order, since Dictionary enumeration order is not defined.
				foreach (KeyValuePair<string, PdfFile> pair in mPdfFiles.OrderBy((KeyValuePair<string, PdfFile> a) => a.Key))
				{
					pdfInfos.AddData(pair.Value.FileName, pair.Key);
				}
			}
			catch (Exception ex) when (!IsModuleLost(ex))
			{
				return Unexpected(ex);
			}
			return resultData;
		}

		/// <summary>
		/// Registers a PDF under a key, opened read-write so that later commands can change it and
		/// Close can save it.
		/// </summary>
		private DataClass Open(DataClass paramData)
		{
			DataClass resultData = new DataClass();
			try
			{
				// pdfFileName only has to exist, not be of string type, unlike key checks in other
				// commands.
				if (!paramData.Exists("pdfFileName"))
				{
					return Error(resultData, "1", "PDFファイル名を指定してください。パラメーター: pdfFileName");
				}
				string pdfFileName = paramData.DataValue("pdfFileName");
				string key = (paramData.Exists("key") ? paramData.DataValue("key") : string.Empty);
				if (string.IsNullOrWhiteSpace(key))
				{
					return Error(resultData, "2", "キーを指定してください。パラメーター: key");
				}
				if (!File.Exists(pdfFileName))
				{
					return Error(resultData, "3", "指定されたPDFファイルが存在しません。PDFファイル名: " + pdfFileName);
				}
				// A file already open under any key, even the same key, is refused with code 4;
				// the file name comparison ignores case through ToLower.
				foreach (PdfFile pdfFile in mPdfFiles.Values)
				{
					if (pdfFile.FileName.ToLower() == pdfFileName.ToLower())
					{
						return Error(resultData, "4", "指定されたキーのPDFファイルは既にオープンされています。キー: " + key + " PDFファイル名: " + pdfFileName);
					}
				}
				// Reusing a key closes its previous document first; AutoSave is still at its
				// default of true, so pending changes are saved.
				if (mPdfFiles.ContainsKey(key))
				{
					try
					{
						try
						{
							ClosePdfFile(mPdfFiles[key]);
						}
						catch (Exception ex) when (!IsModuleLost(ex))
						{
							return Error(resultData, "5", "指定されたキーのPDFファイルのクローズに失敗しました。キー: " + key + "\n" + ex.Message);
						}
					}
					finally
					{
						// The old entry is removed even when closing fails, so the key is free
						// again after a code 5 result.
						mPdfFiles.Remove(key);
					}
				}
				// If this open fails the key stays unregistered, because the old entry was already
				// removed above.
				try
				{
					mPdfFiles[key] = new PdfFile(mSession.Open(pdfFileName, PdfOpenMode.ReadWrite, new PdfOpenOptions
					{
						WaitMilliseconds = OpenWaitMilliseconds
					}), pdfFileName);
				}
				catch (PdfException ex) when (!IsModuleLost(ex))
				{
					// Library errors go through OpenFailureMessage; both catch blocks use code 6
					// and let module-lost errors pass.
					return Error(resultData, "6", OpenFailureMessage(ex, pdfFileName));
				}
				catch (Exception ex) when (!IsModuleLost(ex))
				{
					return Error(resultData, "6", ex.Message);
				}
				resultData.AddData("0", "resultCode");
				resultData.AddData("", "message");
			}
			catch (Exception ex) when (!IsModuleLost(ex))
			{
				return Unexpected(ex);
			}
			return resultData;
		}

		/// <summary>
		/// Folds file-level errors into one message that names the path, and format or password
		/// errors into a second fixed message; any other code passes the exception's own text
		/// through.
		/// </summary>
		private static string OpenFailureMessage(PdfException ex, string pdfFileName)
		{
			switch (ex.Code)
			{
				case PdfErrorCode.FileNotFound:
				case PdfErrorCode.FileAccessDenied:
				case PdfErrorCode.FileLocked:
				case PdfErrorCode.FileOpenTimeout:
					return "ファイルオープンに失敗しました。指定された値 [" + pdfFileName + "]";
				case PdfErrorCode.InvalidPdf:
				case PdfErrorCode.PasswordRequired:
				case PdfErrorCode.PdfiumLoadFailed:
				case PdfErrorCode.PdfiumFormatError:
				case PdfErrorCode.PdfiumPasswordError:
					return "PDFファイルのオープン(PDFium)に失敗しました。";
				default:
					return ex.Message;
			}
		}

		/// <summary>
		/// Closes one registered document, saving it first unless autoSave turns that off.
		/// </summary>
		private DataClass Close(DataClass paramData)
		{
			DataClass resultData = new DataClass();
			try
			{
				string key = (paramData.Exists("key") ? paramData.DataValue("key") : string.Empty);
				if (string.IsNullOrWhiteSpace(key))
				{
					return Error(resultData, "1", "キーを指定してください。パラメーター: key");
				}
				// Any value other than "0", "false" or "off" leaves auto-save on, as does a
				// missing parameter.
				bool autoSave = ReadAutoSave(paramData);
				if (mPdfFiles.ContainsKey(key))
				{
					try
					{
						try
						{
							mPdfFiles[key].AutoSave = autoSave;
							ClosePdfFile(mPdfFiles[key]);
						}
						catch (Exception ex) when (!IsModuleLost(ex))
						{
							return Error(resultData, "3", "指定されたキーのPDFファイルのクローズに失敗しました。キー: " + key + "\n" + ex.Message);
						}
					}
					finally
					{
						// Removal happens in finally, so a failed close (code 3) still unregisters
						// the key.
						mPdfFiles.Remove(key);
					}
				}
				else
				{
					return Error(resultData, "2", "指定されたキーのPDFファイルは見つかりません。キーが間違っている、指定のキーでPDFファイルをオープンしていない、などが考えられます。キー: " + key);
				}
				resultData.AddData("0", "resultCode");
				resultData.AddData("", "message");
			}
			catch (Exception ex) when (!IsModuleLost(ex))
			{
				return Unexpected(ex);
			}
			return resultData;
		}

		/// <summary>
		/// Closes every registered document, carries on past failures and reports all failed keys
		/// together.
		/// </summary>
		private DataClass CloseAll(DataClass paramData)
		{
			DataClass resultData = new DataClass();
			try
			{
				bool autoSave = ReadAutoSave(paramData);
				List<string> failedKeys = new List<string>();
				// Keys are copied to an array first, because removing entries while enumerating
				// the live Keys collection would throw.
				foreach (string key in Enumerable.ToArray(mPdfFiles.Keys))
				{
					try
					{
						try
						{
							mPdfFiles[key].AutoSave = autoSave;
							ClosePdfFile(mPdfFiles[key]);
						}
						catch (Exception ex) when (!IsModuleLost(ex))
						{
							// A failure only records the key, so the loop still reaches the
							// remaining documents.
							failedKeys.Add(key);
						}
					}
					finally
					{
						// Every entry is removed whether or not its close worked, so the registry
						// is always empty afterwards, barring a module-lost exception.
						mPdfFiles.Remove(key);
					}
				}
				if (0 < failedKeys.Count)
				{
					return Error(resultData, "1", "PDFファイルのクローズに失敗しました。キー: " + string.Join(", ", failedKeys));
				}
				resultData.AddData("0", "resultCode");
				resultData.AddData("", "message");
			}
			catch (Exception ex) when (!IsModuleLost(ex))
			{
				return Unexpected(ex);
			}
			return resultData;
		}

		/// <summary>
		/// Saves and then disposes a registered document; the caller is responsible for removing it
		/// from the registry.
		/// </summary>
		private static void ClosePdfFile(PdfFile pdfFile)
		{
			try
			{
				// A save happens only when auto-save is on and the document reports changes;
				// UpdateModifiedDate false leaves the modification date as it is.
				if (pdfFile.AutoSave && pdfFile.Document.IsModified)
				{
					pdfFile.Document.Save(new PdfSaveOptions
					{
						UpdateModifiedDate = false
					});
				}
			}
			finally
			{
				// Disposal runs in finally, so the document is released even when the save throws.
				pdfFile.Document.Dispose();
			}
		}

		/// <summary>
		/// Extracts text blocks from chosen pages of a registered document, either for whole pages
		/// or for named rectangles given per page range.
		/// </summary>
		private DataClass ExtractText(DataClass paramData)
		{
			DataClass resultData = new DataClass();
			try
			{
				if (!IsString(paramData, "key"))
				{
					return Error(resultData, "1", "キーを指定してください。 パラメーター: key");
				}
				string key = paramData.DataValue("key");
				if (!mPdfFiles.ContainsKey(key))
				{
					return Error(resultData, "2", string.Format(KeyNotFoundMessage, key));
				}
				PdfFile pdfFile = mPdfFiles[key];
				PdfDocument document = pdfFile.Document;
				if (!paramData.Exists("page"))
				{
					return Error(resultData, "4", "ページを指定してください。 パラメーター: page");
				}
				string page = paramData.DataValue("page");
				int pageCount = document.Pages.Count;
				Dictionary<int, bool> targetPages = new Dictionary<int, bool>();
				try
				{
					foreach (int index in PdfPageSelection.Parse(page, pageCount)) targetPages[index + 1] = true;
				}
				catch (Exception ex)
				{
					return Error(resultData, "5", ex.Message);
				}
				// textRects maps each page-range key to its named rectangles; rectPages maps the
				// same key to the set of pages that range covers.
				Dictionary<string, Dictionary<string, TextRect>> textRects = new Dictionary<string, Dictionary<string, TextRect>>();
				Dictionary<string, Dictionary<int, bool>> rectPages = new Dictionary<string, Dictionary<int, bool>>();
				// textRectInfos is expected to be keyed by page-range text such as "1-3", each
				// holding named rectangle threads.
				if (paramData.Exists("textRectInfos") && paramData.DataType("textRectInfos") == DataClass.eDataType.Array)
				{
					DataClass textRectInfos = paramData.Thread("textRectInfos");
					foreach (string pageKey in textRectInfos.Key)
					{
						if (textRectInfos.DataType(pageKey) != DataClass.eDataType.Array)
						{
							continue;
						}
						DataClass itemsData = textRectInfos.Thread(pageKey);
						// The rectangle map is created before the range is parsed, so a range that
						// holds only non-array items still counts toward textRects.Count.
						textRects[pageKey] = new Dictionary<string, TextRect>();
						try
						{
							rectPages[pageKey] = new Dictionary<int, bool>();
							// Range errors in rectangle keys reuse code 5, the same code as errors
							// in the main page selection.
							foreach (int index in PdfPageSelection.Parse(pageKey, pageCount)) rectPages[pageKey][index + 1] = true;
						}
						catch (Exception ex)
						{
							return Error(resultData, "5", ex.Message);
						}
						// Items that are not arrays are skipped; a malformed rectangle stops the
						// command with code 6.
						foreach (string itemKey in itemsData.Key)
						{
							if (itemsData.DataType(itemKey) == DataClass.eDataType.Array)
							{
								string errorMessage = ReadTextRect(itemsData.Thread(itemKey), pageKey, itemKey, out TextRect textRect);
								if (errorMessage != null)
								{
									return Error(resultData, "6", errorMessage);
								}
								textRects[pageKey][itemKey] = textRect;
							}
						}
					}
				}
				// Method "1" (the default) maps to Glyphs and "2" to Structured; any other text
				// gives code 7.
				PdfTextMethod method = PdfTextMethod.Glyphs;
				if (IsString(paramData, "method"))
				{
					string methodText = paramData.DataValue("method");
					switch (methodText)
					{
						case "1":
							method = PdfTextMethod.Glyphs;
							break;
						case "2":
							method = PdfTextMethod.Structured;
							break;
						default:
							return Error(resultData, "7", "方式は1か2を指定してください。 方式: " + methodText);
					}
				}
				// Target pages in ascending order; they drive both extraction and output order.
				List<int> pageNos = Enumerable.ToList(Enumerable.Where<int>(Enumerable.Range(1, pageCount), targetPages.ContainsKey));
				Dictionary<int, List<KeyValuePair<string, TextRect>>> pageRects = new Dictionary<int, List<KeyValuePair<string, TextRect>>>();
				Dictionary<string, List<int>> pageGroups = new Dictionary<string, List<int>>(StringComparer.Ordinal);
				// Each page collects the rectangles of every range covering it and gets a group
				// key, so pages with the same set of ranges are extracted in one call.
				foreach (int pageNo in pageNos)
				{
					List<KeyValuePair<string, TextRect>> rects = new List<KeyValuePair<string, TextRect>>();
					StringBuilder groupKey = new StringBuilder();
					foreach (KeyValuePair<string, Dictionary<int, bool>> rectPage in rectPages)
					{
						if (rectPage.Value.ContainsKey(pageNo))
						{
							// The key is built as length:range| for each covering range, so ranges
							// "1" and "1-3" give "1:1|3:1-3|"; the length prefix keeps different
							// sets of ranges from producing the same key.
							groupKey.Append(rectPage.Key.Length).Append(':').Append(rectPage.Key)
								.Append('|');
							foreach (KeyValuePair<string, TextRect> rect in textRects[rectPage.Key])
							{
								// A later range's rectangle with the same name replaces the
								// earlier one and moves to the end of the list.
								rects.RemoveAll((KeyValuePair<string, TextRect> r) => r.Key == rect.Key);
								rects.Add(rect);
							}
						}
					}
					pageRects[pageNo] = rects;
					// Without any rectangles every page joins the group with key ""; with
					// rectangles, pages that no range covers are left out of extraction but still
					// appear in the output.
					if (0 >= textRects.Count || rects.Count != 0)
					{
						if (!pageGroups.TryGetValue(groupKey.ToString(), out List<int> group))
						{
							group = new List<int>();
							pageGroups[groupKey.ToString()] = group;
						}
						group.Add(pageNo);
					}
				}
				// pageTexts is filled only for pages that were extracted; regionIndexes maps each
				// position in a page's rectangle list to its region index, or -1 for a rectangle
				// that was not sent.
				Dictionary<int, PdfPageText> pageTexts = new Dictionary<int, PdfPageText>();
				Dictionary<int, int[]> regionIndexes = new Dictionary<int, int[]>();
				try
				{
					foreach (List<int> groupPages in pageGroups.Values)
					{
						PdfTextOptions textOptions = new PdfTextOptions
						{
							Method = method
						};
						// Pages in a group share the same list, so the first page's rectangles
						// stand for the whole group.
						List<KeyValuePair<string, TextRect>> groupRects = pageRects[groupPages[0]];
						int[] indexes = new int[groupRects.Count];
						for (int i = 0; i < groupRects.Count; i++)
						{
							KeyValuePair<string, TextRect> rect = groupRects[i];
							// Rectangles with any NaN part are not sent as regions and keep -1, so
							// their output has no text.
							if (rect.Value.IsNaN)
							{
								indexes[i] = -1;
								continue;
							}
							indexes[i] = textOptions.Regions.Count;
							textOptions.Regions.Add(new PdfTextRegion(rect.Key, rect.Value.ToPdfRect()));
						}
						foreach (int groupPageNo in groupPages)
						{
							regionIndexes[groupPageNo] = indexes;
						}
						// When rectangles were given but every one was NaN, the group has no
						// regions and is not extracted, which gives empty Texts for its pages.
						if (0 < textRects.Count && textOptions.Regions.Count == 0)
						{
							continue;
						}
						// With no regions at all, for whole-page mode, the library returns page
						// blocks; indexes are passed zero-based and mapped back by adding 1.
						foreach (PdfPageText pageText in document.ExtractText(Enumerable.Select(groupPages, (int pageNo) => pageNo - 1), textOptions))
						{
							pageTexts[pageText.PageIndex + 1] = pageText;
						}
					}
				}
				catch (PdfException ex) when (ex.Code == PdfErrorCode.PermissionDenied)
				{
					return Error(resultData, "8", ex.Message);
				}
				// Output is one thread per target page, keyed by its page number, for example "3".
				DataClass textElements = new DataClass();
				foreach (int pageNo in pageNos)
				{
					DataClass pageData = textElements.CreateThread($"{pageNo}");
					pageTexts.TryGetValue(pageNo, out PdfPageText pageText);
					// In rectangle mode each page gets a "Rect" thread even if it has no
					// rectangles, and each rectangle echoes its coordinates to two decimal places.
					if (0 < textRects.Count)
					{
						DataClass rectData = pageData.CreateThread("Rect");
						List<KeyValuePair<string, TextRect>> rects = pageRects[pageNo];
						for (int i = 0; i < rects.Count; i++)
						{
							KeyValuePair<string, TextRect> rect = rects[i];
							TextRect textRect = rect.Value;
							DataClass itemData = rectData.CreateThread(rect.Key);
							DataClass texts = itemData.CreateThread("Texts");
							DataClass textBlocks = itemData.CreateThread("TextBlock");
							// A page with no regionIndexes entry, because it was never grouped, or
							// a NaN rectangle gives -1 and so no blocks.
							int regionIndex = (regionIndexes.TryGetValue(pageNo, out int[] indexes) ? indexes[i] : (-1));
							IReadOnlyList<PdfTextBlock> blocks;
							if (pageText != null && 0 <= regionIndex)
							{
								blocks = pageText.Regions[regionIndex].Blocks;
							}
							else
							{
								blocks = new PdfTextBlock[0];
							}
							for (int j = 0; j < blocks.Count; j++)
							{
								texts.AddData(blocks[j].Text, "");
								AddTextBlock(textBlocks.CreateThread((j + 1).ToString()), blocks[j]);
							}
							// The f2 format uses the current culture, so the decimal separator
							// follows the thread's culture.
							itemData.AddData($"{textRect.X:f2}", "X");
							itemData.AddData($"{textRect.Y:f2}", "Y");
							itemData.AddData($"{textRect.Width:f2}", "Width");
							itemData.AddData($"{textRect.Height:f2}", "Height");
							itemData.AddData($"{textRect.Right:f2}", "BottomRightX");
							itemData.AddData($"{textRect.Bottom:f2}", "BottomRightY");
						}
					}
					else if (pageText != null)
					{
						// In whole-page mode blocks are numbered from 1 directly under the page
						// thread.
						for (int k = 0; k < pageText.Blocks.Count; k++)
						{
							AddTextBlock(pageData.CreateThread($"{k + 1}"), pageText.Blocks[k]);
						}
					}
				}
				// "Version" is added only for the Structured method.
				if (method == PdfTextMethod.Structured)
				{
					resultData.AddData("2", "Version");
				}
				resultData.AddData("0", "resultCode");
				resultData.AddData("", "message");
				resultData.AddData(pdfFile.FileName, "pdfFileName");
				resultData.AddData(pageCount.ToString(), "pageCount");
				resultData.SetThread("textElements", textElements);
			}
			catch (Exception ex) when (!IsModuleLost(ex))
			{
				return Unexpected(ex);
			}
			return resultData;
		}

		/// <summary>
		/// Returns null on success or an error message naming the page range and item; requires X
		/// and Y, plus Width and Height or BottomRightX and BottomRightY.
		/// </summary>
		private static string ReadTextRect(DataClass itemThread, string pageKey, string itemKey, out TextRect textRect)
		{
			textRect = new TextRect();
			string x = ReadString(itemThread, "X");
			string y = ReadString(itemThread, "Y");
			string width = ReadString(itemThread, "Width");
			string height = ReadString(itemThread, "Height");
			string bottomRightX = ReadString(itemThread, "BottomRightX");
			string bottomRightY = ReadString(itemThread, "BottomRightY");
			bool hasOrigin = x != null && y != null;
			bool hasSize = width != null && height != null;
			bool hasBottomRight = bottomRightX != null && bottomRightY != null;
			string location = " ページ: " + pageKey + " 項目名: " + itemKey;
			// Both values of a pair are needed; for example X, Y and Width alone fail with this
			// message.
			if (!hasOrigin || !(hasSize || hasBottomRight))
			{
				return "領域指定の解析に失敗しました。X, Y, Width, Height または X, Y, BottomRightX, BottomRightY を指定してください。" + location;
			}
			if (!double.TryParse(x, out var result))
			{
				return "領域指定の解析に失敗しました。X は数値を指定してください。" + location;
			}
			textRect.X = result;
			if (!double.TryParse(y, out result))
			{
				return "領域指定の解析に失敗しました。Y は数値を指定してください。" + location;
			}
			textRect.Y = result;
			// double.TryParse can accept the culture's NaN and infinity symbols; those values are
			// handled later by IsNaN and ToPdfRect.
			if (hasSize)
			{
				if (!double.TryParse(width, out result))
				{
					return "領域指定の解析に失敗しました。Width は数値を指定してください。" + location;
				}
				textRect.Width = result;
				if (!double.TryParse(height, out result))
				{
					return "領域指定の解析に失敗しました。Height は数値を指定してください。" + location;
				}
				textRect.Height = result;
			}
			// When both forms are given, the bottom-right corner is applied last and resets the
			// size: X=10, Width=50, BottomRightX=40 leaves Width at 30.
			if (hasBottomRight)
			{
				if (!double.TryParse(bottomRightX, out result))
				{
					return "領域指定の解析に失敗しました。BottomRightX は数値を指定してください。" + location;
				}
				textRect.Right = result;
				if (!double.TryParse(bottomRightY, out result))
				{
					return "領域指定の解析に失敗しました。BottomRightY は数値を指定してください。" + location;
				}
				textRect.Bottom = result;
			}
			return null;
		}

		/// <summary>
		/// Writes a block's text and its rectangle to two decimal places; the same layout is used
		/// in both extraction modes.
		/// </summary>
		private static void AddTextBlock(DataClass thread, PdfTextBlock block)
		{
			thread.AddData(block.Text, "Text");
			thread.AddData($"{block.Rect.X:f2}", "X");
			thread.AddData($"{block.Rect.Y:f2}", "Y");
			thread.AddData($"{block.Rect.Width:f2}", "Width");
			thread.AddData($"{block.Rect.Height:f2}", "Height");
		}

		/// <summary>
		/// Splits a registered document into files, starting a new file at each selected page, and
		/// returns the written paths.
		/// </summary>
		private DataClass SplitPages(DataClass paramData)
		{
			DataClass resultData = new DataClass();
			try
			{
				if (!IsString(paramData, "key"))
				{
					return Error(resultData, "1", "キーを指定してください。 パラメーター: key");
				}
				string key = paramData.DataValue("key");
				if (!mPdfFiles.ContainsKey(key))
				{
					return Error(resultData, "2", string.Format(KeyNotFoundMessage, key));
				}
				PdfDocument document = mPdfFiles[key].Document;
				if (!paramData.Exists("page"))
				{
					return Error(resultData, "4", "ページを指定してください。 パラメーター: page");
				}
				string page = paramData.DataValue("page");
				int pageCount = document.Pages.Count;
				Dictionary<int, bool> targetPages = new Dictionary<int, bool>();
				try
				{
					foreach (int index in PdfPageSelection.Parse(page, pageCount)) targetPages[index + 1] = true;
				}
				catch (Exception ex)
				{
					return Error(resultData, "5", ex.Message);
				}
				// The base name supplies the folder, stem and extension of every output file.
				if (!IsString(paramData, "splitedFileName"))
				{
					return Error(resultData, "6", "分割ファイル名を指定してください。 パラメーター: splitedFileName");
				}
				string splitedFileName = paramData.DataValue("splitedFileName");
				// The suffix is appended to the stem and takes the start page as {0}; a supplied
				// format without a {0...} placeholder is ignored in favour of ".{0}".
				string suffixFormat = ".{0}";
				if (IsString(paramData, "splitedFileNameSuffixFormat"))
				{
					string format = paramData.DataValue("splitedFileNameSuffixFormat");
					// A format such as "_{0:D3}" matches, so a start page of 4 gives the stem
					// doc_004.
					if (Regex.IsMatch(format, "\\{0.*?\\}"))
					{
						suffixFormat = format;
					}
				}
				string directoryName = Path.GetDirectoryName(splitedFileName);
				string fileNameWithoutExtension = Path.GetFileNameWithoutExtension(splitedFileName);
				string extension = Path.GetExtension(splitedFileName);
				if (!string.IsNullOrWhiteSpace(directoryName) && !Directory.Exists(directoryName))
				{
					try
					{
						Directory.CreateDirectory(directoryName);
					}
					catch
					{
						return Error(resultData, "7", "分割ファイルフォルダーの作成に失敗しました。 " + directoryName);
					}
				}
				DataClass splitedPdfFileNames = new DataClass();
				// Selected pages are the start pages of the parts, sorted ascending; an empty
				// selection writes nothing but still succeeds with an empty list.
				List<int> startPages = new List<int>(Enumerable.OrderBy(targetPages.Keys, (int a) => a));
				if (0 < startPages.Count)
				{
					// Page 1 is added when missing so that the pages before the first selected
					// start still form a file.
					if (startPages[0] != 1)
					{
						startPages.Insert(0, 1);
					}
					// For each part this gives the zero-based start of the next part, with
					// pageCount for the last: 10 pages split at "4,8" gives starts [1,4,8] and
					// ends [3,7,10], so the parts are pages 1-3, 4-7 and 8-10.
					List<int> nextStartIndexes = Enumerable.ToList(Enumerable.Select(startPages, (int pageNo) => pageNo - 1));
					nextStartIndexes.Add(pageCount);
					nextStartIndexes.RemoveAt(0);
					try
					{
						for (int i = 0; i < startPages.Count; i++)
						{
							int startPage = startPages[i];
							// Start pages outside 1..pageCount are skipped.
							if (startPage >= 1 && pageCount >= startPage)
							{
								int firstIndex = startPage - 1;
								int lastIndex = nextStartIndexes[i] - 1;
								// With "out\doc.pdf" and the default suffix, the part starting at
								// page 4 becomes out\doc.4.pdf; existing files are overwritten.
								string splitedPdfFileName = Path.Combine(directoryName, fileNameWithoutExtension + string.Format(suffixFormat, startPage) + extension);
								document.Pages.ExtractTo(splitedPdfFileName, Enumerable.Range(firstIndex, lastIndex - firstIndex + 1), new PdfSaveOptions
								{
									Overwrite = true,
									UpdateModifiedDate = false
								});
								splitedPdfFileNames.AddData(splitedPdfFileName, "");
							}
						}
					}
					catch (PdfException ex) when (ex.Code == PdfErrorCode.PermissionDenied)
					{
						return Error(resultData, "8", ex.Message);
					}
				}
				resultData.AddData("0", "resultCode");
				resultData.AddData("", "message");
				resultData.SetThread("splitedPdfFileNames", splitedPdfFileNames);
			}
			catch (Exception ex) when (!IsModuleLost(ex))
			{
				return Unexpected(ex);
			}
			return resultData;
		}

		/// <summary>
		/// Appends, or with bundlePosition "head" prepends, the pages of several PDFs to a target
		/// file, creating the target if it does not exist.
		/// </summary>
		private DataClass MergeFiles(DataClass paramData)
		{
			DataClass resultData = new DataClass();
			try
			{
				List<string> inputPdfFileNames = new List<string>();
				if (paramData.Exists("inputPdfFileNames") && paramData.DataType("inputPdfFileNames") == DataClass.eDataType.Array)
				{
					DataClass fileNamesData = paramData.Thread("inputPdfFileNames");
					foreach (string itemKey in fileNamesData.Key)
					{
						if (fileNamesData.DataType(itemKey) == DataClass.eDataType.String)
						{
							inputPdfFileNames.Add(fileNamesData.DataValue(itemKey));
						}
					}
				}
				if (inputPdfFileNames.Count == 0)
				{
					return Error(resultData, "1", "入力PDFファイル名リストを指定してください。パラメーター: inputPdfFileNames");
				}
				foreach (string inputPdfFileName in inputPdfFileNames)
				{
					if (!File.Exists(inputPdfFileName))
					{
						return Error(resultData, "2", "入力PDFファイルが存在しません。 " + inputPdfFileName);
					}
				}
				if (!IsString(paramData, "mergedPdfFileName"))
				{
					return Error(resultData, "3", "結合PDFファイル名を指定してください。 パラメーター: mergedPdfFileName");
				}
				string mergedPdfFileName = paramData.DataValue("mergedPdfFileName");
				bool insertAtHead = false;
				// bundlePosition is matched without regard to case; any other value appends.
				if (IsString(paramData, "bundlePosition") && paramData.DataValue("bundlePosition").ToLower() == "head")
				{
					insertAtHead = true;
				}
				string tempPath = Path.GetTempPath();
				string module = "BelvoRo.Pdf2.Compat";
				// Work happens on a copy in a unique folder under the temp path, and the target is
				// replaced only after a successful save.
				string workFolder = Path.Combine(tempPath, module, Guid.NewGuid().ToString("N"));
				Directory.CreateDirectory(workFolder);
				try
				{
					string workPdfFileName = Path.Combine(workFolder, "merged.pdf");
					// An existing target is copied in, so its pages are kept and the inputs are
					// added around them.
					if (File.Exists(mergedPdfFileName))
					{
						File.Copy(mergedPdfFileName, workPdfFileName, overwrite: true);
					}
					PdfDocument merged = null;
					try
					{
						bool created = false;
						bool isFirst = true;
						// For head mode the inputs are taken in reverse and each is inserted at 0:
						// inputs [A, B] on target M give B M and then A B M.
						IEnumerable<string> inputs = (insertAtHead ? Enumerable.Reverse(inputPdfFileNames) : inputPdfFileNames);
						foreach (string inputPdfFileName in inputs)
						{
							PdfDocument input = mSession.Open(inputPdfFileName, PdfOpenMode.ReadOnly, new PdfOpenOptions
							{
								WaitMilliseconds = OpenWaitMilliseconds
							});
							try
							{
								if (merged == null)
								{
									// A zero-length work file is deleted and a new document is
									// created in its place.
									if (File.Exists(workPdfFileName) && 0 < new FileInfo(workPdfFileName).Length)
									{
										merged = mSession.Open(workPdfFileName, PdfOpenMode.ReadWrite, null);
									}
									else
									{
										if (File.Exists(workPdfFileName))
										{
											File.Delete(workPdfFileName);
										}
										merged = mSession.Create(workPdfFileName);
										created = true;
									}
								}
								// Insert and append both copy pages from the input, which is
								// disposed right after.
								if (insertAtHead)
								{
									merged.Pages.InsertFrom(0, input);
								}
								else
								{
									merged.Pages.AddFrom(input);
								}
								// Properties are copied only into a newly created file, from the
								// first input processed, which in head mode is the last input in
								// the list; unparseable dates are skipped.
								if (created && isFirst)
								{
									foreach (KeyValuePair<string, string> property in ReadProperties(input))
									{
										WriteProperty(merged, property.Key, property.Value, strict: false);
									}
								}
								isFirst = false;
							}
							finally
							{
								input?.Dispose();
							}
						}
						// Saving keeps the modification date; if no input could be opened, the
						// exception leaves before this point.
						merged.Save(new PdfSaveOptions
						{
							UpdateModifiedDate = false
						});
					}
					finally
					{
						merged?.Dispose();
					}
					// The target is overwritten only after the work file was saved and disposed,
					// so a failure earlier leaves it unchanged.
					File.Copy(workPdfFileName, mergedPdfFileName, overwrite: true);
				}
				finally
				{
					// The work folder is always removed, and a failure to remove it is ignored.
					try
					{
						Directory.Delete(workFolder, recursive: true);
					}
					catch
					{
					}
				}
				resultData.AddData("0", "resultCode");
				resultData.AddData("", "message");
			}
			catch (PdfException ex) when (ex.Code == PdfErrorCode.PermissionDenied)
			{
				return Error(resultData, "4", ex.Message);
			}
			catch (Exception ex) when (!IsModuleLost(ex))
			{
				return Unexpected(ex);
			}
			return resultData;
		}

		/// <summary>
		/// Deletes the selected pages from a registered document in memory; the change is saved
		/// when the document is closed with auto-save on.
		/// </summary>
		private DataClass RemovePages(DataClass paramData)
		{
			DataClass resultData = new DataClass();
			try
			{
				if (!IsString(paramData, "key"))
				{
					return Error(resultData, "1", "キーを指定してください。 パラメーター: key");
				}
				string key = paramData.DataValue("key");
				if (!mPdfFiles.ContainsKey(key))
				{
					return Error(resultData, "2", string.Format(KeyNotFoundMessage, key));
				}
				PdfDocument document = mPdfFiles[key].Document;
				if (!paramData.Exists("page"))
				{
					return Error(resultData, "4", "ページを指定してください。 パラメーター: page");
				}
				string page = paramData.DataValue("page");
				int pageCount = document.Pages.Count;
				Dictionary<int, bool> targetPages = new Dictionary<int, bool>();
				try
				{
					foreach (int index in PdfPageSelection.Parse(page, pageCount)) targetPages[index + 1] = true;
				}
				catch (Exception ex)
				{
					return Error(resultData, "5", ex.Message);
				}
				// Only pages within 1..pageCount are kept, so an out-of-range selection removes
				// nothing and still succeeds.
				List<int> removePageNos = Enumerable.ToList(Enumerable.Where(targetPages.Keys, (int pageNo) => 1 <= pageNo && !(pageNo > pageCount)));
				// Removing every page is refused with code 6; an empty selection is allowed and
				// changes nothing.
				if (0 < removePageNos.Count && removePageNos.Count == pageCount)
				{
					return Error(resultData, "6", string.Format("PDFファイルの全てのページを削除することはできません。 ページ: {0}  PDFファイルのページ数: {1}", page, pageCount));
				}
				if (0 < removePageNos.Count)
				{
					try
					{
						document.Pages.RemoveRange(Enumerable.Select(removePageNos, (int pageNo) => pageNo - 1));
					}
					catch (PdfException ex) when (ex.Code == PdfErrorCode.PermissionDenied)
					{
						return Error(resultData, "7", ex.Message);
					}
				}
				resultData.AddData("0", "resultCode");
				resultData.AddData("", "message");
			}
			catch (Exception ex) when (!IsModuleLost(ex))
			{
				return Unexpected(ex);
			}
			return resultData;
		}

		/// <summary>
		/// Returns the page count and the PDF version text of a registered document.
		/// </summary>
		private DataClass GetDocumentInfo(DataClass paramData)
		{
			DataClass resultData = new DataClass();
			try
			{
				if (!IsString(paramData, "key"))
				{
					return Error(resultData, "1", "キーを指定してください。 パラメーター: key");
				}
				string key = paramData.DataValue("key");
				if (!mPdfFiles.ContainsKey(key))
				{
					return Error(resultData, "2", string.Format(KeyNotFoundMessage, key));
				}
				PdfDocument document = mPdfFiles[key].Document;
				int pageCount = document.Pages.Count;
				// A document with no pages gives code 3; the message shows the same count in both
				// of its slots.
				if (pageCount < 1)
				{
					return Error(resultData, "3", string.Format("文書情報の取得に失敗しました。 PDFium: PDFiumから取得したページ数が不正です。 ページ数: {0}  qpdf: qpdfから取得したページ数が不正です。 ページ数: {1}", pageCount, pageCount));
				}
				string version = document.Info.Version ?? string.Empty;
				resultData.AddData("0", "resultCode");
				resultData.AddData("", "message");
				resultData.AddData(pageCount.ToString(), "pageCount");
				resultData.AddData(version, "version");
			}
			catch (Exception ex) when (!IsModuleLost(ex))
			{
				return Unexpected(ex);
			}
			return resultData;
		}

		/// <summary>
		/// Returns all document properties except "Trapped", sorted by the UTF-8 bytes of their
		/// names, with dates normalised by ReadProperties.
		/// </summary>
		private DataClass GetDocumentProperties(DataClass paramData)
		{
			DataClass resultData = new DataClass();
			try
			{
				if (!IsString(paramData, "key"))
				{
					return Error(resultData, "1", "キーを指定してください。 パラメーター: key");
				}
				string key = paramData.DataValue("key");
				if (!mPdfFiles.ContainsKey(key))
				{
					return Error(resultData, "2", string.Format(KeyNotFoundMessage, key));
				}
				DataClass documentProperties = new DataClass();
				foreach (KeyValuePair<string, string> property in ReadProperties(mPdfFiles[key].Document))
				{
					documentProperties.AddData(property.Value, property.Key);
				}
				resultData.AddData("0", "resultCode");
				resultData.AddData("", "message");
				resultData.SetThread("documentProperties", documentProperties);
			}
			catch (Exception ex) when (!IsModuleLost(ex))
			{
				return Unexpected(ex);
			}
			return resultData;
		}

		/// <summary>
		/// Writes string properties into a registered document; "Trapped" and items that are not
		/// strings are skipped.
		/// </summary>
		private DataClass SetDocumentProperties(DataClass paramData)
		{
			DataClass resultData = new DataClass();
			try
			{
				if (!IsString(paramData, "key"))
				{
					return Error(resultData, "1", "キーを指定してください。 パラメーター: key");
				}
				string key = paramData.DataValue("key");
				if (!mPdfFiles.ContainsKey(key))
				{
					return Error(resultData, "2", string.Format(KeyNotFoundMessage, key));
				}
				PdfDocument document = mPdfFiles[key].Document;
				Dictionary<string, string> properties = new Dictionary<string, string>();
				if (paramData.Exists("documentProperties") && paramData.DataType("documentProperties") == DataClass.eDataType.Array)
				{
					DataClass propertiesData = paramData.Thread("documentProperties");
					foreach (string propertyKey in propertiesData.Key)
					{
						// Keys come from the parameter thread, so a later duplicate key would
						// overwrite an earlier one in the dictionary.
						if (propertiesData.DataType(propertyKey) == DataClass.eDataType.String && !(propertyKey == "Trapped"))
						{
							properties[propertyKey] = propertiesData.DataValue(propertyKey);
						}
					}
				}
				// Writes are strict, so unparsed dates and empty keys go to the attribute indexer;
				// a PermissionDenied or InvalidArgument error stops with code 4 and keeps the
				// writes done so far.
				try
				{
					foreach (KeyValuePair<string, string> property in properties)
					{
						WriteProperty(document, property.Key, property.Value, strict: true);
					}
				}
				catch (PdfException ex) when (ex.Code == PdfErrorCode.PermissionDenied || ex.Code == PdfErrorCode.InvalidArgument)
				{
					return Error(resultData, "4", ex.Message);
				}
				resultData.AddData("0", "resultCode");
				resultData.AddData("", "message");
			}
			catch (Exception ex) when (!IsModuleLost(ex))
			{
				return Unexpected(ex);
			}
			return resultData;
		}

		/// <summary>
		/// Removes the named properties from a registered document; "Trapped" and empty names are
		/// skipped.
		/// </summary>
		private DataClass RemoveDocumentProperties(DataClass paramData)
		{
			DataClass resultData = new DataClass();
			try
			{
				if (!IsString(paramData, "key"))
				{
					return Error(resultData, "1", "キーを指定してください。 パラメーター: key");
				}
				string key = paramData.DataValue("key");
				if (!mPdfFiles.ContainsKey(key))
				{
					return Error(resultData, "2", string.Format(KeyNotFoundMessage, key));
				}
				PdfDocument document = mPdfFiles[key].Document;
				List<string> propertyKeys = new List<string>();
				if (paramData.Exists("documentPropertyKeys") && paramData.DataType("documentPropertyKeys") == DataClass.eDataType.Array)
				{
					DataClass propertyKeysData = paramData.Thread("documentPropertyKeys");
					foreach (string itemKey in propertyKeysData.Key)
					{
						if (propertyKeysData.DataType(itemKey) == DataClass.eDataType.String)
						{
							propertyKeys.Add(propertyKeysData.DataValue(itemKey));
						}
					}
				}
				try
				{
					foreach (string propertyKey in propertyKeys)
					{
						// Names that are not present are handed on to Attributes.Remove as given;
						// only a PermissionDenied error gives code 4.
						if (!(propertyKey == "Trapped") && !string.IsNullOrEmpty(propertyKey))
						{
							document.Attributes.Remove(propertyKey);
						}
					}
				}
				catch (PdfException ex) when (ex.Code == PdfErrorCode.PermissionDenied)
				{
					return Error(resultData, "4", ex.Message);
				}
				resultData.AddData("0", "resultCode");
				resultData.AddData("", "message");
			}
			catch (Exception ex) when (!IsModuleLost(ex))
			{
				return Unexpected(ex);
			}
			return resultData;
		}

		/// <summary>
		/// Reads all attributes except "Trapped" into a list sorted by UTF-8 byte order; MergeFiles
		/// and GetDocumentProperties both use it.
		/// </summary>
		private static List<KeyValuePair<string, string>> ReadProperties(PdfDocument document)
		{
			PdfDocumentAttributes attributes = document.Attributes;
			List<KeyValuePair<string, string>> properties = new List<KeyValuePair<string, string>>();
			foreach (KeyValuePair<string, string> item in attributes)
			{
				if (!(item.Key == "Trapped"))
				{
					string value = item.Value;
					if (item.Key == "CreationDate" || item.Key == "ModDate")
					{
						// For date keys the typed date is preferred and the raw string is parsed
						// only when no typed value exists.
						DateTimeOffset? date = ((item.Key == "CreationDate") ? attributes.CreationDate : attributes.ModifiedDate);
						value = (date.HasValue ? PdfDate.FromPdf2(date.Value) : PdfDate.ParsePdfDate(value));
					}
					properties.Add(new KeyValuePair<string, string>(item.Key, value));
				}
			}
			// A byte-order sort puts uppercase ASCII before lowercase, so "Title" comes before
			// "author".
			properties.Sort((KeyValuePair<string, string> a, KeyValuePair<string, string> b) => CompareUtf8(a.Key, b.Key));
			return properties;
		}

		/// <summary>
		/// Ordinal comparison of UTF-8 bytes: the first differing byte decides, and otherwise the
		/// shorter string comes first, as with "Author" before "Authors".
		/// </summary>
		private static int CompareUtf8(string a, string b)
		{
			byte[] bytesA = Encoding.UTF8.GetBytes(a);
			byte[] bytesB = Encoding.UTF8.GetBytes(b);
			for (int i = 0; i < bytesA.Length && i < bytesB.Length; i++)
			{
				if (bytesA[i] != bytesB[i])
				{
					return bytesA[i].CompareTo(bytesB[i]);
				}
			}
			return bytesA.Length.CompareTo(bytesB.Length);
		}

		/// <summary>
		/// Date keys are parsed first and set as typed dates; strict mode writes an unparsed date
		/// as its raw string, while non-strict mode drops it and also skips empty keys.
		/// </summary>
		private static void WriteProperty(PdfDocument document, string key, string value, bool strict)
		{
			PdfDocumentAttributes attributes = document.Attributes;
			if (key == "CreationDate" || key == "ModDate")
			{
				// Two parse paths are tried in turn, and either one is enough to set the typed
				// date.
				if (PdfDate.TryConvert(value, out var dateTime) || PdfDate.TryParsePdfDate(value, out dateTime))
				{
					if (key == "CreationDate")
					{
						attributes.CreationDate = dateTime;
					}
					else
					{
						attributes.ModifiedDate = dateTime;
					}
					return;
				}
				// Non-strict mode, used when copying properties during a merge, drops an
				// unparseable date.
				if (!strict)
				{
					return;
				}
			}
			else if (!strict && string.IsNullOrEmpty(key))
			{
				return;
			}
			// Reached for ordinary keys and for strict unparsed dates; errors from the indexer go
			// up to the caller.
			attributes[key] = value;
		}

		/// <summary>
		/// True only for a present value of string type; arrays and other types count as absent.
		/// </summary>
		private static bool IsString(DataClass data, string key)
		{
			return data.Exists(key) && data.DataType(key) == DataClass.eDataType.String;
		}

		private static string ReadString(DataClass data, string key)
		{
			if (!IsString(data, key))
			{
				return null;
			}
			return data.DataValue(key);
		}

		/// <summary>
		/// Off by default; only "1", "true" or "on", in any case, turn it on, so "yes" is false.
		/// </summary>
		private static bool ReadSwitch(DataClass data, string key)
		{
			if (!IsString(data, key))
			{
				return false;
			}
			string text = data.DataValue(key).ToLower();
			if (text == "1" || text == "true" || text == "on")
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// On by default, the reverse of ReadSwitch; the value is read without a type check.
		/// </summary>
		private static bool ReadAutoSave(DataClass data)
		{
			string text = ((!data.Exists("autoSave")) ? string.Empty : data.DataValue("autoSave"));
			if (!string.IsNullOrWhiteSpace(text))
			{
				string lowerText = text.ToLower();
				if (lowerText == "0" || lowerText == "false" || lowerText == "off")
				{
					return false;
				}
			}
			return true;
		}

		/// <summary>
		/// ModuleNotFound and ModuleTerminated make the catch filters fail, so these exceptions
		/// reach the caller instead of a result code.
		/// </summary>
		private static bool IsModuleLost(Exception ex)
		{
			PdfException pdfException = ex as PdfException;
			if (pdfException != null && pdfException.Code == PdfErrorCode.ModuleNotFound)
			{
				return true;
			}
			if (pdfException != null && pdfException.Code == PdfErrorCode.ModuleTerminated)
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Adds the code and message to the given result, which has no "ex" entry, and returns that
		/// same object.
		/// </summary>
		private static DataClass Error(DataClass resultData, string resultCode, string message)
		{
			resultData.AddData(resultCode, "resultCode");
			resultData.AddData(message, "message");
			return resultData;
		}

		/// <summary>
		/// Uses the exception's own message as the message text.
		/// </summary>
		private static DataClass Unexpected(Exception ex)
		{
			return Unexpected(ex.Message, ex);
		}

		/// <summary>
		/// Builds a fresh result with code -1 and the full exception text under "ex", dropping
		/// anything already added.
		/// </summary>
		private static DataClass Unexpected(string message, Exception ex)
		{
			DataClass resultData = new DataClass();
			resultData.AddData("-1", "resultCode");
			resultData.AddData(message, "message");
			resultData.AddData(ex.ToString(), "ex");
			return resultData;
		}

		/// <summary>
		/// Pairs an open document with the path it was opened from; the path is used for duplicate
		/// checks and echoed back in results.
		/// </summary>
		private sealed class PdfFile
		{
			/// <summary>
			/// Starts true, so a document closed by Open, when its key is reused, is saved if it
			/// was modified.
			/// </summary>
			public bool AutoSave { get; set; } = true;

			public PdfDocument Document { get; }

			public string FileName { get; }

			public PdfFile(PdfDocument document, string fileName)
			{
				Document = document;
				FileName = fileName;
			}
		}

		/// <summary>
		/// Adapts a delegate to IProgress so that lambdas can be given as the render and image
		/// progress callbacks.
		/// </summary>
		private sealed class ProgressTo : IProgress<PdfProgress>
		{
			private readonly Action<PdfProgress> mReport;

			public ProgressTo(Action<PdfProgress> report)
			{
				mReport = report;
			}

			public void Report(PdfProgress value)
			{
				mReport(value);
			}
		}

		/// <summary>
		/// A rectangle held as origin and size, with the far edges derived from them.
		/// </summary>
		private sealed class TextRect
		{
			public double X { get; set; }

			public double Y { get; set; }

			public double Width { get; set; }

			public double Height { get; set; }

			/// <summary>
			/// The setter keeps X and changes Width, so X must be set first: X=10 then Right=40
			/// gives Width 30.
			/// </summary>
			public double Right
			{
				get
				{
					return X + Width;
				}
				set
				{
					Width = value - X;
				}
			}

			public double Bottom
			{
				get
				{
					return Y + Height;
				}
				set
				{
					Height = value - Y;
				}
			}

			/// <summary>
			/// True when any of the four values is NaN; such rectangles are not sent for
			/// extraction.
			/// </summary>
			public bool IsNaN
			{
				get
				{
					if (!double.IsNaN(X) && !double.IsNaN(Y) && !double.IsNaN(Width))
					{
						return double.IsNaN(Height);
					}
					return true;
				}
			}

			/// <summary>
			/// Finite values pass through unchanged; if any value is infinite, edges are clamped to
			/// ±1,000,000, so X=0, Width=+∞ becomes a width of 1,000,000.
			/// </summary>
			public PdfRect ToPdfRect()
			{
				if (!double.IsInfinity(X) && !double.IsInfinity(Y) && !double.IsInfinity(Width) && !double.IsInfinity(Height))
				{
					return new PdfRect(X, Y, Width, Height);
				}
				double left = Clamp(X);
				double top = Clamp(Y);
				return new PdfRect(left, top, Clamp(Clamp(Right) - left), Clamp(Clamp(Bottom) - top));
			}

			/// <summary>
			/// Limits a value to the range -1,000,000 to 1,000,000.
			/// </summary>
			private static double Clamp(double v)
			{
				return Math.Max(-1000000.0, Math.Min(1000000.0, v));
			}
		}
	}
}
