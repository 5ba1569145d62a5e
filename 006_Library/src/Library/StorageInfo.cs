/*
 * Resolves a path, a wildcard pattern or a share path to the drive letter or UNC share it lives
 * on. The constructor captures that storage's name, label, type and sizes once. Drive letters are
 * read through DriveInfo plus a QueryDosDevice check for SUBST drives, and shares go through
 * GetDiskFreeSpaceEx.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using System.IO;
using static Library.Standard;

namespace Library
{
	namespace IO
	{
		public class FolderAlreadyExistsException : System.IO.IOException
		{
			public FolderAlreadyExistsException(string message) : base(message) { }
		}

		public class StorageInfo : Base
		{
			/// <summary>
			/// Group 1 is a drive letter directly followed by ':', and group 2 is a
			/// "\\server\share" prefix; letters match in either case. Example: "d:\x" gives group 1
			/// "d", and "\\srv\pub\a.txt" gives group 2 "\\srv\pub".
			/// </summary>
			private static readonly Regex mReStorageName = new Regex(@"^(?i:([A-Z])(?=:)|(\\\\[^\\/:\|<>]+\\[^\\/:\|<>]+))");

			public string Name { get; internal set; } = null;
			public string Label { get; internal set; } = null;
			public StorageType Type { get; internal set; } = StorageType.Drive;
			public DriveType RawType { get; internal set; }
			public bool IsSubst { get; internal set; } = false;
			public long TotalSize { get; internal set; } = 0L;
			public long TotalFreeSpace { get; internal set; } = 0L;
			public long AvailableFreeSpace { get; internal set; } = 0L;

			public StorageInfo(string fileName)
			{
				// '*' and '?' become '.' before GetFullPath, so a pattern such as "C:\logs\*.txt"
				// resolves like an ordinary path; relative paths resolve against the current
				// directory.
				var match = mReStorageName.Match(Path.GetFullPath(fileName.Replace("*", ".").Replace("?", ".")));
				if (match.Success)
				{
					var letter = match.Groups[1].Value;
					var networkPath = match.Groups[2].Value;

					if (string.IsNullOrWhiteSpace(letter)) // ドライブレターの指定なし…ネットワーク共有
					{
						// The share root is passed with a trailing backslash, and the unsigned
						// sizes it returns are cast to long.
						if (!GetDiskFreeSpaceEx(networkPath + "\\", out var available, out var total, out var free))
							throw new Exception("共有フォルダー情報の取得に失敗しました。 " + networkPath);

						Name = networkPath;
						Label = string.Empty;
						Type = StorageType.ShareFolder;
						RawType = DriveType.Network;
						IsSubst = false;
						TotalSize = (long)total;
						TotalFreeSpace = (long)free;
						AvailableFreeSpace = (long)available;
					}
					else // ドライブレターあり…ストレージ
					{
						letter = letter.ToUpper();
						// DriveInfo's label and size reads throw IOException when the drive is not
						// ready, so the constructor throws too.
						var info = new DriveInfo(letter);

						Name = letter;
						Label = info.VolumeLabel;
						Type = StorageType.Drive;
						RawType = info.DriveType;
						IsSubst = IsSubstDrive(letter);
						TotalSize = info.TotalSize;
						TotalFreeSpace = info.TotalFreeSpace;
						AvailableFreeSpace = info.AvailableFreeSpace;
					}
				}
				else
				{
					throw new Exception("ストレージ情報の取得に失敗しました。 " + fileName);
				}
			}

			[DllImport("kernel32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
			private static extern uint QueryDosDevice(string lpDeviceName, StringBuilder lpTargetPath, int ucchMax);

			private static bool IsSubstDrive(string driveLetter)
			{
				var sb = new StringBuilder(260);//MAX_PATH

				if (driveLetter.Length == 1)
					driveLetter += ":";
				// A zero return means the device could not be queried, and the drive counts as not
				// substituted. Example: SUBST drive "X" is queried as "X:" and maps to a target
				// like "\??\C:\work"; the result is true only when that prefix is present and
				// "C:\work" exists as a folder.
				if (0 == QueryDosDevice(driveLetter.TrimEnd('\\'), sb, sb.Capacity))
					return false;

				var ret = sb.ToString();
				return ret.StartsWith(@"\??\") && Directory.Exists(ret.Substring(4));
			}
		}
	}
}
