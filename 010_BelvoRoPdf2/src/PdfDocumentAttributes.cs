/*
 * Presents a document's metadata attributes as a read-only dictionary of strings. It adds typed
 * accessors for the common names and date access for CreationDate and ModDate. Reads come from a
 * local cache of ordered names, string values and parsed dates; the cache is guarded by mSync and
 * refused once the document is closed. Every change is sent to the core through the document's
 * CallDoc. The reply's full attribute list then replaces the whole cache through Load, and its
 * modified flag is passed to the document, so the cache always mirrors the last reply.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using Json = BelvoRo.Pdf2.Core.Json;
using JsonArgs = BelvoRo.Pdf2.Core.JsonArgs;

namespace BelvoRo.Pdf2
{
    public sealed class PdfDocumentAttributes : IReadOnlyDictionary<string, string>
    {
        private const string DateFormat = "yyyy/MM/dd HH:mm:ss";
        private readonly PdfDocument mDocument;
        private readonly object mSync = new object();
        /// <summary>
        /// Keeps the order in which attributes arrived; Count, Keys, Values and enumeration all
        /// follow it.
        /// </summary>
        private readonly List<string> mKeys = new List<string>();
        private readonly Dictionary<string, string> mValues = new Dictionary<string, string>(StringComparer.Ordinal);
        /// <summary>
        /// Holds only the attributes whose date parsed. Their string in mValues is the same moment
        /// formatted with DateFormat.
        /// </summary>
        private readonly Dictionary<string, DateTimeOffset> mDates = new Dictionary<string, DateTimeOffset>(StringComparer.Ordinal);

        internal PdfDocumentAttributes(PdfDocument document, List<object> attributes)
        {
            mDocument = document;
            Load(attributes);
        }

        public string Title { get { return Get("Title"); } set { Set("Title", value); } }

        public string Author { get { return Get("Author"); } set { Set("Author", value); } }

        public string Subject { get { return Get("Subject"); } set { Set("Subject", value); } }

        public string Keywords { get { return Get("Keywords"); } set { Set("Keywords", value); } }

        public string Creator { get { return Get("Creator"); } set { Set("Creator", value); } }

        public string Producer { get { return Get("Producer"); } set { Set("Producer", value); } }

        /// <summary>作成日時（日付情報のある属性）。</summary>
        public DateTimeOffset? CreationDate { get { return GetDate("CreationDate"); } set { SetDate("CreationDate", value); } }

        /// <summary>
        /// Backed by the attribute named ModDate, which is also one of the two names the indexer
        /// treats as a date.
        /// </summary>
        public DateTimeOffset? ModifiedDate { get { return GetDate("ModDate"); } set { SetDate("ModDate", value); } }

        public string this[string name]
        {
            get
            {
                string value;
                if (!TryGetValue(name, out value))
                {
                    throw PdfException.Create(PdfErrorCode.AttributeNotFound, "指定された値 [" + name + "]");
                }

                return value;
            }
            set
            {
                // Writing either date name through the indexer parses the string and sends it as a
                // date. Malformed text therefore fails here instead of being stored as plain text.
                if (name == "CreationDate" || name == "ModDate")
                {
                    SetDate(name, ParseDate(value));
                    return;
                }

                Set(name, value);
            }
        }

        public bool TryGetValue(string name, out string value)
        {
            // The closed check comes before the null check, so a closed document reports
            // DocumentClosed even for a null name.
            mDocument.ThrowIfClosed();
            if (name == null)
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument, "名前が null です。");
            }

            lock (mSync)
            {
                return mValues.TryGetValue(name, out value);
            }
        }

        public bool ContainsKey(string name)
        {
            string value;
            return TryGetValue(name, out value);
        }

        /// <summary>指定された属性を削除します。</summary>
        public bool Remove(string name)
        {
            CheckName(name);
            var reply = mDocument.CallDoc("attr_remove", new JsonArgs().Add("name", name), null,
                System.Threading.CancellationToken.None);
            Apply(reply);
            // The result is the core's removed flag, so removing an absent name returns false
            // after the round trip instead of throwing.
            return Json.Bool(reply, "removed");
        }

        public void Clear()
        {
            Apply(mDocument.CallDoc("attr_clear", new JsonArgs(), null, System.Threading.CancellationToken.None));
        }

        public int Count
        {
            get
            {
                mDocument.ThrowIfClosed();
                lock (mSync)
                {
                    return mKeys.Count;
                }
            }
        }

        public IEnumerable<string> Keys
        {
            get
            {
                mDocument.ThrowIfClosed();
                lock (mSync)
                {
                    return mKeys.ToArray();
                }
            }
        }

        public IEnumerable<string> Values
        {
            get
            {
                mDocument.ThrowIfClosed();
                lock (mSync)
                {
                    // Values and the enumerator build a snapshot under the lock, so a later Load
                    // cannot disturb a caller that is still iterating.
                    var list = new List<string>(mKeys.Count);
                    foreach (var key in mKeys)
                    {
                        list.Add(mValues[key]);
                    }

                    return list;
                }
            }
        }

        public IEnumerator<KeyValuePair<string, string>> GetEnumerator()
        {
            mDocument.ThrowIfClosed();
            lock (mSync)
            {
                var list = new List<KeyValuePair<string, string>>(mKeys.Count);
                foreach (var key in mKeys)
                {
                    list.Add(new KeyValuePair<string, string>(key, mValues[key]));
                }

                return list.GetEnumerator();
            }
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        private string Get(string name)
        {
            string value;
            // A missing attribute gives null here, whereas the indexer throws AttributeNotFound.
            return TryGetValue(name, out value) ? value : null;
        }

        private DateTimeOffset? GetDate(string name)
        {
            mDocument.ThrowIfClosed();
            lock (mSync)
            {
                DateTimeOffset date;
                return mDates.TryGetValue(name, out date) ? (DateTimeOffset?)date : null;
            }
        }

        private void Set(string name, string value)
        {
            CheckName(name);
            // Null is refused because removal has its own command. An empty string passes this
            // check and is sent.
            if (value == null)
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument,
                    "属性の値に null は入れられません（消すときは Remove）。指定された値 [" + name + "]");
            }

            Apply(mDocument.CallDoc("attr_set", new JsonArgs().Add("name", name).Add("value", value), null,
                System.Threading.CancellationToken.None));
        }

        private void SetDate(string name, DateTimeOffset? value)
        {
            if (value == null)
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument,
                    "属性の値に null は入れられません（消すときは Remove）。指定された値 [" + name + "]");
            }

            Apply(mDocument.CallDoc("attr_set", new JsonArgs().Add("name", name).Add("date", value.Value), null,
                System.Threading.CancellationToken.None));
        }

        private void CheckName(string name)
        {
            mDocument.ThrowIfClosed();
            if (name == null)
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument, "名前が null です。");
            }
        }

        private static DateTimeOffset ParseDate(string value)
        {
            if (value == null)
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument, "属性の値に null は入れられません（消すときは Remove）。");
            }

            DateTime date;
            // Trims the text, then accepts either a full date and time or a date alone, using the
            // invariant culture. A date-only text yields midnight.
            if (!DateTime.TryParseExact(value.Trim(), new[] { DateFormat, "yyyy/MM/dd" },
                CultureInfo.InvariantCulture, DateTimeStyles.None, out date))
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument,
                    "日時は「" + DateFormat + "」の形で指定してください。指定された値 [" + value + "]");
            }

            // The offset is the local zone's offset at that moment, so daylight saving is applied
            // per date rather than using the current offset.
            return new DateTimeOffset(date, TimeZoneInfo.Local.GetUtcOffset(date));
        }

        private void Apply(Dictionary<string, object> r)
        {
            Load(Json.List(r, "attributes"));
            // The reply carries both the full attribute list and the modified flag, and both are
            // applied after every change.
            mDocument.SetModified(Json.Bool(r, "modified"));
        }

        internal void Reload(List<object> attributes)
        {
            Load(attributes);
        }

        private void Load(List<object> attributes)
        {
            lock (mSync)
            {
                mKeys.Clear();
                mValues.Clear();
                mDates.Clear();
                // Rows without a name are dropped, and for a repeated name only the first row is
                // kept, so Count can be smaller than the reply's list.
                foreach (var row in attributes)
                {
                    var one = row as Dictionary<string, object>;
                    var name = Json.String(one, "name");
                    if (name == null || mValues.ContainsKey(name))
                    {
                        continue;
                    }

                    // A missing value becomes empty. A date that parses replaces it; a date that
                    // fails to parse leaves the reply's text and adds nothing to mDates.
                    var value = Json.String(one, "value") ?? "";
                    var date = Json.Dict(one, "date");
                    if (date != null)
                    {
                        var parsed = ToDate(date);
                        if (parsed != null)
                        {
                            mDates[name] = parsed.Value;
                            value = parsed.Value.ToString(DateFormat, CultureInfo.InvariantCulture);
                        }
                    }

                    mKeys.Add(name);
                    mValues[name] = value;
                }
            }
        }

        internal static DateTimeOffset? ToDate(Dictionary<string, object> d)
        {
            try
            {
                // Seconds above 59 are clamped, so s = 60 becomes 59, because DateTime rejects a
                // second of 60. Other out-of-range parts throw an ArgumentException, and the
                // method then returns null.
                var s = Math.Min(59, (int)Json.Long(d, "s"));
                var local = new DateTime((int)Json.Long(d, "y"), (int)Json.Long(d, "mo"), (int)Json.Long(d, "d"),
                    (int)Json.Long(d, "h"), (int)Json.Long(d, "mi"), s, DateTimeKind.Unspecified);
                var off = Json.LongOrNull(d, "off");
                // When the data has no offset, the local zone's offset at that moment is used. off
                // is in minutes, so 540 gives +09:00.
                var offset = off == null ? TimeZoneInfo.Local.GetUtcOffset(local) : TimeSpan.FromMinutes(off.Value);
                return new DateTimeOffset(local, offset);
            }
            catch (ArgumentException)
            {
                return null;
            }
        }
    }
}
