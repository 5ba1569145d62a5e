/*
 * Reads the adapter's JSON reply into nested dictionaries with JavaScriptSerializer and offers
 * lenient getters over them. Each getter returns its default when the dictionary is null, the key
 * is absent or the value is null. Each also turns most conversion failures into that default
 * instead of an exception, so one bad field does not stop the rest of a reply from being read.
 * Serialize writes requests with the same unlimited-length settings.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Web.Script.Serialization;

namespace BelvoRo.TextRecognition
{
   // OCR アダプタが 返す JSON を読むための ごく小さな入れ物。
   // System.Web.Extensions の JavaScriptSerializer を使う。
   static class JsonValue
   {
      // 既定の MaxJsonLength では 大きな答えが 読めないので、上限を 外す。
      static JavaScriptSerializer Serializer() => new JavaScriptSerializer {
         MaxJsonLength = int.MaxValue, RecursionLimit = 64
      };

      // ルートが オブジェクトでないなら 空
      public static Dictionary<string, object> Parse( string aText )
      {
         // Blank or whitespace text gives an empty dictionary without calling the serializer;
         // malformed text is not caught here, and the exception reaches the caller.
         if ( string.IsNullOrWhiteSpace( aText ) ) return new Dictionary<string, object>();
         // A root array or a bare value also ends up as an empty dictionary through the as-cast.
         return Serializer().DeserializeObject( aText ) as Dictionary<string, object>
            ?? new Dictionary<string, object>();
      }

      public static string Serialize( object aValue ) => Serializer().Serialize( aValue );

      public static string Str( IDictionary<string, object> o, string aKey, string aDefault = null )
      {
         return o != null && o.TryGetValue( aKey, out var lV ) && lV != null
            ? Convert.ToString( lV, CultureInfo.InvariantCulture ) : aDefault;
      }

      public static int Int( IDictionary<string, object> o, string aKey, int aDefault = 0 )
      {
         if ( o == null || !o.TryGetValue( aKey, out var lV ) || lV == null ) return aDefault;
         // A fractional number is rounded rather than truncated, while a non-numeric string such
         // as "abc" or a value beyond the int range falls back to aDefault.
         try { return Convert.ToInt32( lV, CultureInfo.InvariantCulture ); }
         catch ( FormatException ) { return aDefault; }
         catch ( InvalidCastException ) { return aDefault; }
         catch ( OverflowException ) { return aDefault; }
      }

      public static long Long( IDictionary<string, object> o, string aKey, long aDefault = 0 )
      {
         if ( o == null || !o.TryGetValue( aKey, out var lV ) || lV == null ) return aDefault;
         try { return Convert.ToInt64( lV, CultureInfo.InvariantCulture ); }
         catch ( FormatException ) { return aDefault; }
         catch ( InvalidCastException ) { return aDefault; }
         catch ( OverflowException ) { return aDefault; }
      }

      public static double Dbl( IDictionary<string, object> o, string aKey )
      {
         if ( o == null || !o.TryGetValue( aKey, out var lV ) || lV == null ) return 0;
         // Unlike Int and Long there is no default parameter, so a missing or unreadable value
         // gives 0.
         try { return Convert.ToDouble( lV, CultureInfo.InvariantCulture ); }
         catch ( FormatException ) { return 0; }
         catch ( InvalidCastException ) { return 0; }
      }

      // 真理値のほか、文字列の "true"・"1" も 真とする
      public static bool Bool( IDictionary<string, object> o, string aKey, bool aDefault = false )
      {
         if ( o == null || !o.TryGetValue( aKey, out var lV ) || lV == null ) return aDefault;
         if ( lV is bool lB ) return lB;
         // Any other value is compared as lower-cased text, so "TRUE" and the number 1 give true,
         // while "yes", 2 or "false" give false even when aDefault is true.
         var lS = Convert.ToString( lV, CultureInfo.InvariantCulture ).ToLowerInvariant();
         return lS == "true" || lS == "1";
      }

      // キー が 無い・null・辞書の 並び でないものは 空
      public static List<Dictionary<string, object>> Objects( IDictionary<string, object> o, string aKey )
      {
         var lR = new List<Dictionary<string, object>>();
         if ( o == null || !o.TryGetValue( aKey, out var lV ) || lV == null ) return lR;
         // A string is enumerable but is excluded so that its characters are not walked as
         // elements.
         if ( ! ( lV is IEnumerable lE ) || lV is string ) return lR;
         // Non-object elements such as numbers or nested arrays are skipped without notice, so the
         // list may be shorter than the array.
         foreach ( var lItem in lE ) if ( lItem is Dictionary<string, object> lD ) lR.Add( lD );
         return lR;
      }

      // 数の並び。中に 数で ないものが 混じれば null
      public static double[] Numbers( IDictionary<string, object> o, string aKey )
      {
         // Returns null, not an empty array, when the key is missing, so callers can tell an
         // absent quad from an empty one.
         if ( o == null || !o.TryGetValue( aKey, out var lV ) || lV == null ) return null;
         if ( ! ( lV is IList lL ) ) return null;
         var lR = new double[lL.Count];
         // One unconvertible element, e.g. the string "n/a", discards the whole array; strings
         // holding numbers such as "1.5" are parsed with invariant culture.
         try { for ( int lI = 0; lI < lL.Count; lI++ ) lR[lI] = Convert.ToDouble( lL[lI], CultureInfo.InvariantCulture ); }
         catch ( FormatException ) { return null; }
         catch ( InvalidCastException ) { return null; }
         return lR;
      }
   }
}
