/*
 * Collects drawing settings for shape annotations. mValues records only the properties that have
 * been assigned, each already converted to JSON text. The backing fields serve only the getters,
 * so a default such as the black line or width 1 is never sent unless it is set explicitly.
 * ValuesFor passes on only the recorded entries whose names PdfAnnotationProperty.Find knows and
 * that apply to the given annotation kind.
 */
using System;
using System.Collections.Generic;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 図形の書き方。設定した項目だけが渡される。
    /// </summary>
    public sealed class PdfShapeStyle
    {
        // 設定した項目（値は JSON）。
        private readonly Dictionary<string, string> mValues = new Dictionary<string, string>();

        // ---- 線 ----

        private PdfColor? mLineColor = PdfColor.Black;
        private double mLineWidth = 1;
        private PdfLineStyle mLineStyle;
        private PdfLineEnding mStartArrow;
        private PdfLineEnding mEndArrow;

        public PdfColor? LineColor
        {
            get { return mLineColor; }
            // Assigning null records a JSON null, which is not the same as never assigning the
            // colour.
            set { mLineColor = value; mValues["LineColor"] = AnnotJson.Color(value); }
        }

        public double LineWidth
        {
            get { return mLineWidth; }
            // Setting a property again replaces its entry, so each name is passed on at most once.
            set { mLineWidth = value; mValues["LineWidth"] = AnnotJson.Number(value); }
        }

        public PdfLineStyle LineStyle
        {
            get { return mLineStyle; }
            set { mLineStyle = value; mValues["LineStyle"] = AnnotJson.Enum(value); }
        }

        public PdfColor? FillColor
        {
            get { return mFillColor; }
            set { mFillColor = value; mValues["FillColor"] = AnnotJson.Color(value); }
        }

        public PdfLineEnding StartArrow
        {
            get { return mStartArrow; }
            set { mStartArrow = value; mValues["StartArrow"] = AnnotJson.Enum(value); }
        }

        public PdfLineEnding EndArrow
        {
            get { return mEndArrow; }
            set { mEndArrow = value; mValues["EndArrow"] = AnnotJson.Enum(value); }
        }

        // ---- 不透明度 ----

        private double mOpacity = 1.0;
        private PdfColor? mFillColor;

        public double Opacity
        {
            get { return mOpacity; }
            set { mOpacity = value; mValues["Opacity"] = AnnotJson.Number(value); }
        }

        /// <summary>
        /// 設定した項目のうち、指定した種類の注釈に当てはまる属性だけを返す。
        /// </summary>
        internal IEnumerable<KeyValuePair<string, string>> ValuesFor(PdfAnnotationKind kind)
        {
            // Being an iterator, this runs only when enumerated, so it sees the settings current
            // at that moment. The dictionary key is used as the property name, and a key with no
            // table entry, or one for another kind, is left out.
            foreach (var pair in mValues)
            {
                var property = PdfAnnotationProperty.Find(pair.Key);
                if (property != null && property.AppliesTo(kind))
                    yield return pair;
            }
        }
    }
}
