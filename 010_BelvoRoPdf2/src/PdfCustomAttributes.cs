/*
 * Exposes an annotation's user-defined attributes as a name-to-value map backed by the
 * annotation's CustomRaw list. Nothing is cached: every read, count and lookup calls Items, which
 * decodes CustomRaw into typed values again. Every write or delete goes out as an annot_custom_set
 * command through the annotation's Change method, carrying a typed JSON value or null. Values read
 * back as strings, doubles, booleans or DateTimeOffset?, whatever numeric or date type was
 * written.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using BelvoRo.Pdf2.Core;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 注釈に足す独自の属性。名前ごとに 1 つの値（文字列・数・真偽・日時）を持ち、
    /// 同じ名前で書くと後から書いたものに替わる。null を入れると消える。
    /// </summary>
    public sealed class PdfCustomAttributes : IEnumerable<KeyValuePair<string, object>>
    {
        private readonly PdfAnnotation mAnnotation;
        internal PdfCustomAttributes(PdfAnnotation annotation)
        {
            mAnnotation = annotation;
        }

        /// <summary>名前で読む・書く。</summary>
        public object this[string name]
        {
            get
            {
                object value;
                // Unlike TryGetValue, a missing name is an error here, and the message carries the
                // document's file name.
                if (!TryGetValue(name, out value))
                    throw PdfException.Create(PdfErrorCode.AttributeNotFound, "指定された値 [" + name + "]", mAnnotation.Page.Document.FileName);
                return value;
            }
            set
            {
                CheckName(name);
                // Assigning null deletes the attribute, so a null value is never stored.
                if (value == null)
                {
                    Remove(name);
                    return;
                }
                mAnnotation.Change("annot_custom_set", new JsonArgs()
                    .Add("name", name).AddRaw("value", ValueJson(name, value)));
            }
        }

        /// <summary>
        /// Count, Keys and ContainsKey each rebuild the whole list, so calling them in a loop
        /// decodes CustomRaw again every time.
        /// </summary>
        public int Count => Items().Count;
        public IReadOnlyList<string> Keys => Items().Select(kv => kv.Key).ToArray();
        public bool ContainsKey(string name) { object v; return TryGetValue(name, out v); }

        public bool TryGetValue(string name, out object value)
        {
            // Names compare ordinally and case-sensitively. If a name appears twice, the first
            // entry wins.
            foreach (var kv in Items())
                if (kv.Key == name)
                {
                    value = kv.Value;
                    return true;
                }
            value = null;
            return false;
        }

        /// <summary>名前で消す。</summary>
        public bool Remove(string name)
        {
            CheckName(name);
            // Removing a name that is not present sends no command and returns false.
            if (!ContainsKey(name))
                return false;
            mAnnotation.Change("annot_custom_set", new JsonArgs().Add("name", name).AddRaw("value", "null"));
            return true;
        }

        public IEnumerator<KeyValuePair<string, object>> GetEnumerator() => Items().GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();

        // custom は [{name,type,value}] の並び。date の値は {"y":..} の入れ物。
        private List<KeyValuePair<string, object>> Items()
        {
            var items = new List<KeyValuePair<string, object>>();
            // Entries that are not JSON objects are skipped.
            foreach (var entry in mAnnotation.CustomRaw)
            {
                var obj = entry as Dictionary<string, object>;
                if (obj == null)
                    continue;
                object raw;
                obj.TryGetValue("value", out raw);
                object value;
                switch (Json.String(obj, "type"))
                {
                    case "number":
                        value = Json.Double(raw);
                        break;
                    case "bool":
                        // A bool entry whose value is not a JSON boolean reads as false.
                        value = raw is bool && (bool)raw;
                        break;
                    case "date":
                        value = AnnotJson.ReadDate(raw);
                        break;
                    default:
                        // Text and any unknown type are read as a string, falling back to the
                        // empty string when the value is not one.
                        value = raw as string ?? "";
                        break;
                }
                // Entries are kept in list order with no duplicate check, which is why TryGetValue
                // sees the first of a repeated name.
                items.Add(new KeyValuePair<string, object>(Json.String(obj, "name"), value));
            }
            return items;
        }

        private void CheckName(string name)
        {
            if (string.IsNullOrEmpty(name))
                throw PdfException.Create(PdfErrorCode.InvalidArgument, "独自の属性の名前が空です。");
        }

        // {"type":..,"value":..} の形。
        private string ValueJson(string name, object value)
        {
            string type;
            string json;
            if (value is string)
            {
                type = "text";
                json = AnnotJson.Text((string)value);
            }
            else if (value is bool)
            {
                type = "bool";
                json = AnnotJson.Bool((bool)value);
            }
            else if (value is DateTimeOffset || value is DateTime)
            {
                type = "date";
                // A DateTime becomes a DateTimeOffset through the standard constructor, which
                // gives UTC values a zero offset and other kinds the local offset.
                json = AnnotJson.Date(value is DateTime ? new DateTimeOffset((DateTime)value) : (DateTimeOffset)value);
            }
            else if (value is byte || value is sbyte || value is short || value is ushort || value is int ||
                     value is uint || value is long || value is ulong || value is float || value is double || value is decimal)
            {
                type = "number";
                // Every numeric type becomes a double, so large long or decimal values can lose
                // precision, and a NaN float or double is rejected by AnnotJson.Number. Example:
                // the int 3 gives {"type":"number","value":3}.
                json = AnnotJson.Number(Convert.ToDouble(value, CultureInfo.InvariantCulture));
            }
            else
                throw PdfException.Create(PdfErrorCode.InvalidArgument,
                    $"（独自の属性に入れられるのは、文字列・数・真偽・日時です。名前 [{name}]）指定された値の型 [{value.GetType().Name}]", mAnnotation.Page.Document.FileName);
            // The type tag written here is what Items switches on when reading back, so text,
            // bool, date and number must match between the two.
            return "{\"type\":\"" + type + "\",\"value\":" + json + "}";
        }
    }
}
