using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices.WindowsRuntime;
using System.Text;
using System.Text.RegularExpressions;

namespace BelvoRo.IO
{
	/// <summary>
	/// テキストファイルを読み書きするクラス
	/// </summary>
	/// <remarks></remarks>
	public class FileStreamClass : IDisposable
	{

		/// <summary>
		/// データー。ファイル名を読み込んだ時は、改行で分割されたデーターが protected 配列 Data に格納する。
		/// </summary>
		/// <value></value>
		/// <returns></returns>
		/// <remarks></remarks>
		private List<string> mData;
		public  List<string> Data {
			// Never returns null; a list is created on first access.
			get {
				if (mData == null) {
					mData = new List<string>();
				}
				return mData;
			}
			// The old list is cleared in place before it is replaced, so any other reference to it
			// sees it emptied.
			set {
				if (mData != null && !ReferenceEquals(mData, value)) {
					mData.Clear();
				}
				mData = value;
			}
		}

		private Encoding mEncoding;
		public Encoding Encoding {
			get {
				return  mEncoding;
			}
			set {
				// Null is ignored, so the constructor's encoding stays.
				if (value != null) {
					mEncoding = value;
				}
			}
		}

		private string mFileName;
		public string NewLine {
			set {
				if (value != null) {
					mNewLine = value;
				}
			}
		}

		/// <summary>
		/// StreamReader でファイルを読み込み、改行で分割してプロパティ Data に1個ずつ格納する。
		/// </summary>
		/// <param name="vFileName"></param>
		/// <remarks></remarks>
		public void Read(string vFileName)
		{
			// Lines are appended to what Data already holds, and ReadLine drops the \r, \n or \r\n
			// endings. A byte order mark in the file overrides mEncoding.
			if (mData == null) {
				mData = new List<string>();
			}
			using (System.IO.FileStream	fStream = new System.IO.FileStream(vFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read))
			using (System.IO.StreamReader	sReader = new System.IO.StreamReader(fStream, mEncoding)) {
				while (true) {
					string rString = sReader.ReadLine();
					if (rString == null) {
						break;
					}
					mData.Add(rString);
				}
			}
		}

		/// <summary>
		/// StreamReader でファイルを読み込み、改行で分割しないでプロパティ Data に1個だけ格納する。
		/// </summary>
		/// <param name="vFileName"></param>
		/// <remarks></remarks>
		public void ReadToEnd(string vFileName)
		{
			if (mData == null) {
				mData = new List<string>();
			}

			System.IO.StreamReader	sReader;
			sReader = new System.IO.StreamReader(new System.IO.FileStream(vFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read), mEncoding);
			try {
				// ReadToEnd returns "" for an empty file, so one empty element is added.
				string rString = sReader.ReadToEnd();
				if (rString != null) {
					mData.Add(rString);
				}
			}
			finally {
				if (sReader != null) {
					sReader.Close();
				}
			}
		}

		/// <summary>
		/// プロパティ Data の内容を改行付きでファイルに書き込み。
		/// </summary>
		/// <param name="vFileName"></param>
		/// <param name="vAppend"></param>
		/// <remarks></remarks>
		public void Write(string vFileName, bool vAppend = false)
		{
			// With Data null no file is opened, so an existing file is neither created nor
			// truncated.
			if (mData == null) {
				return;
			}
			System.IO.StreamWriter	sWriter;
			sWriter = new System.IO.StreamWriter(vFileName, vAppend, mEncoding);
			try {
				// An empty mNewLine keeps the writer's default line end.
				if (string.IsNullOrEmpty(mNewLine) == false) {
					sWriter.NewLine = mNewLine;
				}
				foreach (string data in mData) {
					sWriter.WriteLine(data);
				}
			}
			finally {
				if (sWriter != null) {
					sWriter.Close();
				}
			}
		}

		/// <summary>
		/// プロパティ Data の内容を改行コードを統一してファイルに書き込み。
		/// </summary>
		/// <param name="vFileName"></param>
		/// <param name="vAppend"></param>
		/// <remarks></remarks>
		public void WriteToEnd(string vFileName, bool vAppend = false)
		{
			if (mData == null) {
				return;
			}
			System.IO.StreamWriter	sWriter;
			sWriter = new System.IO.StreamWriter(vFileName, vAppend, mEncoding);
			try {
				if (string.IsNullOrEmpty(mNewLine) == false) {
					sWriter.NewLine = mNewLine;
				}
				// Elements are written back to back with no separator; only the breaks inside each
				// element are converted. Any other newline string leaves the data unchanged.
				foreach (string data in mData) {
					if (string.IsNullOrEmpty(mNewLine) == false) {
						switch (mNewLine ?? "") {
							case "\r":	// MAC
								// \r\n is replaced before the single characters so that it counts
								// as one break, not two.
								sWriter.Write(Regex.Replace(Regex.Replace(data, @"\r\n", "\r"), @"\n", "\r")); // 改行コードの統一（\r\n と \n を \r に統一）
								break;

							case "\n":	// UNIX
								sWriter.Write(Regex.Replace(Regex.Replace(data, @"\r\n", "\n"), @"\r", "\n")); // 改行コードの統一（\r\n と \r を \n に統一）
								break;

							case "\r\n":	// WINDOWS
								string newData2;
								// Every break is collapsed to \r first so that an existing \r\n
								// does not become \r\r\n. For example, "a\r\nb\nc" becomes
								// "a\rb\rc" and then "a\r\nb\r\nc".
								newData2 = Regex.Replace(data, @"\r\n", "\r");
								newData2 = Regex.Replace(newData2, @"\n", "\r");
								sWriter.Write(Regex.Replace(newData2, @"\r", "\r\n")); // 改行コードの統一（\r\n に統一）
								break;

							default:
								sWriter.Write(data);
								break;
						}
					}
					else {
						sWriter.Write(data);
					}
				}
			}
			finally {
				if (sWriter != null) {
					sWriter.Close();
				}
			}
		}

		// ファイルのオープン後、WriteNow や WriteLineNow のロジックで逐次処理する
		private string mNewLine = "";
		private StreamWriter mWriterHandle;
		/// <summary>
		/// パラメーターなしのコンストラクタ
		/// </summary>
		/// <remarks></remarks>
		public FileStreamClass()
		{
			mEncoding = System.Text.Encoding.GetEncoding("Shift_JIS");
		}

		/// <summary>
		/// 文字列を受け取ってファイルをオープンするコンストラクタ。
		/// </summary>
		/// <param name="vFileName"></param>
		/// <remarks></remarks>
		public FileStreamClass(string vFileName, bool vAppend = false, Encoding vEncoding = null, string vNewLine = "")
		{
			int n;
			const int tryLimits = 50;
			string errorMessage = "";

			if (vEncoding == null) {
				mEncoding = System.Text.Encoding.GetEncoding("Shift_JIS");
			}
			else {
				mEncoding = vEncoding;
			}
			mNewLine = vNewLine;
			mFileName = vFileName;
			// Opening is tried up to 50 times, 100 ms apart, about 5 seconds in all. After that
			// the last error message is thrown.
			for (n = 1; n <= tryLimits; n++) {
				try {
					mWriterHandle = new System.IO.StreamWriter(vFileName, vAppend, mEncoding);
					if (string.IsNullOrEmpty(mNewLine) == false) {
						mWriterHandle.NewLine = mNewLine;
					}
				}
				catch (Exception ex) {
					errorMessage = ex.Message;
					System.Threading.Thread.Sleep(100);
					continue;
				}
				return;
			}
			throw new Exception("ファイルのオープンに失敗しました。File=" + mFileName + " " + errorMessage);
		}
		/// <summary>
		/// イニシャライズ時にオープンしたファイルに文字列を書き込む。
		/// </summary>
		/// <param name="vString"></param>
		/// <remarks></remarks>
		public void WriteNow(string vString)
		{
			// Needs the writer opened by the file-name constructor; after the parameterless
			// constructor mWriterHandle is null. Output is buffered and reaches the file on close
			// or dispose.
			try {
				if (string.IsNullOrEmpty(mNewLine) == false) {
					switch (mNewLine ?? "") {
						case "\r":	// MAC
							mWriterHandle.Write(Regex.Replace(Regex.Replace(vString, @"\r\n", "\r"), @"\n", "\r")); // 改行コードの統一（\r\n と \n を \r に統一）
							break;

						case "\n":	// UNIX
							mWriterHandle.Write(Regex.Replace(Regex.Replace(vString, @"\r\n", "\n"), @"\r", "\n")); // 改行コードの統一（\r\n と \r を \n に統一）
							break;

						case "\r\n":	// WINDOWS
							string newData;
							newData = Regex.Replace(vString, @"\r\n", "\r");
							newData = Regex.Replace(newData, @"\n", "\r");
							mWriterHandle.Write(Regex.Replace(newData, @"\r", "\r\n")); // 改行コードの統一（\r\n に統一）
							break;

						default:
							mWriterHandle.Write(vString);
							break;
					}
				}
				else {
					mWriterHandle.Write(vString);
				}
			}
			catch (Exception ex) {
				throw ex;
			}
		}
		/// <summary>
		/// イニシャライズ時にオープンしたファイルに文字列を改行付きで書き込む。
		/// </summary>
		/// <param name="vString"></param>
		/// <remarks></remarks>
		public void WriteLineNow(string vString)
		{
			try {
				if (string.IsNullOrEmpty(mNewLine) == false) {
					switch (mNewLine ?? "") {
						case "\r":	// MAC
							mWriterHandle.WriteLine(Regex.Replace(Regex.Replace(vString, @"\r\n", "\r"), @"\n", "\r")); // 改行コードの統一（\r\n と \n を \r に統一）
							break;

						case "\n":	// UNIX
							mWriterHandle.WriteLine(Regex.Replace(Regex.Replace(vString, @"\r\n", "\n"), @"\r", "\n")); // 改行コードの統一（\r\n と \r を \n に統一）
							break;

						case "\r\n":	// WINDOWS
							string newData;
							newData = Regex.Replace(vString, @"\r\n", "\r");
							newData = Regex.Replace(newData, @"\n", "\r");
							mWriterHandle.WriteLine(Regex.Replace(newData, @"\r", "\r\n")); // 改行コードの統一（\r\n に統一）
							break;

						default:
							mWriterHandle.WriteLine(vString);
							break;
					}
				}
				else {
					mWriterHandle.WriteLine(vString);
				}
			}
			catch (Exception ex) {
				throw ex;
			}
		}
		/// <summary>
		/// イニシャライズ時にオープンしたファイルをクローズする。
		/// </summary>
		/// <remarks></remarks>
		public void CloseWriterHandle()
		{
			// The field still holds the closed writer, so a later Dispose disposes it again, which
			// StreamWriter tolerates.
			if (mWriterHandle != null) {
				mWriterHandle.Close();
				mWriterHandle.Dispose();
			}
		}

		/// <summary>
		/// 改行コードを判定し対応する改行文字列を返す
		/// </summary>
		/// <param name="vString"></param>
		/// <returns></returns>
		/// <remarks></remarks>
		public string GetNewLineType(string vString)
		{
			// \r\n is tested first because such text also contains \r and \n. Text with no break
			// gives "\r\n".
			if (Regex.Match(vString, @"\r\n").Success) {
				return "\r\n";
			}
			if (Regex.Match(vString, @"\r").Success) {
				return "\r";
			}
			if (Regex.Match(vString, @"\n").Success) {
				return "\n";
			}
			return "\r\n";
		}

		/// <summary>
		/// ファイルの内容から、エンコーディングを判別する
		/// </summary>
		/// <param name="vFileName"></param>
		/// <returns></returns>
		/// <remarks>
		/// 
		/// </remarks>
		public Encoding GetEncodeingFromFile(string vFileName)
		{
			System.IO.FileStream fs = new System.IO.FileStream(vFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read);
			byte[] bytes = new byte[Convert.ToInt64(fs.Length - 1L + 1L)];
			fs.Read(bytes, 0, bytes.Length);
			fs.Close();
			return (GetEncodeingFromByteArray(bytes));
		}
		/// <summary>
		/// バイト配列から、エンコードを判別する
		/// </summary>
		/// <param name="byts"></param>
		/// <returns></returns>
		/// <remarks></remarks>
		public Encoding GetEncodeingFromByteArray(byte[] byts) {
			int i;
			int len = byts.Length;
			int bin = 0;
			int bin2 = 0;
			byte code1;
			byte code2;

			int sjis = 0;
			int euc = 0;
			int utf8 = 0;
			//Unicodeのチェック
			// Bytes up to 6, 0x7F and 0xFF mark the data as binary. If at least one of them is a
			// zero byte, not the last one, that follows a byte up to 0x7F, UTF-16 little-endian is
			// returned; otherwise null. Example: for "A\0B\0" the zero at index 1 counts, so
			// Encoding.Unicode is returned.
			for (i = 0; i <= len - 1; i++) {
				if (byts[i] <= 6 | byts[i] == 0x7F | byts[i] == 0xFF) {
					bin += 1;
					if (len - 1 > i && byts[i] == 0 && i > 0 && byts[i - 1] <= 0x7F)
						bin2 += 1;

				}

			}

			if (bin > 0) {
				if (bin2 > 0) {
					return Encoding.Unicode;
				}
				return null;
			}
			//jisのチェック
			for (i = 0; i <= len - 2; i++) {
				code1 = byts[i];
				code2 = byts[i + 1];
				// An escape byte followed by a byte of 0x80 or above returns ASCII. One followed
				// by any listed sequence returns code page 50220. The len checks keep the
				// look-ahead inside the array.
				if (code1 == 0x1B) {
					if ((code2 >= 0x80)) {
						return Encoding.ASCII;
					}
					if (len - 2 > i && code2 == 0x24 && byts[i + 2] == 0x40) {

						return Encoding.GetEncoding(50220);
					}

					if (len - 2 > i && code2 == 0x24 && byts[i + 2] == 0x42) {
						return Encoding.GetEncoding(50220);
					}

					if (len - 5 > i && code2 == 0x26 && byts[i + 2] == 0x40 && byts[i + 3] == 0x1B && byts[i + 4] == 0x24 && byts[i + 5] == 0x42) {
						return Encoding.GetEncoding(50220);
					}

					if (len - 3 > i && code2 == 0x24 && byts[i + 2] == 0x28 && byts[i + 3] == 0x44) {
						return Encoding.GetEncoding(50220);
					}

					if (len - 2 > i && code2 == 0x28 && (byts[i + 2] == 0x42 | byts[i + 2] == 0x4A)) {
						return Encoding.GetEncoding(50220);
					}

					if (len - 2 > i && (code2 == 0x28 & byts[i + 2] == 0x49)) {
						return Encoding.GetEncoding(50220);
					}

				}
			}

			//shiftjisのチェック
			// Each scoring loop adds the length of every byte pair or triple that fits its pattern
			// and then skips past it.
			for (i = 0; i <= len - 2; i++) {
				code1 = byts[i];
				code2 = byts[i + 1];
				if (code1 >= 0x81 && code1 <= 0x9F || code1 >= 0xE0 && code1 <= 0xFC) {

					if (code2 >= 0x40 && code2 <= 0x7E || code2 >= 0x80 && code2 <= 0xFC) {
						sjis += 2;
						i += 1;
					}


				}

			}

			//EUCのチェック
			for (i = 0; i <= len - 2; i++) {
				code1 = byts[i];
				code2 = byts[i + 1];
				if (code1 >= 0xA1 && code1 <= 0xFE && code2 >= 0xA1 && code2 <= 0xFE || code1 == 0x8E && code2 >= 0xA1 && code2 <= 0xDF) {
					euc += 2;
					i += 1;
				}
				else if (len - 2 > i && code1 == 0x8F && code2 >= 0xA1 && code2 <= 0xFE && byts[i + 2] >= 0xA1 && byts[i + 2] <= 0xFE) {
					euc += 3;
					i += 2;
				}

			}

			//UTF8のチェック
			for (i = 0; i <= len - 2; i++) {
				code1 = byts[i];
				code2 = byts[i + 1];
				if (code1 >= 0xC0 && code1 <= 0xDF && code2 >= 0x80 && code2 <= 0xBF) {
					utf8 += 2;
					i += 1;
				}
				else if (len - 2 > i && code1 >= 0xE0 && code1 <= 0xEF && code2 >= 0x80 && code2 <= 0xBF && byts[i + 2] >= 0x80 && byts[i + 2] <= 0xBF) {
					utf8 += 3;
					i += 2;
				}

			}

			//結論
			if (euc > sjis && euc > utf8) {
				return Encoding.GetEncoding(51932);
			}
			if (sjis > euc && sjis > utf8) {
				return Encoding.GetEncoding(932);
			}
			if (utf8 > euc && utf8 > sjis) {
				//BOM
				bool utf8BOM = false;
				// The returned encoding writes a BOM only when the input started with one.
				if (len >= 3 && byts[0] == 0xEF && byts[1] == 0xBB && byts[2] == 0xBF)
					utf8BOM = true;
				return new UTF8Encoding(utf8BOM);
			}

			return null;
		}

		public void Dispose()
		{
			if (mWriterHandle != null) {
				mWriterHandle.Dispose();
			}
		}

		~FileStreamClass()
		{
			// The writer and its stream are managed objects that may already be finalized, so
			// they are not touched here.
		}
	}
}
