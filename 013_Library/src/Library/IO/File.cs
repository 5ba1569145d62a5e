/*
 * Provides file utilities: counting lines by scanning byte ranges in parallel tasks, detecting the
 * first line-break sequence after any byte-order mark, lazily iterating reader lines, reading
 * shell type and display names, copying and moving under a conflict policy, retried deletion,
 * Recycle Bin removal, and granting ACL rights. Copy and Move share one flow. Their string
 * overloads parse options into enums; the enum overloads then normalize the suffix format, resolve
 * and create the destination folder, apply the policy, run the operation through Standard.Retry,
 * and in finally delete or restore any backup of an overwritten file. Only static read-only fields
 * are shared.
 */
using System;
using System.Text.RegularExpressions;

namespace Library.IO
{
    /// <summary>
    /// ファイル操作のためのスタティッククラスです。
    /// </summary>
    public class File : Base
    {
        /// <summary>
        /// Upper bound in milliseconds, passed to Task.Delay, on how long the free-name searches in
        /// Copy and Move may keep probing candidate names before giving up and throwing.
        /// </summary>
        private static readonly int MAX_TIMEOUT = 3000;
        /// <summary>
        /// Suffix used when the caller gives no format, or a format without any brace placeholder.
        /// In the pattern "{0}" + suffix + "{2}", slot 0 is the folder-qualified name without
        /// extension, slot 1 the sequence number and slot 2 the extension. With title X, sequence 2
        /// and ".txt" this yields "X (2).txt".
        /// </summary>
        private static readonly string DefaultSequenceNoSuffixFormatWhenFileExists = " ({1})";
        /// <summary>
        /// Matches one brace placeholder: an opening brace, optional digits, then any format text
        /// up to the closing brace, captured in group 1. Copy and Move use it to rewrite every
        /// placeholder to index 1 while keeping the format part, so "{2}" becomes "{1}" and
        /// "{0:000}" becomes "{1:000}".
        /// </summary>
        private static readonly Regex mReBrace = new Regex(@"\{\d*([^\}]*)\}");

        /// <summary>
        /// Describes one byte range of the file for NumberOfLines. Each task writes only to its own
        /// instance, so these properties need no locking.
        /// </summary>
        private class FileAreaInfo
        {
            public long Start { get; set; }
            public long Size { get; set; }
            /// <summary>
            /// Last byte read from this range. Only the last range's value is used, to decide
            /// whether the file ends without a final '\n'.
            /// </summary>
            public byte LastByte { get; set; }
            /// <summary>
            /// Number of '\n' bytes found inside this range.
            /// </summary>
            public int LineCount { get; set; }
        }

        /// <summary>
        /// Outcome of Copy and Move. It holds the name the file ended up under and a human-readable
        /// message, and is also returned when nothing was done. The name is empty when the source
        /// name was empty.
        /// </summary>
        public class Result
        {
            public string DestinationFileName { get; }
            public string Message { get; }
            public Result(string destinationFileName, string message)
            {
                this.DestinationFileName = destinationFileName;
                this.Message = message;
            }
        }

        /// <summary>
        /// Conflict policy for an existing destination. The string overloads accept the lower-cased
        /// member names, and an empty string means SeqNo.
        /// </summary>
        public enum BehaviorWhenFileExists : int
        {
            SeqNo = 0,
            Overwrite = 1,
            DoNothing = 2,
            Error = 3,
        }

        /// <summary>
        /// Whether destinationFileName is the target file itself or a folder into which the
        /// source's file name is placed.
        /// </summary>
        public enum DestinationType : int
        {
            File = 0,
            Folder = 1,
        }

        /// <summary>
        /// How Move transfers the file: a single File.Move, or File.Copy followed by File.Delete of
        /// the source.
        /// </summary>
        public enum MoveMethod : int
        {
            Move = 0,
            CopyDelete = 1,
        }

        /// <summary>
        /// テキストファイルの行数を取得します。
        /// </summary>
        public static int NumberOfLines(string fileName, int threadCount = 4, int bufferSize = 4)
        {
            // Values below 1 are clamped so the partition-size division never uses a zero or
            // negative count. bufferSize is in kilobytes and is scaled by 1024 afterwards.
            if (threadCount < 1)
            {
                threadCount = 1;
            }
            if (bufferSize < 1)
            {
                bufferSize = 1;
            }
            var fileSize = new System.IO.FileInfo(fileName).Length;
            // The +1 makes the ranges cover the whole file even when the size does not divide
            // evenly; the excess is trimmed after the loop. Example: 10 bytes and 4 threads give a
            // size of 3 and ranges starting at 0, 3, 6 and 9, covering 12 bytes. Small files can
            // yield fewer ranges than threads: 3 bytes and 4 threads give size 1 and three ranges.
            var partitionSize = fileSize / threadCount + 1;
            bufferSize *= 1024;
            var totalSize = (long)0;
            var areaList = new System.Collections.Generic.List<FileAreaInfo>();
            for (var start = (long)0; start < fileSize; start += partitionSize)
            {
                areaList.Add(new FileAreaInfo()
                {
                    Start = start,
                    Size = partitionSize,
                    LastByte = 0,
                    LineCount = 0,
                });
                totalSize += partitionSize;
            }
            // Only the last range can overshoot, so it alone is shortened. In the example its size
            // 3 changes by 10 - 12 to 1, ending exactly at byte 10. An empty file produces no
            // ranges at all.
            if (fileSize != totalSize)
            {
                areaList[areaList.Count - 1].Size += fileSize - totalSize;
            }
            var exceptions = new System.Collections.Generic.List<Exception>();
            var tasks = new System.Collections.Generic.List<System.Threading.Tasks.Task>();
            foreach (var fileAreaInfo in areaList)
            {
                // Each range opens its own read-only FileStream with FileShare.Read, so the tasks
                // never share a stream position. Exceptions are collected under a lock instead of
                // escaping the task.
                tasks.Add(System.Threading.Tasks.Task.Run(() =>
                {
                    try
                    {
                        fileAreaInfo.LineCount = 0;
                        var buffer = new byte[bufferSize];
                        using (var fileStream = new System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read))
                        {
                            fileStream.Seek(fileAreaInfo.Start, System.IO.SeekOrigin.Begin);
                            var rest = fileAreaInfo.Size;
                            while (0 < rest)
                            {
                                // Math.Min keeps each read inside this range's remaining byte
                                // count. Because the ranges are disjoint, each '\n' byte is
                                // counted by one range only.
                                var readSize = fileStream.Read(buffer, 0, (int)Math.Min(bufferSize, rest));
                                for (var i = 0; i < readSize; ++i)
                                {
                                    // Counts the raw byte 0x0A whatever the text encoding. A
                                    // "\r\n" pair counts once and a lone '\r' is not counted.
                                    if (buffer[i] == (byte)'\n')
                                    {
                                        ++fileAreaInfo.LineCount;
                                    }
                                }
                                // Overwritten on each read, so after the loop it holds the final
                                // byte of the range.
                                fileAreaInfo.LastByte = (0 < readSize) ? buffer[readSize - 1] : (byte)0;
                                rest -= readSize;
                            }
                        }
                    }
                    catch (Exception e)
                    {
                        lock (exceptions)
                        {
                            exceptions.Add(e);
                        }
                    }
                }));
            }
            // Blocks the calling thread until all range tasks finish, so every LineCount and
            // LastByte is final before they are summed.
            System.Threading.Tasks.Task
                .WhenAll(tasks)
                .Wait();

            // Only the first collected exception is rethrown and the others are dropped. The list
            // is ordered by when each catch ran, not by file position.
            if (0 < exceptions.Count)
            {
                throw exceptions[0];
            }

            var lines = 0;
            byte lastByte = 0;
            // After this loop lastByte holds the last range's final byte, which is the last byte
            // of the file.
            foreach (var fileAreaInfo in areaList)
            {
                lines += fileAreaInfo.LineCount;
                lastByte = fileAreaInfo.LastByte;
            }
            // A non-empty file whose last byte is not '\n' has an unterminated final line, which
            // is counted too. Examples: "a\nb" has one '\n' and ends in 'b', giving 2. "a\n" gives
            // 1, and an empty file gives 0.
            if (0 < fileSize && lastByte != (byte)'\n')
            {
                ++lines;
            }

            return lines;
        }

        /// <summary>
        /// テキストファイルの改行コードを取得します。
        /// </summary>
        public static string DetectLineFeedCode(string fileName, int bufferSize = 4)
        {
            // bufferSize is in kilobytes; values below 1 are clamped to 1 before scaling by 1024.
            if (bufferSize < 1)
            {
                bufferSize = 1;
            }
            bufferSize *= 1024;
            var buffer = new byte[bufferSize];
            // Holds up to the first four bytes, enough to recognise a UTF-32, UTF-8 or UTF-16
            // byte-order mark.
            var head = new byte[4];
            // Maps the two line-break bytes to their characters. Membership in this table is how
            // every scanned byte is classified as a break or not.
            var lfList = new System.Collections.Generic.Dictionary<byte, char>()
            {
                [(byte)'\r'] = '\r',
                [(byte)'\n'] = '\n',
            };
            var lfCodeList = new System.Text.StringBuilder();
            // Previous break byte seen. 0 is not a key in lfList, so it means no break has been
            // seen yet.
            byte prevLf = 0;
            using (var fileStream = new System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read))
            {
                var size = fileStream.Read(head, 0, head.Length);
                // index is the offset of the byte to inspect within each code unit, and step is
                // the code-unit width. -1 means no byte-order mark has been recognised yet.
                var index = -1;
                var step = -1;
                if (3 < size)
                {
                    // UTF-32 marks are checked first because the little-endian UTF-32 mark begins
                    // with the same FF FE bytes as the UTF-16 little-endian mark. No Seek is
                    // needed here, since reading head already consumed the four mark bytes.
                    if (head[0] == 0xFF && head[1] == 0xFE && head[2] == 0 && head[3] == 0)
                    {
                        index = 0;
                        step = 4;
                    }
                    else if (head[0] == 0 && head[1] == 0 && head[2] == 0xFE && head[3] == 0xFF)
                    {
                        // Big-endian UTF-32 keeps the low-order byte last, so offset 3 of each
                        // four-byte unit is inspected.
                        index = 3;
                        step = 4;
                    }
                }
                // UTF-8 mark: bytes are scanned one by one. The stream seeks back to just past the
                // three mark bytes, because reading head advanced it by up to four.
                if ((index < 0) && (2 < size) && head[0] == 0xEF && head[1] == 0xBB && head[2] == 0xBF)
                {
                    index = 0;
                    step = 1;
                    fileStream.Seek(3, System.IO.SeekOrigin.Begin);
                }
                // UTF-16 marks: only the low-order byte of each two-byte unit is inspected, offset
                // 0 for little-endian and 1 for big-endian, after seeking past the two mark bytes.
                if ((index < 0) && (1 < size))
                {
                    if (head[0] == 0xFF && head[1] == 0xFE)
                    {
                        index = 0;
                        step = 2;
                        fileStream.Seek(2, System.IO.SeekOrigin.Begin);
                    }
                    else if (head[0] == 0xFE && head[1] == 0xFF)
                    {
                        index = 1;
                        step = 2;
                        fileStream.Seek(2, System.IO.SeekOrigin.Begin);
                    }
                }

                if (index < 0)
                {
                    index = 0;
                    step = 1;
                    // BOMが付いていないのでファイルを巻き戻します。
                    fileStream.Seek(0, System.IO.SeekOrigin.Begin);
                }

                // isBreak lets the inner scan stop the outer read loop as soon as the sequence is
                // known, so the rest of the file is not read.
                var isBreak = false;
                while (!isBreak)
                {
                    // index is reapplied at the start of every buffer. The buffer is a multiple of
                    // 1024 bytes, so a full read keeps the stride aligned with the code units.
                    size = fileStream.Read(buffer, 0, buffer.Length);
                    if (size == 0)
                    {
                        break;
                    }
                    // Only the first line-break sequence is returned. Scanning stops at the first
                    // non-break byte after a break, or at a second break byte. Examples:
                    // "ab\r\ncd" gives "\r\n", "ab\ncd" gives "\n", "ab\n\ncd" gives "\n",
                    // "ab\n\rcd" gives "\n\r", and a file without breaks gives an empty string.
                    for (var i = index; i < size; i += step)
                    {
                        if (lfList.ContainsKey(buffer[i]))
                        {
                            // A second break byte ends the scan. It is appended only if it differs
                            // from the first, which turns CR followed by LF into "\r\n".
                            if (lfList.ContainsKey(prevLf))
                            {
                                if (prevLf != buffer[i])
                                {
                                    lfCodeList.Append(lfList[buffer[i]]);
                                }
                                isBreak = true;
                                break;
                            }
                            else
                            {
                                lfCodeList.Append(lfList[buffer[i]]);
                                prevLf = buffer[i];
                            }
                        }
                        else if (lfList.ContainsKey(prevLf))
                        {
                            // A non-break byte after a single break means the sequence was one
                            // character long.
                            isBreak = true;
                            break;
                        }
                    }
                }
            }

            // A break at the very end of the file is still returned, because the read loop ends at
            // end of stream with the collected character intact.
            return lfCodeList.ToString();
        }

        /// <summary>
        /// TextReader の内容をイテレートします。
        /// </summary>
        public static System.Collections.Generic.IEnumerable<string> Iterate(System.IO.TextReader reader)
        {
            // Lines are produced lazily, one ReadLine per MoveNext, and the loop ends when
            // ReadLine returns null at the end of input. The reader is not disposed here, so the
            // caller keeps ownership of it.
            while (true)
            {
                string line = reader.ReadLine();
                if (line == null) { break; }
                yield return line;
            }
        }

        /// <summary>
        /// StreamReader の内容をイテレートします。
        /// </summary>
        public static System.Collections.Generic.IEnumerable<string> Iterate(System.IO.StreamReader reader)
        {
            // For a StreamReader argument this overload is chosen over the TextReader one as the
            // more specific type. EndOfStream is checked before each ReadLine, so an empty stream
            // yields nothing and a trailing newline adds no extra empty line.
            while (!reader.EndOfStream)
            {
                yield return reader.ReadLine();
            }
        }

        /// <summary>
        /// 指定したファイルの種類名を取得します。
        /// </summary>
        /// <param name="fileName">ファイル名</param>
        /// <returns>ファイルの種類名</returns>
        /// <exception cref="Exception"></exception>
        public static string GetTypeName(string fileName)
        {
            // The two string fields are pre-filled to 260 and 80 characters, the sizes of the
            // display-name and type-name buffers in the Windows SHFILEINFO structure.
            var shFileInfo = new SHFILEINFO()
            {
                szDisplayName = new string('\0', 260),
                szTypeName = new string('\0', 80),
            };
            // The Windows SHGetFileInfo call, reached through Base, is passed no file attributes.
            // The SHGFI_TYPENAME flag asks it to fill szTypeName.
            var result = Base.SHGetFileInfo(
                fileName,
                0,
                ref shFileInfo,
                (uint)System.Runtime.InteropServices.Marshal.SizeOf(shFileInfo),
                SHGFI.SHGFI_TYPENAME);
            // Any return value other than 1 is treated as failure and reported with the file name.
            if (result.ToInt64() != 1)
            {
                throw new Exception("Windows API SHGetFileInfo でエラーが発生しました。指定されたファイルが存在しない。指定されたファイルに対するアクセス権が無い。などが考えられます。 " + fileName);
            }
            return shFileInfo.szTypeName;
        }

        /// <summary>
        /// 指定したファイルの表示名を取得します。
        /// </summary>
        /// <param name="fileName">ファイル名</param>
        /// <returns>ファイルの表示名</returns>
        /// <exception cref="Exception"></exception>
        public static string GetDisplayName(string fileName)
        {
            // Same call as in GetTypeName, but SHGFI_DISPLAYNAME asks the shell to fill
            // szDisplayName instead. The result is the shell's display name, not the path.
            var shFileInfo = new SHFILEINFO()
            {
                szDisplayName = new string('\0', 260),
                szTypeName = new string('\0', 80),
            };
            var result = Base.SHGetFileInfo(
                fileName,
                0,
                ref shFileInfo,
                (uint)System.Runtime.InteropServices.Marshal.SizeOf(shFileInfo),
                SHGFI.SHGFI_DISPLAYNAME);
            if (result.ToInt64() != 1)
            {
                throw new Exception("Windows API SHGetFileInfo でエラーが発生しました。指定されたファイルが存在しない。指定されたファイルに対するアクセス権が無い。などが考えられます。 " + fileName);
            }
            return shFileInfo.szDisplayName;
        }

        /// <summary>
        /// 指定したファイルをコピーします。
        /// </summary>
        /// <param name="sourceFileName">元のファイル</param>
        /// <param name="destinationFileName">コピー先のファイルまたはパス</param>
        /// <param name="behaviorWhenFileExists">"SeqNo" は sequenceNoSuffixFormatWhenFileExists の書式で付随番号を付けてコピーを行います。"Overwrite" はそのままの名前でコピーを行います。"DoNothing" はコピー先ファイルが存在した場合はコピーを行いません。"Error" はコピー先ファイルが存在した場合はエラーにします。</param>
        /// <param name="destinationType">"file" はコピー先がファイルだという指定です。（例：c:\data.txt）"folder" はコピー先がフォルダーだという指定です。（c:\data\）</param>
        /// <param name="sequenceNoSuffixFormatWhenFileExists">コピー先にファイルが存在した場合に "SeqNo" で付随番号を付けてコピーを行う際の書式です。"{2}" は数値です。（" ({1})"）" - {1}" は数値です。" - (A{1})" は数値を大文字アルファベットにします。" - (a{1})" は数値を小文字アルファベットにします。</param>
        /// <exception cref="Exception"></exception>
        /// <returns>ファイルをコピーしたファイル名</returns>
        public static Result Copy(string sourceFileName, string destinationFileName, string behaviorWhenFileExists, string destinationType, string sequenceNoSuffixFormatWhenFileExists = default)
        {
            // Maps the case-insensitive option strings onto the enums and delegates to the enum
            // overload. An empty string selects SeqNo or File, and any other unrecognised value
            // throws before the disk is touched. The strings are lower-cased with ToLower, so a
            // null option throws.
            var behaviorWhenFileExistsEnum = BehaviorWhenFileExists.SeqNo;
            var destinationTypeEnum = DestinationType.File;
            switch (behaviorWhenFileExists.ToLower())
            {
                case "seqno":
                case "":
                    behaviorWhenFileExistsEnum = BehaviorWhenFileExists.SeqNo;
                    break;
                case "overwrite":
                    behaviorWhenFileExistsEnum = BehaviorWhenFileExists.Overwrite;
                    break;
                case "donothing":
                    behaviorWhenFileExistsEnum = BehaviorWhenFileExists.DoNothing;
                    break;
                case "error":
                    behaviorWhenFileExistsEnum = BehaviorWhenFileExists.Error;
                    break;
                default:
                    throw new Exception("「移動先ファイル既存時の挙動」に使用できない値が指定されています。 " + behaviorWhenFileExists);
            }
            switch (destinationType.ToLower())
            {
                case "file":
                case "":
                    destinationTypeEnum = DestinationType.File;
                    break;
                case "folder":
                    destinationTypeEnum = DestinationType.Folder;
                    break;
                default:
                    throw new Exception("「移動先タイプ」に使用できない値が指定されています。 " + destinationType);
            }

            return Copy(sourceFileName, destinationFileName, behaviorWhenFileExistsEnum, destinationTypeEnum, sequenceNoSuffixFormatWhenFileExists);
        }

        /// <summary>
        /// 指定したファイルをコピーします。
        /// </summary>
        /// <param name="sourceFileName">元のファイル</param>
        /// <param name="destinationFileName">コピー先のファイルまたはパス</param>
        /// <param name="behaviorWhenFileExists">SeqNo は sequenceNoSuffixFormatWhenFileExists の書式で付随番号を付けてコピーを行います。Overwrite は destinationFileName と同じ名前でコピーを行います。失敗した場合は、destinationFileName が sequenceNoSuffixFormatWhenFileExists の書式で付随番号を付けてコピーを行います。DoNothing はコピー先ファイルが存在した場合はコピーを行いません。Error はコピー先ファイルが存在した場合はエラーにします。</param>
        /// <param name="destinationType">File はコピー先がファイルだという指定です。（例：c:\data.txt）Folder はコピー先がフォルダーだという指定です。（c:\data\）</param>
        /// <param name="sequenceNoSuffixFormatWhenFileExists">コピー先にファイルが存在した場合に SeqNo や Overwrite が失敗した場合で付随番号を付けてコピーを行う際の書式です。"{2}" は数値です。（" ({1})"）" - {1}" は数値です。" - (A{1})" は数値を大文字アルファベットにします。" - (a{1})" は数値を小文字アルファベットにします。</param>
        /// <exception cref="Exception"></exception>
        /// <returns>ファイルをコピーしたファイル名</returns>
        public static Result Copy(string sourceFileName, string destinationFileName, BehaviorWhenFileExists behaviorWhenFileExists = BehaviorWhenFileExists.SeqNo, DestinationType destinationType = DestinationType.File, string sequenceNoSuffixFormatWhenFileExists = default)
        {
            // excep is shared by every retry lambda below. After Standard.Retry reports failure,
            // the last caught exception can be put into the error message.
            Exception
                    excep = default;
            // isOverwrite and destinationBackupFileName drive the finally block. A non-empty
            // backup name means an existing destination was moved aside, and it must be deleted on
            // success or restored on failure.
            var                     isOverwrite = false;
            var  destinationBackupFileName = "";

            // Enum.IsDefined rejects integer values cast to the enum that match no member, for
            // example (BehaviorWhenFileExists)7.
            if (!System.Enum.IsDefined(typeof(BehaviorWhenFileExists), behaviorWhenFileExists))
            {
                throw new Exception($"「コピー先ファイル既存時の挙動」に使用できない値が指定されています。 {behaviorWhenFileExists}");
            }
            if (!System.Enum.IsDefined(typeof(DestinationType), destinationType))
            {
                throw new Exception($"「コピー先タイプ」に使用できない値が指定されています。 {destinationType}");
            }

            // Normalizes the caller's suffix format before any file work. " - {0:000}" becomes " -
            // {1:000}" so the sequence number fills it. "_copy", having no placeholder, becomes
            // "_copy ({1})". Null or empty gives the default " ({1})".
            if (string.IsNullOrEmpty(sequenceNoSuffixFormatWhenFileExists))
            {
                sequenceNoSuffixFormatWhenFileExists = DefaultSequenceNoSuffixFormatWhenFileExists;
            }
            else
            {
                sequenceNoSuffixFormatWhenFileExists = mReBrace.Replace(sequenceNoSuffixFormatWhenFileExists, m => "{1" + m.Groups[1].Value + "}");
            }
            if (!mReBrace.IsMatch(sequenceNoSuffixFormatWhenFileExists))
            {
                sequenceNoSuffixFormatWhenFileExists += DefaultSequenceNoSuffixFormatWhenFileExists;
            }

            // An empty source name is a no-op that returns an empty DestinationFileName rather
            // than an error. A missing source file, by contrast, throws.
            if (sourceFileName.Length == 0)
            {
                return new Result("", $"コピー元ファイル名が空文字列だった為、ファイルコピーは行いません。");
            }
            if (!System.IO.File.Exists(sourceFileName))
            {
                throw new Exception("コピー元ファイルが存在しません。 " + sourceFileName);
            }

            // With Folder, the source's file name is appended to the given folder, so the rest of
            // the method works with a full destination file name.
            if (destinationType == DestinationType.Folder)
            {
                destinationFileName = Library.IO.Path.Combine(destinationFileName, System.IO.Path.GetFileName(sourceFileName));
            }
            // An empty directory part means a bare file name relative to the current directory,
            // and no folder is created.
            var destinationFolderName = System.IO.Path.GetDirectoryName(destinationFileName);
            if (0 < destinationFolderName.Length)
            {
                if (!System.IO.Directory.Exists(destinationFolderName))
                {
                    // Folder creation goes through Standard.Retry. The lambda returns false on an
                    // exception so Retry can try again, and the last exception is kept for the
                    // message.
                    if (!Standard.Retry(() =>
                    {
                        try
                        {
                            System.IO.Directory.CreateDirectory(destinationFolderName);
                        }
                        catch (Exception e)
                        {
                            excep = e;
                            return false;
                        }
                        return true;
                    }))
                    {
                        throw new Exception("コピー先フォルダーの作成に失敗しました。 " + destinationFolderName + " (" + (excep?.GetType().FullName) + ": " + (excep?.Message) + ")");
                    }
                }
            }

            switch (behaviorWhenFileExists)
            {
                // SeqNo looks for a free name. Sequence 0 tries the destination unchanged, and a
                // positive sequence n fills formatText. For example, n = 2 with title X, extension
                // ".txt" and the default suffix gives "X (2).txt".
                case BehaviorWhenFileExists.SeqNo:
                    {
                        var            fileTitle = System.IO.Path.GetFileNameWithoutExtension(destinationFileName);
                        var  ext = System.IO.Path.GetExtension(destinationFileName);
                        var wkDestinationFileName = "";
                        fileTitle = Library.IO.Path.Combine(destinationFolderName, fileTitle);
                        var formatText = "{0}" + sequenceNoSuffixFormatWhenFileExists + "{2}";
                        var     seqNoExists = false;
                        // The search is bounded by time, not by count. Task.Delay starts a 3000 ms
                        // timer; once it completes the loop stops, and with no free name found an
                        // exception is thrown.
                        var            time = System.Threading.Tasks.Task.Delay(MAX_TIMEOUT);
                        foreach (var seq in Standard.Range(int.MaxValue))
                        {
                            if (time.IsCompleted)
                            {
                                break;
                            }
                            // A format that string.Format cannot parse, such as an unbalanced
                            // brace, ends the search here and leads to the same failure exception.
                            try
                            {
                                wkDestinationFileName = (0 < seq) ? string.Format(formatText, fileTitle, seq, ext) : destinationFileName;
                            }
                            catch
                            {
                                break;
                            }
                            if (!System.IO.File.Exists(wkDestinationFileName))
                            {
                                seqNoExists = true;
                                break;
                            }
                        }
                        if (!seqNoExists)
                        {
                            throw new Exception("コピー先ファイル名の作成に失敗しました。 " + sequenceNoSuffixFormatWhenFileExists);
                        }
                        destinationFileName = wkDestinationFileName;
                    }
                    break;
                // Overwrite only sets a flag; the existing file is moved aside below. File.Copy
                // without an overwrite argument fails when the destination exists.
                case BehaviorWhenFileExists.Overwrite:
                    isOverwrite = true;
                    break;
                // DoNothing returns without copying. Instead of throwing, it reports the existing
                // destination name and a message.
                case BehaviorWhenFileExists.DoNothing:
                    if (System.IO.File.Exists(destinationFileName))
                    {
                        return new Result(destinationFileName, "コピー先ファイルが存在する為、ファイルコピーは行いません。 " + sourceFileName + " → " + destinationFileName);
                    }
                    break;
                case BehaviorWhenFileExists.Error:
                    if (System.IO.File.Exists(destinationFileName))
                    {
                        throw new Exception("コピー先ファイルが存在します。 " + sourceFileName + " → " + destinationFileName);
                    }
                    break;
            }

            // The backup name is the first free "title copy (n).ext". Sequence 0 yields the
            // destination itself, which exists on this path, so it is not chosen. For title X and
            // ".txt", n = 1 gives "X copy (1).txt".
            if (isOverwrite && System.IO.File.Exists(destinationFileName))
            {
                var fileTitle = System.IO.Path.GetFileNameWithoutExtension(destinationFileName);
                var  ext = System.IO.Path.GetExtension(destinationFileName);
                var wkDestinationFileName = "";
                fileTitle = Library.IO.Path.Combine(destinationFolderName, fileTitle);
                var seqNoExists = false;
                var        time = System.Threading.Tasks.Task.Delay(MAX_TIMEOUT);
                foreach (var seq in Standard.Range(int.MaxValue))
                {
                    if (time.IsCompleted)
                    {
                        break;
                    }
                    wkDestinationFileName = (0 < seq) ? string.Format("{0} copy ({1}){2}", fileTitle, seq, ext) : destinationFileName;
                    if (!System.IO.File.Exists(wkDestinationFileName))
                    {
                        seqNoExists = true;
                        break;
                    }
                }
                if (!seqNoExists)
                {
                    throw new Exception("コピー先ファイルの退避ファイル名の作成に失敗しました。 " + wkDestinationFileName);
                }

                // If this rename fails, the method throws before the try block, so the restore
                // logic in finally does not run.
                destinationBackupFileName = wkDestinationFileName;
                if (!Standard.Retry(() =>
                {
                    try
                    {
                        System.IO.File.Move(destinationFileName, destinationBackupFileName);
                    }
                    catch (Exception e)
                    {
                        excep = e;
                        return false;
                    }
                    return true;
                }))
                {
                    throw new Exception("コピー先ファイルの退避リトライに失敗しました。 " + sourceFileName + " → " + destinationFileName + " (" + (excep?.GetType().FullName) + ": " + (excep?.Message) + ")");
                }
            }

            // result stays false until the copy succeeds. This tells the finally block whether to
            // discard the backup or roll back.
            var result = false;
            try
            {
                result = Standard.Retry(() =>
                {
                    try
                    {
                        System.IO.File.Copy(sourceFileName, destinationFileName);
                    }
                    catch (Exception e)
                    {
                        excep = e;
                        return false;
                    }
                    return true;
                });
                if (!result)
                {
                    throw new Exception("ファイルのコピーリトライに失敗しました。 " + sourceFileName + " → " + destinationFileName + " (" + (excep?.GetType().FullName) + ": " + (excep?.Message) + ")");
                }
            }
            finally
            {
                // Cleanup runs whether the copy succeeded or threw. On success only the backup is
                // deleted. On failure any destination file is deleted; then, if the backup exists
                // and the destination is gone, the backup is moved back. Errors here are swallowed
                // so they never replace the original exception, and cleanup retries ignore their
                // outcome.
                try
                {
                    if (result)
                    {
                        if (0 < destinationBackupFileName.Length)
                        {
                            if (System.IO.File.Exists(destinationBackupFileName))
                            {
                                Standard.Retry(() =>
                                {
                                    try
                                    {
                                        System.IO.File.Delete(destinationBackupFileName);
                                    }
                                    catch (Exception e)
                                    {
                                        excep = e;
                                        return false;
                                    }
                                    return true;
                                });
                            }
                        }
                    }
                    else
                    {
                        if (System.IO.File.Exists(destinationFileName))
                        {
                            Standard.Retry(() =>
                            {
                                try
                                {
                                    System.IO.File.Delete(destinationFileName);
                                }
                                catch
                                {
                                    return false;
                                }
                                return true;
                            });
                        }
                        if (0 < destinationBackupFileName.Length)
                        {
                            if (System.IO.File.Exists(destinationBackupFileName))
                            {
                                if (!System.IO.File.Exists(destinationFileName))
                                {
                                    Standard.Retry(() =>
                                    {
                                        try
                                        {
                                            System.IO.File.Move(destinationBackupFileName, destinationFileName);
                                        }
                                        catch (Exception e)
                                        {
                                            excep = e;
                                            return false;
                                        }
                                        return true;
                                    });
                                }
                            }
                        }
                    }
                }
                catch
                {
                }
            }
            // The returned name may differ from the requested one, when SeqNo picked a numbered
            // name or Folder appended the source file name.
            return new Result(destinationFileName, sourceFileName + " から " + destinationFileName + " へコピーしました。");
        }

        /// <summary>
        /// 指定したファイルを移動します。
        /// </summary>
        /// <param name="sourceFileName">元のファイル</param>
        /// <param name="destinationFileName">移動先のファイルまたはパス</param>
        /// <param name="behaviorWhenFileExists">"SeqNo" は sequenceNoSuffixFormatWhenFileExists の書式で付随番号を付けて移動を行います。"Overwrite" はそのままの名前で移動を行います。"DoNothing" は移動先ファイルが存在した場合は移動を行いません。"Error" は移動先ファイルが存在した場合はエラーにします。</param>
        /// <param name="destinationType">"file" は移動先がファイルだという指定です。（例：c:\data.txt）"folder" は移動先がフォルダーだという指定です。（c:\data\）</param>
        /// <param name="moveMethod">"move" は名前変更（＝目的地で同じドライブ）とみなして単純にファイルを移動します。（例：c:\data.txt → c:\data1.txt）"copyDelete" は目的地で異なるドライブだとみなしてファイルのコピーして元ファイルを削除します。（例：c:\data.txt → d:\data.txt）</param>
        /// <param name="sequenceNoSuffixFormatWhenFileExists">移動先にファイルが存在した場合に "SeqNo" で付随番号を付けて移動を行う際の書式です。"{2}" は数値です。（" ({1})"）" - {1}" は数値です。" - (A{1})" は数値を大文字アルファベットにします。" - (a{1})" は数値を小文字アルファベットにします。</param>
        /// <exception cref="Exception"></exception>
        /// <returns>ファイルを移動したファイル名</returns>
        public static Result Move(string sourceFileName, string destinationFileName, string behaviorWhenFileExists, string destinationType, string moveMethod, string sequenceNoSuffixFormatWhenFileExists = default)
        {
            // Same parsing as the Copy string overload, plus the move method, where an empty
            // string selects CopyDelete.
            var behaviorWhenFileExistsEnum = BehaviorWhenFileExists.SeqNo;
            var destinationTypeEnum = DestinationType.File;
            var moveMethodEnum = MoveMethod.CopyDelete;
            switch (behaviorWhenFileExists.ToLower())
            {
                case "seqno":
                case "":
                    behaviorWhenFileExistsEnum = BehaviorWhenFileExists.SeqNo;
                    break;
                case "overwrite":
                    behaviorWhenFileExistsEnum = BehaviorWhenFileExists.Overwrite;
                    break;
                case "donothing":
                    behaviorWhenFileExistsEnum = BehaviorWhenFileExists.DoNothing;
                    break;
                case "error":
                    behaviorWhenFileExistsEnum = BehaviorWhenFileExists.Error;
                    break;
                default:
                    throw new Exception("「移動先ファイル既存時の挙動」に使用できない値が指定されています。 " + behaviorWhenFileExists);
            }
            switch (destinationType.ToLower())
            {
                case "file":
                case "":
                    destinationTypeEnum = DestinationType.File;
                    break;
                case "folder":
                    destinationTypeEnum = DestinationType.Folder;
                    break;
                default:
                    throw new Exception("「移動先タイプ」に使用できない値が指定されています。 " + destinationType);
            }
            switch (moveMethod.ToLower())
            {
                case "copydelete":
                case "":
                    moveMethodEnum = MoveMethod.CopyDelete;
                    break;
                case "move":
                    moveMethodEnum = MoveMethod.Move;
                    break;
                default:
                    throw new Exception("「移動方式」に使用できない値が指定されています。 " + moveMethod);
            }

            return Move(sourceFileName, destinationFileName, behaviorWhenFileExistsEnum, destinationTypeEnum, moveMethodEnum, sequenceNoSuffixFormatWhenFileExists);
        }

        /// <summary>
        /// 指定したファイルを移動します。
        /// </summary>
        /// <param name="sourceFileName">元のファイル</param>
        /// <param name="destinationFileName">移動先のファイルまたはパス</param>
        /// <param name="behaviorWhenFileExists">SeqNo は sequenceNoSuffixFormatWhenFileExists の書式で付随番号を付けて移動を行います。Overwrite は移動先ファイルと同じ名前で移動を行います。失敗した場合は、destinationFileName が sequenceNoSuffixFormatWhenFileExists の書式で付随番号を付けて移動を行います。DoNothing は移動先ファイルが存在した場合は移動を行いません。Error は移動先ファイルが存在した場合はエラーにします。</param>
        /// <param name="destinationType">File は移動先がファイルだという指定です。（例：c:\data.txt）Folder は移動先がフォルダーだという指定です。（c:\data\）</param>
        /// <param name="moveMethod">Move は名前変更（＝目的地で同じドライブ）とみなして単純にファイルを移動します。（例：c:\data.txt → c:\data1.txt）CopyDelete は目的地で異なるドライブだとみなしてファイルのコピーして元ファイルを削除します。（例：c:\data.txt → d:\data.txt）</param>
        /// <param name="sequenceNoSuffixFormatWhenFileExists">移動先にファイルが存在した場合に SeqNoやOverwrite が失敗した場合で付随番号を付けて移動を行う際の書式です。"{2}" は数値です。（" ({1})"）" - {1}" は数値です。" - (A{1})" は数値を大文字アルファベットにします。" - (a{1})" は数値を小文字アルファベットにします。</param>
        /// <exception cref="Exception"></exception>
        /// <returns>ファイルを移動したファイル名</returns>
        public static Result Move(string sourceFileName, string destinationFileName, BehaviorWhenFileExists behaviorWhenFileExists = BehaviorWhenFileExists.SeqNo, DestinationType destinationType = DestinationType.File, MoveMethod moveMethod = MoveMethod.CopyDelete, string sequenceNoSuffixFormatWhenFileExists = default)
        {
            // Shares its structure with the Copy overload. excep keeps the last retry failure for
            // messages, and a non-empty destinationBackupFileName marks an overwritten destination
            // that finally must delete or restore.
            Exception
                    excep = default;
            var                     isOverwrite = false;
            var  destinationBackupFileName = "";

            if (!System.Enum.IsDefined(typeof(BehaviorWhenFileExists), behaviorWhenFileExists))
            {
                throw new Exception($"「移動先ファイル既存時の挙動」に使用できない値が指定されています。 {behaviorWhenFileExists}");
            }
            if (!System.Enum.IsDefined(typeof(DestinationType), destinationType))
            {
                throw new Exception($"「移動先タイプ」に使用できない値が指定されています。 {destinationType}");
            }
            // MoveMethod is validated as well, because it decides between a rename and a copy
            // followed by a delete.
            if (!System.Enum.IsDefined(typeof(MoveMethod), moveMethod))
            {
                throw new Exception($"「移動方式」に使用できない値が指定されています。 {moveMethod}");
            }

            // Same normalization as in Copy: every placeholder is rewritten to index 1, and a
            // format without one gets the default suffix appended.
            if (string.IsNullOrEmpty(sequenceNoSuffixFormatWhenFileExists))
            {
                sequenceNoSuffixFormatWhenFileExists = DefaultSequenceNoSuffixFormatWhenFileExists;
            }
            else
            {
                sequenceNoSuffixFormatWhenFileExists = mReBrace.Replace(sequenceNoSuffixFormatWhenFileExists, m => "{1" + m.Groups[1].Value + "}");
            }
            if (!mReBrace.IsMatch(sequenceNoSuffixFormatWhenFileExists))
            {
                sequenceNoSuffixFormatWhenFileExists += DefaultSequenceNoSuffixFormatWhenFileExists;
            }

            // An empty source name returns an empty DestinationFileName without moving anything.
            if (sourceFileName.Length == 0)
            {
                return new Result("", $"移動元ファイル名が空文字列だった為、ファイル移動は行いません。");
            }
            if (!System.IO.File.Exists(sourceFileName))
            {
                throw new Exception("移動元ファイルが存在しません。 " + sourceFileName);
            }

            if (destinationType == DestinationType.Folder)
            {
                destinationFileName = Library.IO.Path.Combine(destinationFileName, System.IO.Path.GetFileName(sourceFileName));
            }
            // GetDirectoryName of the final destination decides whether a folder must be created.
            // An empty result means the current directory is used as is.
            var destinationFolderName = System.IO.Path.GetDirectoryName(destinationFileName);
            if (0 < destinationFolderName.Length)
            {
                if (!System.IO.Directory.Exists(destinationFolderName))
                {
                    // A folder-creation failure throws before any file is touched.
                    if (!Standard.Retry(() =>
                    {
                        try
                        {
                            System.IO.Directory.CreateDirectory(destinationFolderName);
                        }
                        catch (Exception e)
                        {
                            excep = e;
                            return false;
                        }
                        return true;
                    }))
                    {
                        throw new Exception("コピー先フォルダーの作成に失敗しました。 " + destinationFolderName + " (" + (excep?.GetType().FullName) + ": " + (excep?.Message) + ")");
                    }
                }
            }

            switch (behaviorWhenFileExists)
            {
                // Same free-name search as in Copy, bounded by MAX_TIMEOUT. A malformed format and
                // the timeout both end in an exception.
                case BehaviorWhenFileExists.SeqNo:
                    {
                        var            fileTitle = System.IO.Path.GetFileNameWithoutExtension(destinationFileName);
                        var  ext = System.IO.Path.GetExtension(destinationFileName);
                        var wkDestinationFileName = "";
                        fileTitle = Library.IO.Path.Combine(destinationFolderName, fileTitle);
                        var formatText = "{0}" + sequenceNoSuffixFormatWhenFileExists + "{2}";
                        var     seqNoExists = false;
                        var            time = System.Threading.Tasks.Task.Delay(MAX_TIMEOUT);
                        foreach (var seq in Standard.Range(int.MaxValue))
                        {
                            if (time.IsCompleted)
                            {
                                break;
                            }
                            try
                            {
                                wkDestinationFileName = (0 < seq) ? string.Format(formatText, fileTitle, seq, ext) : destinationFileName;
                            }
                            catch
                            {
                                break;
                            }
                            if (!System.IO.File.Exists(wkDestinationFileName))
                            {
                                seqNoExists = true;
                                break;
                            }
                        }
                        if (!seqNoExists)
                        {
                            throw new Exception("移動先ファイル名の作成に失敗しました。 " + sequenceNoSuffixFormatWhenFileExists);
                        }
                        destinationFileName = wkDestinationFileName;
                    }
                    break;
                case BehaviorWhenFileExists.Overwrite:
                    isOverwrite = true;
                    break;
                case BehaviorWhenFileExists.DoNothing:
                    if (System.IO.File.Exists(destinationFileName))
                    {
                        return new Result(destinationFileName, "移動先ファイルが存在する為、ファイル移動は行いません。 " + sourceFileName + " → " + destinationFileName);
                    }
                    break;
                case BehaviorWhenFileExists.Error:
                    if (System.IO.File.Exists(destinationFileName))
                    {
                        throw new Exception("移動先ファイルが存在します。 " + sourceFileName + " → " + destinationFileName);
                    }
                    break;
            }

            // The existing destination is renamed to the first free "title move (n).ext", so
            // File.Move and File.Copy can use the plain destination name. For title X and ".txt",
            // n = 1 gives "X move (1).txt".
            if (isOverwrite && System.IO.File.Exists(destinationFileName))
            {
                var fileTitle = System.IO.Path.GetFileNameWithoutExtension(destinationFileName);
                var  ext = System.IO.Path.GetExtension(destinationFileName);
                var wkDestinationFileName = "";
                fileTitle = Library.IO.Path.Combine(destinationFolderName, fileTitle);
                var seqNoExists = false;
                var        time = System.Threading.Tasks.Task.Delay(MAX_TIMEOUT);
                foreach (var seq in Standard.Range(int.MaxValue))
                {
                    if (time.IsCompleted)
                    {
                        break;
                    }
                    wkDestinationFileName = (0 < seq) ? string.Format("{0} move ({1}){2}", fileTitle, seq, ext) : destinationFileName;
                    if (!System.IO.File.Exists(wkDestinationFileName))
                    {
                        seqNoExists = true;
                        break;
                    }
                }
                if (!seqNoExists)
                {
                    throw new Exception("移動先ファイルの退避ファイル名の作成に失敗しました。 " + wkDestinationFileName);
                }

                destinationBackupFileName = wkDestinationFileName;
                if (!Standard.Retry(() =>
                {
                    try
                    {
                        System.IO.File.Move(destinationFileName, destinationBackupFileName);
                    }
                    catch (Exception e)
                    {
                        excep = e;
                        return false;
                    }
                    return true;
                }))
                {
                    throw new Exception("移動先ファイルの退避リトライに失敗しました。 " + sourceFileName + " → " + destinationFileName + " (" + (excep?.GetType().FullName) + ": " + (excep?.Message) + ")");
                }
            }

            var result = false;
            try
            {
                // Move performs a single File.Move, which takes the destination name as given.
                if (moveMethod == MoveMethod.Move)
                {
                    result = Standard.Retry(() =>
                    {
                        try
                        {
                            System.IO.File.Move(sourceFileName, destinationFileName);
                        }
                        catch (Exception e)
                        {
                            excep = e;
                            return false;
                        }
                        return true;
                    });
                    if (!result)
                    {
                        throw new Exception("ファイルの移動リトライに失敗しました。 " + sourceFileName + " → " + destinationFileName + " (" + (excep?.GetType().FullName) + ": " + (excep?.Message) + ")");
                    }
                }
                else
                {
                    // CopyDelete copies first and deletes the source only after the copy
                    // succeeded, so a failed copy leaves the source untouched.
                    result = Standard.Retry(() =>
                    {
                        try
                        {
                            System.IO.File.Copy(sourceFileName, destinationFileName);
                        }
                        catch (Exception e)
                        {
                            excep = e;
                            return false;
                        }
                        return true;
                    });
                    if (!result)
                    {
                        throw new Exception("ファイルのコピーリトライに失敗しました。 " + sourceFileName + " → " + destinationFileName + " (" + (excep?.GetType().FullName) + ": " + (excep?.Message) + ")");
                    }
                    // If deleting the source fails, result is false. The finally block then
                    // removes the new copy and restores any backup, leaving the source as the only
                    // copy.
                    result = Standard.Retry(() =>
                    {
                        try
                        {
                            System.IO.File.Delete(sourceFileName);
                        }
                        catch (Exception e)
                        {
                            excep = e;
                            return false;
                        }
                        return true;
                    });
                    if (!result)
                    {
                        throw new Exception("ファイルの削除リトライに失敗しました。 " + sourceFileName + " → " + destinationFileName + " (" + (excep?.GetType().FullName) + ": " + (excep?.Message) + ")");
                    }
                }
                // The Result is built inside try, so the finally cleanup, including deletion of
                // the backup, still runs before the value reaches the caller.
                return new Result(destinationFileName, sourceFileName + " から " + destinationFileName + " へ移動しました。");
            }

            finally
            {
                // Same rollback as in Copy. On success the backup is deleted. On failure the
                // destination is deleted, and the backup is moved back when the destination is
                // gone. Cleanup errors are swallowed.
                try
                {
                    if (result)
                    {
                        if (0 < destinationBackupFileName.Length)
                        {
                            if (System.IO.File.Exists(destinationBackupFileName))
                            {
                                Standard.Retry(() =>
                                {
                                    try
                                    {
                                        System.IO.File.Delete(destinationBackupFileName);
                                    }
                                    catch (Exception e)
                                    {
                                        excep = e;
                                        return false;
                                    }
                                    return true;
                                });
                            }
                        }
                    }
                    else
                    {
                        if (System.IO.File.Exists(destinationFileName))
                        {
                            Standard.Retry(() =>
                            {
                                try
                                {
                                    System.IO.File.Delete(destinationFileName);
                                }
                                catch
                                {
                                    return false;
                                }
                                return true;
                            });
                        }
                        if (0 < destinationBackupFileName.Length)
                        {
                            if (System.IO.File.Exists(destinationBackupFileName))
                            {
                                if (!System.IO.File.Exists(destinationFileName))
                                {
                                    Standard.Retry(() =>
                                    {
                                        try
                                        {
                                            System.IO.File.Move(destinationBackupFileName, destinationFileName);
                                        }
                                        catch (Exception e)
                                        {
                                            excep = e;
                                            return false;
                                        }
                                        return true;
                                    });
                                }
                            }
                        }
                    }
                }
                catch
                {
                }
            }
        }

        /// <summary>
        /// 指定したファイルを削除します。
        /// </summary>
        /// <param name="sourceFileName">ファイルまたはパス</param>
        /// <exception cref="Exception"></exception>
        public static void Delete(string sourceFileName)
        {
            // Deleting a file that does not exist counts as success. The check is repeated inside
            // each retry, so a file removed elsewhere between attempts also ends the loop. The
            // method throws, with the last exception's details, only when Standard.Retry gives up.
            Exception
                                excep = default;
            {
                if (!Standard.Retry(() =>
                {
                    if (!System.IO.File.Exists(sourceFileName))
                    {
                        return true;
                    }
                    try
                    {
                        System.IO.File.Delete(sourceFileName);
                    }
                    catch (Exception e)
                    {
                        excep = e;
                        return false;
                    }
                    return true;
                }))
                {
                    throw new Exception("ファイルの削除リトライに失敗しました。 " + sourceFileName + " (" + (excep?.GetType().FullName) + ": " + (excep?.Message) + ")");
                }
            }
        }

        /// <summary>
        /// 指定したファイルをゴミ箱に移動または完全に削除します。
        /// </summary>
        /// <param name="handle">親ウインドハンドル</param>
        /// <param name="sourceFileName">ファイルまたはパス</param>
        /// <param name="allowUndo">true であればゴミ箱に移動し、 false であれば完全に削除します。</param>
        /// <exception cref="Exception"></exception>
        public static void Remove(System.IntPtr handle, string sourceFileName, bool allowUndo = true)
        {
            // The flags suppress progress UI, confirmation prompts and error dialogs, so the shell
            // deletion runs without user interaction. FOF_ALLOWUNDO is added only when allowUndo
            // is true; it sends the file to the Recycle Bin instead of deleting it permanently.
            var flags = FOFlags.FOF_SILENT |
                            FOFlags.FOF_NOCONFIRMATION |
                            FOFlags.FOF_FILESONLY |
                            FOFlags.FOF_NOCONFIRMMKDIR |
                            FOFlags.FOF_NOERRORUI;
            if (allowUndo)
            {
                flags |= FOFlags.FOF_ALLOWUNDO;
            }
            // The shell reads pFrom as a null-separated list ended by an empty entry, so a null
            // character is appended after the single name. pTo is unused for a delete.
            var lpFileOp = new SHFILEOPSTRUCT()
            {
                hwnd = handle,
                wFunc = FOFunc.FO_DELETE,
                pFrom = sourceFileName + "\0",
                pTo = null,
                fFlags = flags,
                fAnyOperationsAborted = false,
                hNameMappings = System.IntPtr.Zero,
                lpszProgressTitle = "Remove File",
            };
            var result = Base.SHFileOperation(ref lpFileOp);
            // SHFileOperation returns 0 on success. Any other value is reported as an exception
            // that names the file.
            if (result != 0)
            {
                throw new Exception("Windows API SHFileOperation でエラーが発生しました。指定されたファイルやフォルダーが存在しない。指定されたファイルやフォルダーに対するアクセス権が無い。指定されたフォルダーをカレントフォルダーにしているプロセスが存在する。指定されたファイルをオープンしているプロセスが存在する。などが考えられます。 " + sourceFileName);
            }
        }

        /// <summary>
        /// 指定したファイルをゴミ箱に移動または完全に削除します。
        /// </summary>
        /// <param name="sourceFileName">ファイルまたはパス</param>
        /// <param name="allowUndo">true であればゴミ箱に移動し、 false であれば完全に削除します。</param>
        /// <exception cref="Exception"></exception>
        public static void Remove(string sourceFileName, bool allowUndo = true)
        {
            // Passes a zero window handle, so the operation has no owner window.
            Remove(System.IntPtr.Zero, sourceFileName, allowUndo);
        }

        /// <summary>
        /// ユーザーまたはグループの権利をACLに追加する。
        /// </summary>
        /// <param name="userOrGroup">ユーザーまたはグループ（例：BUILTIN\Users）</param>
        /// <param name="rights">ユーザーまたはグループに与える権利</param>
        /// <param name="fileName">権利を与えるファイルまたはパス（例：C:\Program Files\App\App.exe）</param>
        public static void AddRightsToAccessControl(string userOrGroup, System.Security.AccessControl.FileSystemRights rights, string fileName)
        {
            // The rule grants the requested rights with no inheritance or propagation flags, which
            // suits single files.
            var fileAccessRule = new System.Security.AccessControl.FileSystemAccessRule(
                userOrGroup,
                rights,
                System.Security.AccessControl.InheritanceFlags.None,
                System.Security.AccessControl.PropagationFlags.None,
                System.Security.AccessControl.AccessControlType.Allow);

            // Applied to each matching file. The rule is added only when no Allow rule for the
            // same account already contains every requested right. The ACL is written back only
            // when it changed.
            var adding = new System.Action<string>(_fileName =>
            {
                System.Security.AccessControl.FileSecurity
                                setting = null;
                // A file that disappeared after enumeration is skipped silently.
                if (System.IO.File.Exists(_fileName))
                {
                    setting = System.IO.File.GetAccessControl(_fileName);
                }
                else
                {
                    return;
                }
                var exists = false;
                var same = false;
                foreach (System.Security.AccessControl.FileSystemAccessRule access in setting.GetAccessRules(true, true, typeof(System.Security.Principal.NTAccount)))
                {
                    // A rule whose identity cannot be read or cast is skipped rather than aborting
                    // the whole check.
                    try
                    {
                        if (((System.Security.Principal.NTAccount)access.IdentityReference).Value.ToLower() == userOrGroup.ToLower())
                        {
                            exists = true;
                            // An existing allow rule counts as enough only if it already includes every
                            // requested right. Extra rights are allowed.
                            if (access.AccessControlType == System.Security.AccessControl.AccessControlType.Allow && (access.FileSystemRights & rights) == rights)
                            {
                                same = true;
                                break;
                            }
                        }
                    }
                    catch
                    {
                    }
                }

                // exists without same means the account has rules, but none that already grants
                // all requested rights, for example only a Deny rule or an Allow rule with fewer
                // rights. In both cases the rule is added, just as for a missing account.
                var isChange = false;
                if (exists)
                {
                    if (!same)
                    {
                        // AddAccessRule merges this rule into the account's Allow rules, so
                        // rights already granted are kept.
                        setting?.AddAccessRule(fileAccessRule);
                        isChange = true;
                    }
                }
                else
                {
                    setting?.AddAccessRule(fileAccessRule);
                    isChange = true;
                }
                if (isChange && setting != null)
                {
                    System.IO.File.SetAccessControl(_fileName, setting);
                }
            });

            // fileName is split into a folder and a name that may contain wildcards, and
            // EnumerateFiles applies the rule to every match in that folder only. "C:\App\*.exe"
            // updates each .exe directly in C:\App, and a bare "*.txt" uses the current directory.
            var dp = System.IO.Path.GetDirectoryName(fileName);
            var fn = System.IO.Path.GetFileName(fileName);
            if (dp.Length == 0)
            {
                dp = ".";
            }

            // A pattern that matches no file does nothing and raises no error.
            var enumFiles = System.IO.Directory.EnumerateFiles(dp, fn, System.IO.SearchOption.TopDirectoryOnly);
            foreach (var enumFileName in enumFiles)
            {
                adding.Invoke(enumFileName);
            }
        }
    }
}
