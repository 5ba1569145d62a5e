/*
 * Collects text and frame settings for text-bearing annotations in the same way as PdfShapeStyle.
 * Each setter updates a backing field for its getter and stores the value as JSON text in mValues
 * under the property's name. Only assigned properties are recorded, so field defaults such as font
 * size 10.5, line spacing 1.2 or the OpenArrow callout tip stay local unless set. Values returns a
 * separate list of the recorded entries, with no filtering by annotation kind.
 */
using System;
using System.Collections.Generic;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 文字の印の書き方。設定した項目だけが渡される。
    /// </summary>
    public sealed class PdfTextStyle
    {
        // 設定した項目（値は JSON）。
        private readonly Dictionary<string, string> mValues = new Dictionary<string, string>();

        // ---- 文字 ----

        private double mFontSize = 10.5;
        /// <summary>
        /// Text colour is not nullable, so once set it is always written as quoted #RRGGBB text,
        /// never as null, unlike the nullable frame colours below.
        /// </summary>
        private PdfColor mTextColor = PdfColor.Black;
        private string mFontName;
        private bool mBold;
        private bool mItalic;
        private PdfTextAlignment mAlignment;
        private double mLineSpacing = 1.2;

        public string FontName
        {
            get { return mFontName; }
            // A null font name is recorded as the empty JSON string through AnnotJson.Text, not as
            // null.
            set { mFontName = value; mValues["FontName"] = AnnotJson.Text(value); }
        }

        public double FontSize
        {
            get { return mFontSize; }
            // NaN or infinity makes AnnotJson.Number throw before the dictionary entry is written.
            set { mFontSize = value; mValues["FontSize"] = AnnotJson.Number(value); }
        }

        public PdfColor TextColor
        {
            get { return mTextColor; }
            set { mTextColor = value; mValues["TextColor"] = AnnotJson.Color(value); }
        }

        public bool Bold
        {
            get { return mBold; }
            set { mBold = value; mValues["Bold"] = AnnotJson.Bool(value); }
        }

        public bool Italic
        {
            get { return mItalic; }
            set { mItalic = value; mValues["Italic"] = AnnotJson.Bool(value); }
        }

        public PdfTextAlignment Alignment
        {
            get { return mAlignment; }
            set { mAlignment = value; mValues["Alignment"] = AnnotJson.Enum(value); }
        }

        public double LineSpacing
        {
            get { return mLineSpacing; }
            set { mLineSpacing = value; mValues["LineSpacing"] = AnnotJson.Number(value); }
        }

        // ---- 枠 ----

        private PdfColor? mLineColor;
        private double mLineWidth = 1;
        private PdfLineStyle mLineStyle;
        private PdfColor? mFillColor;
        private double mPadding = 1;
        private bool mWordWrap = true;
        private int mRotation;

        public double Padding
        {
            get { return mPadding; }
            set { mPadding = value; mValues["Padding"] = AnnotJson.Number(value); }
        }

        public bool WordWrap
        {
            get { return mWordWrap; }
            set { mWordWrap = value; mValues["WordWrap"] = AnnotJson.Bool(value); }
        }

        public int Rotation
        {
            get { return mRotation; }
            // Rotation is an int and goes through AnnotJson.Integer, so it is written without a
            // decimal point, as in 90.
            set { mRotation = value; mValues["Rotation"] = AnnotJson.Integer(value); }
        }

        public PdfColor? LineColor
        {
            get { return mLineColor; }
            // Null records a JSON null, which differs from an unset frame colour that is simply
            // absent from mValues.
            set { mLineColor = value; mValues["LineColor"] = AnnotJson.Color(value); }
        }

        public double LineWidth
        {
            get { return mLineWidth; }
            set { mLineWidth = value; mValues["LineWidth"] = AnnotJson.Number(value); }
        }

        public PdfLineStyle LineStyle
        {
            get { return mLineStyle; }
            set { mLineStyle = value; mValues["LineStyle"] = AnnotJson.Enum(value); }
        }

        // ---- 塗り・不透明度 ----

        public PdfColor? FillColor
        {
            get { return mFillColor; }
            set { mFillColor = value; mValues["FillColor"] = AnnotJson.Color(value); }
        }

        public double Opacity
        {
            get { return mOpacity; }
            set { mOpacity = value; mValues["Opacity"] = AnnotJson.Number(value); }
        }

        private double mOpacity = 1.0;

        /// <summary>
        /// 吹き出しの先端の形。
        /// </summary>
        public PdfLineEnding CalloutArrow
        {
            get { return mCalloutArrow; }
            // Recorded by enum name like the other enum settings, as in "OpenArrow".
            set { mCalloutArrow = value; mValues["CalloutArrow"] = AnnotJson.Enum(value); }
        }
        /// <summary>
        /// OpenArrow is only what the getter reports before assignment; it reaches mValues only
        /// once the property is set.
        /// </summary>
        private PdfLineEnding mCalloutArrow = PdfLineEnding.OpenArrow;

        // 設定した項目の写し。
        internal IEnumerable<KeyValuePair<string, string>> Values() =>
            new List<KeyValuePair<string, string>>(mValues);
    }
}
