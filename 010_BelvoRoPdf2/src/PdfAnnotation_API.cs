/*
 * Offers access by property name: Property checks the name against Table and this annotation's
 * kind. GetValue then dispatches on the name or TypeName to the typed getters, SetValue sends
 * annot_set commands, and GetValueText asks the owner for the value's text.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using BelvoRo.Pdf2.Core;

namespace BelvoRo.Pdf2
{
    public abstract partial class PdfAnnotation
    {
        /// <summary>1 つの項目を読む（種類で使えない項目は PropertyNotFound）</summary>
        public object GetValue(string propertyName)
        {
            var p = Property(propertyName);
            // Kind comes from the field set by Attach, Index from collection order, and X, Y,
            // Width and Height from Bounds, not from the loaded values.
            switch (p.Name)
            {
                case "Kind": return Kind;
                case "Index": return Index;
                case "X": return X;
                case "Y": return Y;
                case "Width": return Width;
                case "Height": return Height;
            }
            switch (p.TypeName)
            {
                case "Number": return GetNumber(p.Name);
                case "Integer": return GetInteger(p.Name);
                case "Bool": return GetBool(p.Name);
                case "Text": return GetText(p.Name);
                case "Color": return GetColor(p.Name);
                case "Point": return GetPoint(p.Name);
                case "Points": return GetPoints(p.Name);
                case "Strokes": return GetStrokes(p.Name);
                case "Date": return GetDate(p.Name);
                case "Page": return GetPage(p.Name);
                // Any other TypeName is an enum type name such as "PdfLineEnding"; unlike GetEnum,
                // Enum.Parse throws when the stored text names no member of p.Type.
                default: return Enum.Parse(p.Type, GetText(p.Name));
            }
        }

        /// <summary>1 つの項目を書く。値は項目の型へ合わせて受け取る</summary>
        public void SetValue(string propertyName, object value)
        {
            var p = Property(propertyName);
            // A string for a non-Text property is sent as text for the owner to convert, e.g.
            // SetValue("Opacity", "0.5"), instead of going through ToJson.
            if (value is string && p.TypeName != "Text")
            {
                Change("annot_set", new JsonArgs().Add("name", p.Name).Add("text", (string)value));
                return;
            }
            SetJson(p.Name, ToJson(p, value));
        }

        /// <summary>1 つの値の文字（GetValue の文字版）</summary>
        public string GetValueText(string propertyName)
        {
            var p = Property(propertyName);
            ThrowIfUnusable();
            return Json.String(mOwner.CallAnnot("annot_value_text", this, new JsonArgs().Add("name", p.Name)), "text");
        }

        /// <summary>この種類で使える項目（一覧）</summary>
        public static IReadOnlyList<PdfAnnotationProperty> GetProperties(PdfAnnotationKind kind)
        {
            // Builds a new array on every call, in Table order, which is not sorted by property
            // id.
            return Table.Where(p => p.AppliesTo(kind)).ToArray();
        }

        public override string ToString()
        {
            // Skips ThrowIfUnusable and EnsureFresh, so it never throws for a detached annotation
            // and shows the kind and the last loaded bounds.
            if (mDetached) { return "消したアノテーション"; }
            lock (mSync) { return string.Format("{0}（{1}）", mKind, mBounds); }
        }
    }
}
