/*
 * Builds the argument fragment that CoreReply.Request puts after the command: each Add appends a
 * comma, a quoted name, a colon and a JSON value, and returns this so calls can be chained. The
 * finished text is read through ToString and is either empty or starts with a comma.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace BelvoRo.Pdf2.Core
{
    /// <summary>
    /// 各コアの <c>Arguments</c> に渡す <c>,"key":value</c> の形のデータを組み立てる。
    /// 先頭にコマンド名を足してから使う。
    /// </summary>
    internal sealed class JsonArgs
    {
        private readonly StringBuilder mText = new StringBuilder();

        public JsonArgs Add(string name, string value)
        {
            // A null string leaves the key out altogether instead of writing JSON null.
            if (value != null)
            {
                mText.Append(',').Append(MiniJson.Quote(name)).Append(':').Append(MiniJson.Quote(value));
            }
            return this;
        }

        public JsonArgs Add(string name, long value)
        {
            // The invariant culture keeps numbers free of group separators or local minus signs in
            // any culture.
            mText.Append(',').Append(MiniJson.Quote(name)).Append(':')
                .Append(value.ToString(CultureInfo.InvariantCulture));
            return this;
        }

        public JsonArgs Add(string name, bool value)
        {
            mText.Append(',').Append(MiniJson.Quote(name)).Append(':').Append(value ? "true" : "false");
            return this;
        }

        public JsonArgs Add(string name, IEnumerable<string> values)
        {
            // Each item is quoted as a JSON string; an empty sequence gives "name":[].
            mText.Append(',').Append(MiniJson.Quote(name)).Append(":[");
            bool first = true;
            foreach (string value in values)
            {
                if (!first)
                {
                    mText.Append(',');
                }
                mText.Append(MiniJson.Quote(value));
                first = false;
            }
            mText.Append(']');
            return this;
        }

        public JsonArgs AddNumbers(string name, IEnumerable<long> values)
        {
            // Gives "name":[1,2,3] for values 1, 2, 3, written in the invariant culture.
            mText.Append(',').Append(MiniJson.Quote(name)).Append(":[");
            bool first = true;
            foreach (long value in values)
            {
                if (!first)
                {
                    mText.Append(',');
                }
                mText.Append(value.ToString(CultureInfo.InvariantCulture));
                first = false;
            }
            mText.Append(']');
            return this;
        }

        /// <summary>
        /// 年・月・日・時・分・秒と時差（分）に分けて渡す形。
        /// </summary>
        public JsonArgs Add(string name, DateTimeOffset value)
        {
            var c = CultureInfo.InvariantCulture;
            // Fractions of a second are not sent. The offset is whole minutes, so +09:00 is sent
            // as "off":540 and -05:30 as -330.
            mText.Append(',').Append(MiniJson.Quote(name)).Append(":{")
                .Append("\"y\":").Append(value.Year.ToString(c))
                .Append(",\"mo\":").Append(value.Month.ToString(c))
                .Append(",\"d\":").Append(value.Day.ToString(c))
                .Append(",\"h\":").Append(value.Hour.ToString(c))
                .Append(",\"mi\":").Append(value.Minute.ToString(c))
                .Append(",\"s\":").Append(value.Second.ToString(c))
                .Append(",\"off\":").Append(((long)value.Offset.TotalMinutes).ToString(c))
                .Append('}');
            return this;
        }

        /// <summary>
        /// JSON の中身を、読み書きせずにそのまま付け足す。
        /// </summary>
        public JsonArgs AddRaw(string name, string json)
        {
            // json must already be valid JSON, since it is inserted unchanged.
            mText.Append(',').Append(MiniJson.Quote(name)).Append(':').Append(json);
            return this;
        }

        /// <summary>
        /// For example, Add("file", "a.pdf").Add("page", 2) gives ,"file":"a.pdf","page":2.
        /// </summary>
        public override string ToString() => mText.ToString();
    }
}
