using System;
using System.Globalization;
using System.Text.RegularExpressions;

namespace BelvoRo.Pdf2.Compat
{
	/// <summary>
	/// Dates of the document properties. They are shown as "yyyy/MM/dd HH:mm:ss" (the form
	/// BelvoRo.Pdf2 shows them in) and are stored in the file in the PDF form "D:YYYYMMDDHHmmSSOHH'mm'".
	/// </summary>
	internal static class PdfDate
	{
		private const string DateFormat = "yyyy/MM/dd HH:mm:ss";

		private static readonly Regex PdfForm = new Regex(@"^\s*(?:D:)?(\d{4})(\d{2})?(\d{2})?(\d{2})?(\d{2})?(\d{2})?(?:(Z)|([+-])(\d{2})'?(?:(\d{2})'?)?)?\s*$");

		public static string FromPdf2(DateTimeOffset date)
		{
			return date.ToString(DateFormat, CultureInfo.InvariantCulture);
		}

		/// <summary>
		/// Shows a raw PDF date in the display form; text that is not a PDF date is returned as it
		/// stands.
		/// </summary>
		public static string ParsePdfDate(string value)
		{
			return TryParsePdfDate(value, out DateTimeOffset date) ? FromPdf2(date) : value;
		}

		/// <summary>
		/// Reads the display form ("yyyy/MM/dd HH:mm:ss" or "yyyy/MM/dd"); the local zone's offset
		/// at that moment is used.
		/// </summary>
		public static bool TryConvert(string value, out DateTimeOffset date)
		{
			date = default(DateTimeOffset);
			if (value == null || !DateTime.TryParseExact(value.Trim(), new[] { DateFormat, "yyyy/MM/dd" }, CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime local))
			{
				return false;
			}
			date = new DateTimeOffset(local, TimeZoneInfo.Local.GetUtcOffset(local));
			return true;
		}

		/// <summary>
		/// Reads the PDF form; missing month and day count as 1, missing time parts as 0, and a
		/// missing zone as the local zone.
		/// </summary>
		public static bool TryParsePdfDate(string value, out DateTimeOffset date)
		{
			date = default(DateTimeOffset);
			Match match = value == null ? Match.Empty : PdfForm.Match(value);
			if (!match.Success)
			{
				return false;
			}
			try
			{
				DateTime local = new DateTime(Part(match, 1, 0), Part(match, 2, 1), Part(match, 3, 1), Part(match, 4, 0), Part(match, 5, 0), Math.Min(59, Part(match, 6, 0)));
				TimeSpan offset;
				if (match.Groups[7].Success)
				{
					offset = TimeSpan.Zero;
				}
				else if (match.Groups[8].Success)
				{
					offset = new TimeSpan(Part(match, 9, 0), Part(match, 10, 0), 0);
					if (match.Groups[8].Value == "-")
					{
						offset = offset.Negate();
					}
				}
				else
				{
					offset = TimeZoneInfo.Local.GetUtcOffset(local);
				}
				date = new DateTimeOffset(local, offset);
				return true;
			}
			catch (ArgumentException)
			{
				return false;
			}
		}

		private static int Part(Match match, int group, int missing)
		{
			return match.Groups[group].Success ? int.Parse(match.Groups[group].Value, CultureInfo.InvariantCulture) : missing;
		}
	}
}
