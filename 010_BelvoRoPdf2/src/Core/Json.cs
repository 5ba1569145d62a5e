/*
 * Reads typed values out of parsed response dictionaries through one lookup, Get, which treats a
 * null node and a missing key the same way.
 */
using System;
using System.Collections.Generic;

namespace BelvoRo.Pdf2.Core
{
    /// <summary>
    /// <see cref="MiniJson.Parse"/> で読んだ応答から値を取り出す。
    /// 入れ物が null のときや、キーがないとき・形が違うときは既定の値（0・false・null・空の並び）を返す。
    /// </summary>
    internal static class Json
    {
        public static long Long(Dictionary<string, object> node, string name)
        {
            return LongOrNull(node, name) ?? 0L;
        }

        public static long? LongOrNull(Dictionary<string, object> node, string name)
        {
            object value = Get(node, name);
            // A double is truncated toward zero. Example: 3.9 gives 3, and -3.9 gives -3.
            if (value is long) { return (long)value; }
            if (value is double) { return (long)(double)value; }
            return null;
        }

        public static bool Bool(Dictionary<string, object> node, string name)
        {
            // Only a stored bool true gives true; the string "true" and the number 1 both give
            // false.
            return Get(node, name) is bool b && b;
        }

        public static string String(Dictionary<string, object> node, string name)
        {
            return Get(node, name) as string;
        }

        /// <summary>
        /// Takes a value that is already fetched, such as a list element. A long is widened to
        /// double, and any other value gives 0.
        /// </summary>
        public static double Double(object value)
        {
            if (value is double) { return (double)value; }
            if (value is long) { return (long)value; }
            return 0d;
        }

        public static Dictionary<string, object> Dict(Dictionary<string, object> node, string name)
        {
            return Get(node, name) as Dictionary<string, object>;
        }

        public static List<object> List(Dictionary<string, object> node, string name)
        {
            // When the key is missing or holds something other than a list, a new empty list is
            // returned, so adding to it does not change node.
            return Get(node, name) as List<object> ?? new List<object>();
        }

        private static object Get(Dictionary<string, object> node, string name)
        {
            object value;
            return node != null && node.TryGetValue(name, out value) ? value : null;
        }
    }
}
