using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using BelvoRo.Data;

namespace BelvoRo.Pdf2.Compat
{
	/// <summary>
	/// The PDF object the applications call: each method turns its arguments into the parameter
	/// keys of one <see cref="CompatModule"/> command and returns the command's result
	/// (resultCode, message, ex and the command's own keys). Progress written by the command is
	/// read with <see cref="GetProgress"/>, and <see cref="Cancel"/> stops the command in progress.
	/// </summary>
	public class PdfObject : IDisposable
	{
		private readonly CompatModule mModule;

		private readonly object mProgressLock = new object();

		private int mProgressValue;

		private int mProgressMax;

		private volatile CancellationTokenSource mCancel = new CancellationTokenSource();

		public PdfObject()
			: this(null)
		{
		}

		public PdfObject(PdfOptions options)
		{
			mModule = new CompatModule(options ?? new PdfOptions(), WriteProgress, () => mCancel.Token);
		}

		public DataClass Open(string key, string pdfFileName)
		{
			return Execute("Open", p => { p.AddData(key, "key"); p.AddData(pdfFileName, "pdfFileName"); });
		}

		public DataClass Close(string key, bool autoSave)
		{
			return Execute("Close", p => { p.AddData(key, "key"); p.AddData(autoSave ? "1" : "0", "autoSave"); });
		}

		public DataClass CloseAll(bool autoSave)
		{
			return Execute("CloseAll", p => p.AddData(autoSave ? "1" : "0", "autoSave"));
		}

		public DataClass GetPdfInfos()
		{
			return Execute("GetPdfInfos", p => { });
		}

		public DataClass ConvertToImage(string inputPdfFileName, string outputImageFolderName, double dpi, bool smoothText, bool smoothImage, bool smoothPath)
		{
			return Execute("ConvertToImage", p =>
			{
				p.AddData(inputPdfFileName, "inputPdfFileName");
				p.AddData(outputImageFolderName, "outputImageFolderName");
				AddImageOptions(p, dpi, smoothText, smoothImage, smoothPath);
			});
		}

		public DataClass ConvertPageToImage(string key, string page, string outputImageFolderName, double dpi, bool smoothText, bool smoothImage, bool smoothPath)
		{
			return Execute("ConvertPageToImage", p =>
			{
				p.AddData(key, "key");
				p.AddData(page, "page");
				p.AddData(outputImageFolderName, "outputImageFolderName");
				AddImageOptions(p, dpi, smoothText, smoothImage, smoothPath);
			});
		}

		public DataClass ConvertFromImage(DataClass inputImageFileNames, string outputPdfFileName, bool grayScale, int grayScaleJpegQuality)
		{
			return Execute("ConvertFromImage", p =>
			{
				p.SetThread("inputImageFileNames", inputImageFileNames ?? new DataClass());
				p.AddData(outputPdfFileName, "outputPdfFileName");
				p.AddData(grayScale ? "1" : "0", "grayScale");
				p.AddData(grayScaleJpegQuality.ToString(CultureInfo.InvariantCulture), "grayScaleJpegQuality");
			});
		}

		/// <summary>
		/// textRectInfos maps page specs to named rectangles (may be null); method is 1 (glyphs)
		/// or 2 (structured).
		/// </summary>
		public DataClass ExtractText(string key, string page, DataClass textRectInfos, int method = 1)
		{
			return Execute("ExtractText", p =>
			{
				p.AddData(key, "key");
				p.AddData(page, "page");
				if (textRectInfos != null)
				{
					p.SetThread("textRectInfos", textRectInfos);
				}
				p.AddData(method.ToString(CultureInfo.InvariantCulture), "method");
			});
		}

		public DataClass SplitPages(string key, string page, string splitedFileName, string splitedFileNameSuffixFormat)
		{
			return Execute("SplitPages", p =>
			{
				p.AddData(key, "key");
				p.AddData(page, "page");
				p.AddData(splitedFileName, "splitedFileName");
				p.AddData(splitedFileNameSuffixFormat, "splitedFileNameSuffixFormat");
			});
		}

		/// <summary>bundlePosition "head" puts the inputs before the pages of an existing file.</summary>
		public DataClass MergeFiles(DataClass inputPdfFileNames, string mergedPdfFileName, string bundlePosition)
		{
			return Execute("MergeFiles", p =>
			{
				p.SetThread("inputPdfFileNames", inputPdfFileNames ?? new DataClass());
				p.AddData(mergedPdfFileName, "mergedPdfFileName");
				p.AddData(bundlePosition, "bundlePosition");
			});
		}

		public DataClass RemovePages(string key, string page)
		{
			return Execute("RemovePages", p => { p.AddData(key, "key"); p.AddData(page, "page"); });
		}

		public DataClass GetDocumentInfo(string key)
		{
			return Execute("GetDocumentInfo", p => p.AddData(key, "key"));
		}

		public DataClass GetDocumentProperties(string key)
		{
			return Execute("GetDocumentProperties", p => p.AddData(key, "key"));
		}

		public DataClass SetDocumentProperties(string key, DataClass documentProperties)
		{
			return Execute("SetDocumentProperties", p => { p.AddData(key, "key"); p.SetThread("documentProperties", documentProperties ?? new DataClass()); });
		}

		public DataClass RemoveDocumentProperties(string key, DataClass documentPropertyKeys)
		{
			return Execute("RemoveDocumentProperties", p => { p.AddData(key, "key"); p.SetThread("documentPropertyKeys", documentPropertyKeys ?? new DataClass()); });
		}

		/// <summary>
		/// Writes the text extraction helper: for each page one HTML file showing the page image
		/// with the text blocks that contain partialString (all blocks when it is empty) framed,
		/// and their positions in mm, the numbers ExtractText's rectangles take. pdf is the key of
		/// an open PDF or a PDF file name; the files are named after the PDF with suffixFormat
		/// (page number as {0}) and ".html". The names are returned under createdHtmlFileNames.
		/// </summary>
		public DataClass CreateRectOnText(string pdf, string page, string partialString, string suffixFormat, double dpi)
		{
			DataClass infos = GetPdfInfos();
			string key = pdf;
			bool opened = false;
			string pdfFileName;
			if (!string.IsNullOrEmpty(pdf) && infos.Exists("pdfInfos") && infos.Thread("pdfInfos").Exists(pdf))
			{
				pdfFileName = infos.Thread("pdfInfos").DataValue(pdf);
			}
			else
			{
				pdfFileName = pdf;
				key = "CreateRectOnText_" + Guid.NewGuid().ToString("N");
				DataClass openData = Open(key, pdfFileName);
				if (openData.DataValue("resultCode") != "0")
				{
					return openData;
				}
				opened = true;
			}
			string workFolder = Path.Combine(Path.GetTempPath(), "BelvoRo.Pdf2.Compat", Guid.NewGuid().ToString("N"));
			try
			{
				DataClass imageData = ConvertPageToImage(key, page, workFolder, dpi, false, false, false);
				if (imageData.DataValue("resultCode") != "0")
				{
					return imageData;
				}
				DataClass textData = ExtractText(key, page, null);
				if (textData.DataValue("resultCode") != "0")
				{
					return textData;
				}
				string format = Regex.IsMatch(suffixFormat ?? "", "\\{0.*?\\}") ? suffixFormat : ".{0}";
				string baseName = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(pdfFileName)), Path.GetFileNameWithoutExtension(pdfFileName));
				DataClass images = imageData.Thread("convertedImageFileNames");
				DataClass texts = textData.Thread("textElements");
				DataClass created = new DataClass();
				foreach (string pageNo in images.Key)
				{
					string htmlFileName = baseName + string.Format(format, int.Parse(pageNo)) + ".html";
					File.WriteAllText(htmlFileName, RectHtml(pdfFileName, pageNo, images.DataValue(pageNo), texts.Exists(pageNo) ? texts.Thread(pageNo) : new DataClass(), partialString ?? "", dpi), new UTF8Encoding(true));
					created.AddData(htmlFileName, "");
				}
				DataClass resultData = new DataClass();
				resultData.AddData("0", "resultCode");
				resultData.AddData("", "message");
				resultData.SetThread("createdHtmlFileNames", created);
				return resultData;
			}
			catch (Exception ex)
			{
				DataClass resultData = new DataClass();
				resultData.AddData("-1", "resultCode");
				resultData.AddData(ex.Message, "message");
				resultData.AddData(ex.ToString(), "ex");
				return resultData;
			}
			finally
			{
				if (opened)
				{
					Close(key, false);
				}
				try
				{
					Directory.Delete(workFolder, recursive: true);
				}
				catch
				{
				}
			}
		}

		public void WriteProgress(int value, int max)
		{
			lock (mProgressLock)
			{
				mProgressValue = value;
				mProgressMax = max;
			}
		}

		public void GetProgress(out int value, out int max)
		{
			lock (mProgressLock)
			{
				value = mProgressValue;
				max = mProgressMax;
			}
		}

		/// <summary>Stops the command in progress; the command returns its "canceled" result.</summary>
		public void Cancel()
		{
			mCancel.Cancel();
		}

		public void Dispose()
		{
			mModule.Dispose();
		}

		/// <summary>
		/// Each command gets a fresh cancel signal. A lost PDF module comes out of the command as
		/// an exception: its documents are gone, so the keys are dropped and the loss is returned
		/// as resultCode -1.
		/// </summary>
		private DataClass Execute(string command, Action<DataClass> fill)
		{
			DataClass paramData = new DataClass();
			fill(paramData);
			mCancel = new CancellationTokenSource();
			try
			{
				return mModule.Execute(command, paramData);
			}
			catch (PdfException ex)
			{
				mModule.Forget();
				DataClass resultData = new DataClass();
				resultData.AddData("-1", "resultCode");
				resultData.AddData(ex.Message, "message");
				resultData.AddData(ex.ToString(), "ex");
				return resultData;
			}
		}

		private static void AddImageOptions(DataClass p, double dpi, bool smoothText, bool smoothImage, bool smoothPath)
		{
			// CompatModule reads the dpi with the current culture.
			p.AddData(dpi.ToString(CultureInfo.CurrentCulture), "dpi");
			p.AddData(smoothText ? "1" : "0", "smoothText");
			p.AddData(smoothImage ? "1" : "0", "smoothImage");
			p.AddData(smoothPath ? "1" : "0", "smoothPath");
		}

		/// <summary>
		/// One page of the helper: the page image as PNG with a frame per block, and a table of the
		/// blocks' text and positions (mm, as ExtractText gives them).
		/// </summary>
		private static string RectHtml(string pdfFileName, string pageNo, string imageFileName, DataClass blocks, string partialString, double dpi)
		{
			string png;
			int width, height;
			using (Bitmap bitmap = new Bitmap(imageFileName))
			using (MemoryStream stream = new MemoryStream())
			{
				bitmap.Save(stream, ImageFormat.Png);
				png = Convert.ToBase64String(stream.ToArray());
				width = bitmap.Width;
				height = bitmap.Height;
			}
			double px = dpi / 25.4;
			StringBuilder frames = new StringBuilder();
			StringBuilder rows = new StringBuilder();
			foreach (string blockKey in blocks.Key)
			{
				DataClass block = blocks.Thread(blockKey);
				string text = block?.DataValue("Text") ?? "";
				if (block == null || !text.Contains(partialString))
				{
					continue;
				}
				// The positions come formatted with the current culture.
				double x = double.Parse(block.DataValue("X")), y = double.Parse(block.DataValue("Y"));
				double w = double.Parse(block.DataValue("Width")), h = double.Parse(block.DataValue("Height"));
				string position = $"X={block.DataValue("X")} Y={block.DataValue("Y")} Width={block.DataValue("Width")} Height={block.DataValue("Height")}";
				frames.AppendFormat(CultureInfo.InvariantCulture, "<div class=\"r\" style=\"left:{0:f0}px;top:{1:f0}px;width:{2:f0}px;height:{3:f0}px\" title=\"{4}\"></div>\n",
					x * px, y * px, w * px, h * px, WebUtility.HtmlEncode(text + " " + position));
				rows.AppendFormat("<tr><td>{0}</td><td>{1}</td><td>{2}</td><td>{3}</td><td>{4}</td></tr>\n",
					WebUtility.HtmlEncode(text), block.DataValue("X"), block.DataValue("Y"), block.DataValue("Width"), block.DataValue("Height"));
			}
			string title = WebUtility.HtmlEncode(Path.GetFileName(pdfFileName) + " " + pageNo);
			return "<!DOCTYPE html>\n<html><head><meta charset=\"utf-8\"><title>" + title + "</title>\n"
				+ "<style>.p{position:relative}.r{position:absolute;border:1px solid red}td,th{border:1px solid #999;padding:2px}</style></head>\n"
				+ "<body><h1>" + title + "</h1>\n<div class=\"p\"><img src=\"data:image/png;base64," + png + "\" width=\"" + width + "\" height=\"" + height + "\">\n"
				+ frames + "</div>\n<table><tr><th>Text</th><th>X</th><th>Y</th><th>Width</th><th>Height</th></tr>\n" + rows + "</table></body></html>\n";
		}
	}
}
