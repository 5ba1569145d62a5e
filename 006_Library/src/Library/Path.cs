/*
 * Static helpers for Windows-style path strings. Most wrap System.IO.Path, but extension handling,
 * dot-segment and wildcard checks, drive-letter casing and combining follow their own rules.
 * GetExtension and GetFileNameWithoutExtension share one regex, so a leading-dot name such as
 * ".bashrc" has no extension, and Combine always joins with a backslash.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.IO;
using static Library.Standard;

namespace Library
{
	namespace IO
	{
		public class Path : Base
		{
			/// <summary>
			/// Matches the last dot plus the text after it when that text has no dot or separator,
			/// unless only dots stand between the dot and the start or a separator. Examples:
			/// "a.tar.gz" gives ".gz", "a." gives ".", and ".bashrc" and "dir\..x" give no match.
			/// </summary>
			private static readonly Regex mReExtension = new Regex(@"(?<!(?:^|[\\/])\.*)\.[^\.\\/]*$");
			/// <summary>
			/// True when some segment is exactly "." or "..", with backslash as the only separator:
			/// "a\..\b" matches, while "a/../b" and "a\...\b" do not.
			/// </summary>
			private static readonly Regex mReDotInFileName = new Regex(@"(?:^|\\)\.{1,2}(?:\\|$)");
			private static readonly char[] mWildcardChars = "*?".ToCharArray();

			public static string CapitalizeDriveLetter(string fileName)
			{
				if (1 < fileName.Length)
				{
					// Only an ASCII a–z followed by ':' is changed, so "c:\x" becomes "C:\x". Any
					// other input, including a string under two characters, is returned as given.
					if (fileName[1] == ':' && 'a' <= fileName[0] && fileName[0] <= 'z') // ドライブ文字(2文字目:のパターン)
					{
						return fileName.Substring(0, 1).ToUpper() + fileName.Substring(1);
					}
				}

				return fileName;
			}

			public static bool FileNameContainsDotToken(string fileName)
			{
				return mReDotInFileName.IsMatch(fileName);
			}

			public static bool FileNameContainsDotToken(IEnumerable<string> fileNames)
			{
				foreach (var fileName in fileNames)
				{
					if (mReDotInFileName.IsMatch(fileName))
						return true;
				}

				return false;
			}

			public static bool FileNameContainsWildcardChar(string fileName)
			{
				return 0 <= fileName.IndexOfAny(mWildcardChars);
			}

			public static bool FileNameContainsWildcardChar(IEnumerable<string> fileNames)
			{
				foreach (var fileName in fileNames)
				{
					if (0 <= fileName.IndexOfAny(mWildcardChars))
						return true;
				}

				return false;
			}

			public static string Combine(params string[] elements)
			{
				var values = new List<string>();

				foreach (var (index, value) in Enumerate(elements))
				{
					// Each element loses its trailing slashes, and each element after the first
					// also loses its leading ones; elements left empty are dropped. Example:
					// ("C:\", "\dir\", "", "f.txt") gives "C:\dir\f.txt".
					var path = value.TrimEnd('\\', '/');
					if (0 < index)
						path = path.TrimStart('\\', '/');

					if (0 < path.Length)
						values.Add(path);
				}

				return string.Join(@"\", values);
			}

			public static string Combine(IEnumerable<string> elements)
			{
				return Combine(elements.ToArray());
			}

			public static string GetFileName(string fileName)
			{
				return global::System.IO.Path.GetFileName(fileName);
			}

			public static string GetFileNameWithoutExtension(string fileName)
			{
				fileName = global::System.IO.Path.GetFileName(fileName);
				var extension = GetExtension(fileName);
				// Uses this class's GetExtension, so "C:\d\a.tar.gz" gives "a.tar" and ".bashrc"
				// stays ".bashrc".
				return fileName.Substring(0, fileName.Length - extension.Length);

			}

			public static string GetExtension(string fileName)
			{
				var match = mReExtension.Match(fileName);
				if (match.Success)
					return match.Groups[0].Value;
				else
					return string.Empty;
			}

			public static string GetFolderName(string fileName)
			{
				return global::System.IO.Path.GetDirectoryName(fileName);
			}

			public static string GetFullPath(string fileName)
			{
				return global::System.IO.Path.GetFullPath(fileName);
			}

			public static string GetPathRoot(string fileName)
			{
				return global::System.IO.Path.GetPathRoot(fileName);
			}

			public static string GetTempFileName()
			{
				return global::System.IO.Path.GetTempFileName();
			}

			public static string GetTempFolderName()
			{
				// The trailing backslash is removed, matching the form without a trailing
				// separator that Combine produces.
				return global::System.IO.Path.GetTempPath().TrimEnd('\\');
			}
		}
	}
}
