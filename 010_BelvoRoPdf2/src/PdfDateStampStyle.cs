/*
 * Holds the drawing settings for a date stamp. Each setting has a default kept in its own field,
 * and mValues records the serialized text of only the properties a caller has set. Values returns
 * a copy of those recorded pairs, so any setting left at its default is absent from it.
 */
using System.Collections.Generic;

namespace BelvoRo.Pdf2
{
    public sealed class PdfDateStampStyle
    {
        /// <summary>
        /// Keyed by property name. An entry appears the first time that property's setter runs, and
        /// later sets overwrite it.
        /// </summary>
        private readonly Dictionary<string, string> mValues = new Dictionary<string, string>();
        private PdfColor mColor = new PdfColor(230, 0, 18);
        private string mFontName;
        private double mLineWidth = 1.0;
        private double mOpacity = 1.0;

        public PdfColor Color
        {
            get { return mColor; }
            set
            {
                mColor = value;
                mValues["Color"] = AnnotJson.Color(value);
            }
        }

        public string FontName
        {
            get { return mFontName; }
            set
            {
                mFontName = value;
                mValues["FontName"] = AnnotJson.Text(value);
            }
        }

        public double LineWidth
        {
            get { return mLineWidth; }
            set
            {
                mLineWidth = value;
                mValues["LineWidth"] = AnnotJson.Number(value);
            }
        }

        public double Opacity
        {
            get { return mOpacity; }
            set
            {
                mOpacity = value;
                mValues["Opacity"] = AnnotJson.Number(value);
            }
        }

        internal IEnumerable<KeyValuePair<string, string>> Values()
        {
            return new List<KeyValuePair<string, string>>(mValues);
        }
    }
}
