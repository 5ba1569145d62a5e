// Stand-in for the DocuWorks host (its API DLL and the maker's .NET wrapper): annotations stored in the
// document this stand-in writes (type ids as the API numbers them, position and size in 0.01 mm,
// attributes, custom attributes, children), their collections, search and drawing onto page images.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml.Linq;
using BelvoRo.DocuWorksAPI;

namespace BelvoRo
{
    public class DocuWorksAnnotation
    {
        internal readonly DocuWorksPage Page;
        internal readonly XElement E;
        internal DocuWorksAnnotation(DocuWorksPage aPage, XElement aE) { Page = aPage; E = aE; ParentOrigin = ORIGIN_TYPE.LEFT_TOP; }

        public enum ORIGIN_TYPE { Standard = 0, Absolute = 1, [Ja("左上")] LEFT_TOP = 2, ORIGIN_UPPER_LEFT = 2, [Ja("右上")] RIGHT_TOP = 3, [Ja("左下")] LEFT_BOTTOM = 4, [Ja("右下")] RIGHT_BOTTOM = 5 }
        public enum CAPTURED_TYPE { String = 0, StringArray = 1 }
        public class PropertyOrigin : DwProperty<ORIGIN_TYPE> { public PropertyOrigin(string aText) : base(ORIGIN_TYPE.LEFT_TOP) { Ja = aText; } }

        internal XDW_ANNOTATION_TYPE Type { get { return (XDW_ANNOTATION_TYPE)Xdw.I(E, "type"); } }
        public string Key { get { return (string)E.Attribute("key"); } }
        public int No { get { return E.Parent.Elements("ann").ToList().IndexOf(E) + 1; } }
        /// <summary>Corner that HorPosOrigin/VerPosOrigin are measured from.</summary>
        public ORIGIN_TYPE ParentOrigin { get; set; }
        public DocuWorksAnnotationAttribute Attributes { get { return new DocuWorksAnnotationAttribute(this); } }
        public DocuWorksAnnotationCustomAttribute CustomAttributes { get { return new DocuWorksAnnotationCustomAttribute(Page.Doc, E); } }
        public DocuWorksAnnotationCollection Annotations { get { return new DocuWorksAnnotationCollection(Page, E); } }
        public DocuWorksAnnotationCollection ParentAnnotations { get { return new DocuWorksAnnotationCollection(Page, E.Parent); } }
        /// <summary>Texts captured by custom annotations; the annotations written here have none.</summary>
        public object[] CapturedTexts { get { return null; } }
        public CAPTURED_TYPE CapturedTypes(int aIndex) { throw Err.Make("XDW_E_INVALIDARG", string.Format("取り込みテキストがありません。 {0}", aIndex)); }

        public XDW_ANNOTATION_INFO Info
        {
            get
            {
                return new XDW_ANNOTATION_INFO { AnnotationType = new DwProperty<int>(() => (int)Type, null) { Labels = typeof(XDW_ANNOTATION_TYPE) }, HorPos = P.GetMm(Xdw.I(E, "x")), VerPos = P.GetMm(Xdw.I(E, "y")),
                    Width = P.GetMm(Size(E).Width), Height = P.GetMm(Size(E).Height), ChildAnnotations = P.Get(E.Elements("ann").Count()) };
            }
        }

        /// <summary>Moves the annotation inside the page when set to True.</summary>
        public bool FitOnPage
        {
            set
            {
                if (!value) return;
                Page.Doc.Touch();
                var s = Size(E);
                E.SetAttributeValue("x", Math.Max(0, Math.Min(Xdw.I(E, "x"), Xdw.I(Page.E, "w") - s.Width)));
                E.SetAttributeValue("y", Math.Max(0, Math.Min(Xdw.I(E, "y"), Xdw.I(Page.E, "h") - s.Height)));
            }
        }

        public void Remove() { Page.Doc.Touch(); E.Remove(); }
        public void Starch(XDW_STARCH aStarch) { Page.Doc.Touch(); E.SetAttributeValue("Starch", (int)aStarch); }

        /// <summary>Width/height in 0.01 mm; unwrapped text is sized by its font.</summary>
        internal static Size Size(XElement e)
        {
            var t = (XDW_ANNOTATION_TYPE)Xdw.I(e, "type");
            if (t == XDW_ANNOTATION_TYPE.STRAIGHTLINE) return new Size(Math.Abs(Xdw.I(e, "hv")), Math.Abs(Xdw.I(e, "vv")));
            if (t != XDW_ANNOTATION_TYPE.TEXT) return new Size(Xdw.I(e, "w"), Xdw.I(e, "h"));
            bool wrap = Xdw.I(e, "WordWrap") != 0;
            using (var b = new Bitmap(1, 1))
            using (var g = Graphics.FromImage(b))
            using (var f = MakeFont(e, 1))
            {
                g.PageUnit = GraphicsUnit.Point;
                string text = (string)e.Attribute("Text") ?? "";
                var m = wrap ? g.MeasureString(text.Length == 0 ? " " : text, f, (int)(Xdw.I(e, "w") * 72 / 2540.0)) : g.MeasureString(text.Length == 0 ? " " : text, f);
                int h = wrap && Xdw.I(e, "TextAutoResizeHeight", 1) == 0 ? Xdw.I(e, "h") : (int)Math.Ceiling(m.Height * 2540 / 72);
                return new Size(wrap ? Xdw.I(e, "w") : (int)Math.Ceiling(m.Width * 2540 / 72), h);
            }
        }

        static Font MakeFont(XElement e, float aPxPerPoint)
        {
            int st = Xdw.I(e, "FontStyle");
            var style = ((st & 1) != 0 ? FontStyle.Bold : 0) | ((st & 2) != 0 ? FontStyle.Italic : 0) | ((st & 4) != 0 ? FontStyle.Underline : 0) | ((st & 8) != 0 ? FontStyle.Strikeout : 0);
            return new Font((string)e.Attribute("FontName") ?? "MS Gothic", Math.Max(1, Xdw.I(e, "FontSize", 120) / 10f * aPxPerPoint), style, GraphicsUnit.Pixel);
        }

        static Color Rgb(XElement e, string n, int aDefault, bool aHalf = false)
        {
            int v = Xdw.I(e, n, aDefault);
            return Color.FromArgb(aHalf ? 128 : 255, (v >> 16) & 255, (v >> 8) & 255, v & 255);
        }

        /// <summary>Draws text, rectangle, ellipse, line, sticky note, stamp and image annotations; s = pixels per 0.01 mm.</summary>
        internal static void Draw(Graphics g, XdwData d, XElement e, float s)
        {
            var size = Size(e);
            var r = new RectangleF(Xdw.I(e, "x") * s, Xdw.I(e, "y") * s, size.Width * s, size.Height * s);
            float pen = Math.Max(1, Xdw.I(e, "BorderWidth", 1) * s * 2540 / 72);
            switch ((XDW_ANNOTATION_TYPE)Xdw.I(e, "type"))
            {
                case XDW_ANNOTATION_TYPE.TEXT:
                    int back = Xdw.I(e, "BackColor", 0xFFFFFF);
                    if (back != 0xFFFFFF && back != 0x010101) using (var b = new SolidBrush(Rgb(e, "BackColor", 0))) g.FillRectangle(b, r);
                    using (var f = MakeFont(e, s * 2540 / 72))
                    using (var b = new SolidBrush(Rgb(e, "ForeColor", 0)))
                        g.DrawString((string)e.Attribute("Text") ?? "", f, b, r);
                    break;
                case XDW_ANNOTATION_TYPE.RECTANGLE:
                case XDW_ANNOTATION_TYPE.ARC:
                    bool arc = Xdw.I(e, "type") == (int)XDW_ANNOTATION_TYPE.ARC;
                    if (Xdw.I(e, "FillStyle") != 0)
                        using (var b = new SolidBrush(Rgb(e, "FillColor", 0xFFFFFF, Xdw.I(e, "FillTransparent") != 0))) { if (arc) g.FillEllipse(b, r); else g.FillRectangle(b, r); }
                    if (Xdw.I(e, "BorderStyle", 1) != 0)
                        using (var p = new Pen(Rgb(e, "BorderColor", 0), pen)) { if (arc) g.DrawEllipse(p, r.X, r.Y, r.Width, r.Height); else g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height); }
                    break;
                case XDW_ANNOTATION_TYPE.STRAIGHTLINE:
                    using (var p = new Pen(Rgb(e, "BorderColor", 0, Xdw.I(e, "BorderTransparent") != 0), pen))
                        g.DrawLine(p, r.X, r.Y, (Xdw.I(e, "x") + Xdw.I(e, "hv")) * s, (Xdw.I(e, "y") + Xdw.I(e, "vv")) * s);
                    break;
                case XDW_ANNOTATION_TYPE.FUSEN:
                    using (var b = new SolidBrush(Rgb(e, "FillColorFusen", 0xFFFF00))) g.FillRectangle(b, r);
                    break;
                case XDW_ANNOTATION_TYPE.STAMP:
                    using (var p = new Pen(Rgb(e, "BorderColor", 0xFF0000), Math.Max(1, 30 * s)))
                    using (var b = new SolidBrush(p.Color))
                    using (var f = new Font(FontFamily.GenericSansSerif, Math.Max(1, r.Height / 5), GraphicsUnit.Pixel))
                    {
                        g.DrawEllipse(p, r.X, r.Y, r.Width, r.Height);
                        var fmt = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center };
                        g.DrawString(string.Join("\n", (string)e.Attribute("TopField") ?? "", (string)e.Attribute("StampDate") ?? "", (string)e.Attribute("BottomField") ?? ""), f, b, r, fmt);
                    }
                    break;
                case XDW_ANNOTATION_TYPE.BITMAP:
                    using (var img = d.Image(e)) g.DrawImage(img, r);
                    break;
            }
            foreach (var c in e.Elements("ann")) Draw(g, d, c, s);
        }

        /// <summary>Moves an annotation with its page turned 90 degrees clockwise (aHeight: old page height).</summary>
        internal static void Rotate90(XElement e, int aHeight)
        {
            int x = Xdw.I(e, "x"), y = Xdw.I(e, "y");
            if (Xdw.I(e, "type") == (int)XDW_ANNOTATION_TYPE.STRAIGHTLINE)
            {
                int hv = Xdw.I(e, "hv");
                e.SetAttributeValue("hv", -Xdw.I(e, "vv")); e.SetAttributeValue("vv", hv);
                e.SetAttributeValue("x", aHeight - y); e.SetAttributeValue("y", x);
                return;
            }
            var s = Size(e);
            e.SetAttributeValue("x", aHeight - (y + s.Height)); e.SetAttributeValue("y", x);
            e.SetAttributeValue("w", s.Height); e.SetAttributeValue("h", s.Width);
        }
    }

    public class DocuWorksAnnotationAttribute
    {
        readonly DocuWorksAnnotation mA;
        internal DocuWorksAnnotationAttribute(DocuWorksAnnotation aA) { mA = aA; }
        XElement E { get { return mA.E; } }
        /// <summary>A size change keeps the ParentOrigin corner's distance to the page corner.</summary>
        void Set(string n, object v)
        {
            mA.Page.Doc.Touch();
            var o = mA.ParentOrigin;
            bool right = o == DocuWorksAnnotation.ORIGIN_TYPE.RIGHT_TOP || o == DocuWorksAnnotation.ORIGIN_TYPE.RIGHT_BOTTOM, bottom = o == DocuWorksAnnotation.ORIGIN_TYPE.LEFT_BOTTOM || o == DocuWorksAnnotation.ORIGIN_TYPE.RIGHT_BOTTOM;
            var s = right || bottom ? DocuWorksAnnotation.Size(E) : Size.Empty;
            E.SetAttributeValue(n, v);
            if (right) E.SetAttributeValue("x", Xdw.I(E, "x") + s.Width - DocuWorksAnnotation.Size(E).Width);
            if (bottom) E.SetAttributeValue("y", Xdw.I(E, "y") + s.Height - DocuWorksAnnotation.Size(E).Height);
        }

        public class PropertyAnnotationInfoInt : DwProperty<int>
        {
            internal PropertyAnnotationInfoInt(Func<int> aGet, Action<int> aSet) : base(aGet, aSet, 100) { }
        }

        /// <summary>A colour as 0xRRGGBB; the 16 DocuWorks colours have Japanese names.</summary>
        public class PropertyAttributeColor : DwProperty<int>
        {
            static readonly Dictionary<int, string> sNames = new Dictionary<int, string>
            {
                { 0, "黒" }, { 0x800000, "茶" }, { 0x008000, "緑" }, { 0x808000, "オリーブ" }, { 0x000080, "紺" }, { 0x800080, "紫" }, { 0x008080, "青緑" }, { 0x808080, "灰" },
                { 0xC0C0C0, "銀" }, { 0xFF0000, "赤" }, { 0x00FF00, "黄緑" }, { 0xFFFF00, "黄" }, { 0x0000FF, "青" }, { 0xFF00FF, "赤紫" }, { 0x00FFFF, "水" }, { 0xFFFFFF, "白" }
            };
            public PropertyAttributeColor(int aValue) : base(aValue) { }
            public PropertyAttributeColor(Color aColor) : base((aColor.R << 16) | (aColor.G << 8) | aColor.B) { }
            internal PropertyAttributeColor(Func<int> aGet, Action<int> aSet) : base(aGet, aSet) { }
            public new bool IsDefined { get { return sNames.ContainsKey(Value); } }
            public new string Ja
            {
                get { string n; return sNames.TryGetValue(Value, out n) ? n : Value.ToString(CultureInfo.InvariantCulture); }
                set { var n = sNames.FirstOrDefault(x => x.Value == value); Value = n.Value != null ? n.Key : (int)Names.Parse(typeof(int), value, 1); }
            }
        }

        PropertyAnnotationInfoInt Len(string n) { return new PropertyAnnotationInfoInt(() => Xdw.I(E, n), v => Set(n, v)); }
        DwProperty<int> Int(string n, int aScale = 1) { return new DwProperty<int>(() => Xdw.I(E, n), v => Set(n, v), aScale); }
        DwProperty<XDW_TOGGLE> On(string n) { return new DwProperty<XDW_TOGGLE>(() => (XDW_TOGGLE)Xdw.I(E, n), v => Set(n, (int)v)); }
        DwProperty<string> Str(string n) { return new DwProperty<string>(() => (string)E.Attribute(n) ?? "", v => Set(n, v ?? "")); }
        PropertyAttributeColor Col(string n) { return new PropertyAttributeColor(() => Xdw.I(E, n), v => Set(n, v)); }
        DwProperty<XDW_TOGGLE> Style(int aBit)
        {
            return new DwProperty<XDW_TOGGLE>(() => (Xdw.I(E, "FontStyle") & aBit) != 0 ? XDW_TOGGLE.On : XDW_TOGGLE.Off,
                v => Set("FontStyle", v == XDW_TOGGLE.On ? Xdw.I(E, "FontStyle") | aBit : Xdw.I(E, "FontStyle") & ~aBit));
        }
        /// <summary>Position measured from the ParentOrigin corner of the page.</summary>
        PropertyAnnotationInfoInt FromOrigin(bool aHorizontal)
        {
            string n = aHorizontal ? "x" : "y";
            Func<bool> far = () => aHorizontal ? mA.ParentOrigin == DocuWorksAnnotation.ORIGIN_TYPE.RIGHT_TOP || mA.ParentOrigin == DocuWorksAnnotation.ORIGIN_TYPE.RIGHT_BOTTOM
                : mA.ParentOrigin == DocuWorksAnnotation.ORIGIN_TYPE.LEFT_BOTTOM || mA.ParentOrigin == DocuWorksAnnotation.ORIGIN_TYPE.RIGHT_BOTTOM;
            Func<int> span = () => { var s = DocuWorksAnnotation.Size(E); return Xdw.I(mA.Page.E, aHorizontal ? "w" : "h") - (aHorizontal ? s.Width : s.Height); };
            return new PropertyAnnotationInfoInt(() => far() ? span() - Xdw.I(E, n) : Xdw.I(E, n), v => Set(n, far() ? span() - v : v));
        }

        public PropertyAnnotationInfoInt HorPos { get { return Len("x"); } }
        public PropertyAnnotationInfoInt VerPos { get { return Len("y"); } }
        public PropertyAnnotationInfoInt Left { get { return Len("x"); } }
        public PropertyAnnotationInfoInt Top { get { return Len("y"); } }
        public PropertyAnnotationInfoInt HorPosPageBased { get { return Len("x"); } }
        public PropertyAnnotationInfoInt VerPosPageBased { get { return Len("y"); } }
        public PropertyAnnotationInfoInt HorPosOrigin { get { return FromOrigin(true); } }
        public PropertyAnnotationInfoInt VerPosOrigin { get { return FromOrigin(false); } }
        public PropertyAnnotationInfoInt Width { get { return new PropertyAnnotationInfoInt(() => DocuWorksAnnotation.Size(E).Width, v => Set("w", v)); } }
        public PropertyAnnotationInfoInt Height { get { return new PropertyAnnotationInfoInt(() => DocuWorksAnnotation.Size(E).Height, v => Set("h", v)); } }
        public PropertyAnnotationInfoInt HorVec { get { return Len("hv"); } }
        public PropertyAnnotationInfoInt VerVec { get { return Len("vv"); } }
        public PropertyAnnotationInfoInt TextTopMargin { get { return Len("TextTopMargin"); } }
        public PropertyAnnotationInfoInt TextBottomMargin { get { return Len("TextBottomMargin"); } }
        public PropertyAnnotationInfoInt TextLeftMargin { get { return Len("TextLeftMargin"); } }
        public PropertyAnnotationInfoInt TextRightMargin { get { return Len("TextRightMargin"); } }

        public DwProperty<string> Text { get { return Str("Text"); } }
        public DwProperty<string> FontName { get { return Str("FontName"); } }
        /// <summary>Points (Value in 0.1 pt).</summary>
        public DwProperty<int> FontSize { get { return Int("FontSize", 10); } }
        /// <summary>Bits: 1 bold, 2 italic, 4 underline, 8 strike-out.</summary>
        public DwProperty<int> FontStyle { get { return Int("FontStyle"); } }
        public DwProperty<XDW_TOGGLE> FontStyleBold { get { return Style(1); } }
        public DwProperty<XDW_TOGGLE> FontStyleItalic { get { return Style(2); } }
        public DwProperty<XDW_TOGGLE> FontStyleUnderline { get { return Style(4); } }
        public DwProperty<XDW_TOGGLE> FontStyleStrikeOut { get { return Style(8); } }
        public DwProperty<int> FontCharSet { get { return Int("FontCharSet"); } }
        public PropertyAttributeColor ForeColor { get { return Col("ForeColor"); } }
        public PropertyAttributeColor BackColor { get { return Col("BackColor"); } }
        public PropertyAttributeColor BorderColor { get { return Col("BorderColor"); } }
        public PropertyAttributeColor FillColor { get { return Col("FillColor"); } }
        public PropertyAttributeColor FillColorFusen { get { return Col("FillColorFusen"); } }
        public DwProperty<XDW_WW> WordWrap { get { return new DwProperty<XDW_WW>(() => (XDW_WW)Xdw.I(E, "WordWrap"), v => Set("WordWrap", (int)v)); } }
        public DwProperty<int> TextDirection { get { return Int("TextDirection"); } }
        public DwProperty<int> TextOrientation { get { return Int("TextOrientation"); } }
        public DwProperty<int> LineSpace { get { return Int("LineSpace"); } }
        public DwProperty<int> TextSpacing { get { return Int("TextSpacing"); } }
        public DwProperty<XDW_TOGGLE> TextAutoResizeHeight { get { return new DwProperty<XDW_TOGGLE>(() => (XDW_TOGGLE)Xdw.I(E, "TextAutoResizeHeight", 1), v => Set("TextAutoResizeHeight", (int)v)); } }
        public DwProperty<XDW_TOGGLE> BorderStyle { get { return On("BorderStyle"); } }
        public DwProperty<XDW_TOGGLE> BorderTransparent { get { return On("BorderTransparent"); } }
        public DwProperty<XDW_TOGGLE> FillStyle { get { return On("FillStyle"); } }
        public DwProperty<XDW_TOGGLE> FillTransparent { get { return On("FillTransparent"); } }
        public DwProperty<int> BorderWidth { get { return Int("BorderWidth"); } }
        public DwProperty<int> BorderType { get { return Int("BorderType"); } }
        public DwProperty<int> ArrowheadType { get { return Int("ArrowheadType"); } }
        public DwProperty<int> ArrowheadStyle { get { return Int("ArrowheadStyle"); } }
        public DwProperty<XDW_TOGGLE> AutoResize { get { return On("AutoResize"); } }
        public DwProperty<XDW_TOGGLE> Close { get { return On("Close"); } }
        public DwProperty<string> TopField { get { return Str("TopField"); } }
        public DwProperty<string> BottomField { get { return Str("BottomField"); } }
        public DwProperty<int> DateStyle { get { return Int("DateStyle"); } }
        public DwProperty<int> BasisYearStyle { get { return Int("BasisYearStyle"); } }
        public DwProperty<int> BasisYear { get { return Int("BasisYear"); } }
        public DwProperty<string> DateField_FirstChar { get { return Str("DateField_FirstChar"); } }
        public DwProperty<string> YearField { get { return Str("YearField"); } }
        public DwProperty<string> MonthField { get { return Str("MonthField"); } }
        public DwProperty<string> DayField { get { return Str("DayField"); } }
        public DwProperty<string> DateFormat { get { return Str("DateFormat"); } }
        public DwProperty<int> DateOrder { get { return Int("DateOrder"); } }
        public DwProperty<string> StampDate { get { return Str("StampDate"); } }
        public DwProperty<string> Caption { get { return Str("Caption"); } }
        public DwProperty<XDW_TOGGLE> ShowIcon { get { return On("ShowIcon"); } }
        public DwProperty<XDW_TOGGLE> Invisible { get { return On("Invisible"); } }
        public DwProperty<XDW_TOGGLE> Tooltip { get { return On("Tooltip"); } }
        public DwProperty<string> Tooltip_String { get { return Str("Tooltip_String"); } }
        public DwProperty<string> LinkType { get { return Str("LinkType"); } }
        public DwProperty<string> Url { get { return Str("Url"); } }
        public DwProperty<string> XdwPath { get { return Str("XdwPath"); } }
        public DwProperty<XDW_TOGGLE> XdwPath_Relative { get { return On("XdwPath_Relative"); } }
        public DwProperty<string> XdwLink { get { return Str("XdwLink"); } }
        public DwProperty<string> PageFrom { get { return Str("PageFrom"); } }
        public DwProperty<string> XdwNameInXbd { get { return Str("XdwNameInXbd"); } }
        public DwProperty<int> XdwPage { get { return Int("XdwPage"); } }
        public DwProperty<string> LinkAtn_Title { get { return Str("LinkAtn_Title"); } }
        public DwProperty<string> OtherFilePath { get { return Str("OtherFilePath"); } }
        public DwProperty<XDW_TOGGLE> OtherFilePath_Relative { get { return On("OtherFilePath_Relative"); } }
        public DwProperty<string> MailAddress { get { return Str("MailAddress"); } }
    }

    /// <summary>The annotation's own named, typed attributes.</summary>
    public class DocuWorksAnnotationCustomAttribute : DocuWorksDocumentAttribute
    {
        internal DocuWorksAnnotationCustomAttribute(DocuWorksDocument aDoc, XElement aOwner) : base(aDoc, aOwner, "cattr") { }
        public new class Element : DocuWorksDocumentAttribute.Element { public Element(string aValue, string aType) : base(aValue, aType) { } }
    }

    /// <summary>The annotations on a page or inside an annotation.</summary>
    public class DocuWorksAnnotationCollection : IEnumerable<DocuWorksAnnotation>
    {
        readonly DocuWorksPage mPage;
        readonly XElement mOwner;
        internal DocuWorksAnnotationCollection(DocuWorksPage aPage, XElement aOwner) { mPage = aPage; mOwner = aOwner; }

        public DocuWorksAnnotation ParentAnnotation { get { return mOwner.Name == "ann" ? new DocuWorksAnnotation(mPage, mOwner) : null; } }
        public int Count { get { return mOwner.Elements("ann").Count(); } }

        /// <summary>The annotation with this key, here or nested.</summary>
        public DocuWorksAnnotation this[string aKey]
        {
            get
            {
                var e = mOwner.Descendants("ann").FirstOrDefault(x => (string)x.Attribute("key") == aKey);
                if (e == null) throw Err.Make("XDW_E_INVALIDARG", string.Format("アノテーションが見つかりません。 キー={0}", aKey));
                return new DocuWorksAnnotation(mPage, e);
            }
        }

        public void Remove(int aNo) { var l = mOwner.Elements("ann").ToList(); new DwList<XElement>(l)[aNo].Remove(); }

        public DocuWorksAnnotation Add(XDW_AA_INITIAL_DATA_ABSTRACT aData, DocuWorksAnnotation.ORIGIN_TYPE aOrigin)
        {
            return Add(aData, aOrigin, aOrigin, false);
        }

        /// <summary>Pastes a new annotation; its position is measured from the aOrigin corner (Standard and Absolute: page top-left,
        /// Standard inside an annotation: the parent's top-left).</summary>
        public DocuWorksAnnotation Add(XDW_AA_INITIAL_DATA_ABSTRACT aData, DocuWorksAnnotation.ORIGIN_TYPE aOrigin, DocuWorksAnnotation.ORIGIN_TYPE aParentOrigin, bool aFitOnPage)
        {
            mPage.Doc.Touch();
            var t = aData.Type;
            var e = new XElement("ann", new XAttribute("type", (int)t), new XAttribute("key", Xdw.NewKey()));
            var sized = aData as XDW_AA_SIZED_INITIAL_DATA;
            if (sized != null) { e.SetAttributeValue("w", sized.Width.Value); e.SetAttributeValue("h", sized.Height.Value); }
            switch (t)
            {
                case XDW_ANNOTATION_TYPE.TEXT:
                    Attrs(e, "Text", "", "FontName", "MS Gothic", "FontSize", 120, "ForeColor", 0, "BackColor", 0xFFFFFF, "FontCharSet", 128, "TextAutoResizeHeight", 1);
                    break;
                case XDW_ANNOTATION_TYPE.RECTANGLE:
                case XDW_ANNOTATION_TYPE.ARC:
                    Attrs(e, "BorderStyle", 1, "BorderColor", 0xFF0000, "BorderWidth", 1, "FillStyle", 0, "FillColor", 0xFFFFFF);
                    break;
                case XDW_ANNOTATION_TYPE.STRAIGHTLINE:
                    var line = (XDW_AA_STRAIGHTLINE_INITIAL_DATA)aData;
                    Attrs(e, "hv", line.HorVec.Value, "vv", line.VerVec.Value, "BorderColor", 0xFF0000, "BorderWidth", 1);
                    break;
                case XDW_ANNOTATION_TYPE.FUSEN:
                    Attrs(e, "FillColorFusen", 0xFFFF00);
                    break;
                case XDW_ANNOTATION_TYPE.STAMP:
                    int w = ((XDW_AA_STAMP_INITIAL_DATA)aData).Width.Value;
                    Attrs(e, "w", w, "h", w, "BorderColor", 0xFF0000, "StampDate", DateTime.Today.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture));
                    break;
                case XDW_ANNOTATION_TYPE.LINK:
                    Attrs(e, "w", 2000, "h", 800, "Caption", "");
                    break;
                case XDW_ANNOTATION_TYPE.BITMAP:
                    var bmp = (XDW_AA_BITMAP_INITIAL_DATA)aData;
                    using (var img = Xdw.LoadImage(bmp.ImagePath.Value))
                    {
                        float dpi = bmp.ImageDpiHandling.Value == XDW_BITMAP_DPI.Page ? Xdw.I(mPage.E, "hr")
                            : bmp.ImageDpiHandling.Value == XDW_BITMAP_DPI.Specified && bmp.ImageDpi.Value > 0 ? bmp.ImageDpi.Value
                            : img.HorizontalResolution > 1 ? img.HorizontalResolution : 96;
                        Attrs(e, "w", Xdw.ToUnit(img.Width, dpi), "h", Xdw.ToUnit(img.Height, img.HorizontalResolution > 1 && img.VerticalResolution > 1 ? dpi * img.VerticalResolution / img.HorizontalResolution : dpi),
                            "img", mPage.Doc.D.AddBlob(Xdw.Png(img), ".png"));
                    }
                    break;
            }
            var size = DocuWorksAnnotation.Size(e);
            int x = aData.HorPos.Value, y = aData.VerPos.Value;
            var o = aOrigin;
            if (o == DocuWorksAnnotation.ORIGIN_TYPE.RIGHT_TOP || o == DocuWorksAnnotation.ORIGIN_TYPE.RIGHT_BOTTOM) x = Xdw.I(mPage.E, "w") - size.Width - x;
            if (o == DocuWorksAnnotation.ORIGIN_TYPE.LEFT_BOTTOM || o == DocuWorksAnnotation.ORIGIN_TYPE.RIGHT_BOTTOM) y = Xdw.I(mPage.E, "h") - size.Height - y;
            if (o == DocuWorksAnnotation.ORIGIN_TYPE.Standard && mOwner.Name == "ann") { x += Xdw.I(mOwner, "x"); y += Xdw.I(mOwner, "y"); }
            Attrs(e, "x", x, "y", y);
            mOwner.Add(e);
            var a = new DocuWorksAnnotation(mPage, e) { ParentOrigin = aParentOrigin };
            a.FitOnPage = aFitOnPage;
            return a;
        }

        static void Attrs(XElement e, params object[] aPairs)
        {
            for (int i = 0; i < aPairs.Length; i += 2) e.SetAttributeValue((string)aPairs[i], aPairs[i + 1]);
        }

        /// <summary>Annotation tool files (.xdt) are DocuWorks Desk files this host cannot read.</summary>
        public DocuWorksAnnotation AddFromAnnotationToolFile(string aHorPos, string aVerPos, string aFileName, string aIndex,
            DocuWorksAnnotation.ORIGIN_TYPE aOrigin, DocuWorksAnnotation.ORIGIN_TYPE aParentOrigin, bool aFitOnPage)
        {
            Xdw.Require(aFileName);
            throw Err.Make("XDW_E_BAD_FORMAT", string.Format("アノテーションツールファイルを読み込めません。 '{0}'", aFileName));
        }

        /// <summary>Puts the annotations with these keys into a new group annotation.</summary>
        public DocuWorksAnnotation Group(List<string> aKeys)
        {
            var items = mOwner.Elements("ann").Where(e => aKeys.Contains((string)e.Attribute("key"))).ToList();
            if (items.Count == 0) throw Err.Make("XDW_E_INVALIDARG", "グループにするアノテーションがありません。");
            mPage.Doc.Touch();
            int x0 = items.Min(e => Xdw.I(e, "x")), y0 = items.Min(e => Xdw.I(e, "y"));
            int x1 = items.Max(e => Xdw.I(e, "x") + DocuWorksAnnotation.Size(e).Width), y1 = items.Max(e => Xdw.I(e, "y") + DocuWorksAnnotation.Size(e).Height);
            var g = new XElement("ann", new XAttribute("type", (int)XDW_ANNOTATION_TYPE.GROUP), new XAttribute("key", Xdw.NewKey()),
                new XAttribute("x", x0), new XAttribute("y", y0), new XAttribute("w", x1 - x0), new XAttribute("h", y1 - y0));
            items[0].AddBeforeSelf(g);
            items.ForEach(e => e.Remove());
            g.Add(items);
            return new DocuWorksAnnotation(mPage, g);
        }

        public DocuWorksAnnotationSearchResultCollection Search(List<AnnotationSearchCondition> aConditions)
        {
            var first = aConditions.FirstOrDefault() ?? new AnnotationSearchCondition("", "ALL", null, null, null, null);
            var targets = (first.Targets ?? "").Split('|');
            var within = new Dictionary<string, XDW_ANNOTATION_TYPE> { { "付箋", XDW_ANNOTATION_TYPE.FUSEN }, { "グループ", XDW_ANNOTATION_TYPE.GROUP }, { "カスタム", XDW_ANNOTATION_TYPE.CUSTOM } };
            var found = mOwner.Descendants("ann").Where(e =>
                (e.Parent == mOwner && (targets.Contains("ページ") || targets.All(s => !within.ContainsKey(s))))
                || (e.Parent != mOwner && e.Parent.Name == "ann" && within.Any(w => targets.Contains(w.Key) && Xdw.I(e.Parent, "type") == (int)w.Value)))
                .Select(e => new DocuWorksAnnotation(mPage, e))
                .Where(a => first.MatchesType(a) && aConditions.Skip(1).Aggregate(first.Matches(a), (r, c) => c.IsOr ? r || c.Matches(a) : r && c.Matches(a)));
            return new DocuWorksAnnotationSearchResultCollection(found);
        }

        public IEnumerator<DocuWorksAnnotation> GetEnumerator() { return mOwner.Elements("ann").Select(e => new DocuWorksAnnotation(mPage, e)).ToList().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>Annotations found by a search, numbered from 1.</summary>
    public class DocuWorksAnnotationSearchResultCollection : DwList<DocuWorksAnnotation>
    {
        internal DocuWorksAnnotationSearchResultCollection(IEnumerable<DocuWorksAnnotation> aItems) : base(aItems) { }
        public DocuWorksAnnotation this[string aKey]
        {
            get
            {
                var a = L.FirstOrDefault(x => x.Key == aKey);
                if (a == null) throw Err.Make("XDW_E_INVALIDARG", string.Format("アノテーションが見つかりません。 キー={0}", aKey));
                return a;
            }
        }
        /// <summary>Removes the annotation from its page and from this list.</summary>
        public void Remove(int aNo) { var a = this[aNo]; a.Remove(); L.Remove(a); }
    }

    /// <summary>One row of an annotation search: where to look (ページ|付箋|グループ|カスタム), the type
    /// ("TEXT", ... or "ALL"), and an optional attribute test joined to the previous row by AND/OR.</summary>
    public class AnnotationSearchCondition
    {
        internal readonly string Targets, Type, Attribute, Sign, Value;
        internal readonly bool IsOr;

        public AnnotationSearchCondition(string aTargets, string aType, string aAttribute, string aSign, string aValue, string aOperation)
        {
            Targets = aTargets; Type = aType; Attribute = aAttribute; Sign = aSign; Value = aValue;
            IsOr = string.Equals(aOperation, "OR", StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>A condition on an attribute id (XDW_AID_LEFT: horizontal position) with no test: every page annotation.</summary>
        public AnnotationSearchCondition(XDW_AID aAttribute, string aTargets, string aType, string aSign, string aValue, string aOperation)
            : this(aTargets, aType, "HorPos", aSign, aValue, aOperation) { }

        static readonly Dictionary<string, string> sLabels = new Dictionary<string, string>
        {
            { "テキスト", "Text" }, { "文字色", "ForeColor" }, { "背景色", "BackColor" }, { "BackClolr", "BackColor" }, { "リンクボタンのタイトル", "Caption" },
            { "上欄のテキスト", "TopField" }, { "下欄のテキスト", "BottomField" }, { "線の色", "BorderColor" }, { "付箋の色", "FillColorFusen" },
            { "付箋上のテキスト", "TextOnFusen" }, { "塗りつぶしの色", "FillColor" }, { "X座標ページ基準", "HorPosPageBased" }, { "Y座標ページ基準", "VerPosPageBased" },
            { "X座標", "HorPos" }, { "Y座標", "VerPos" }, { "幅", "Width" }, { "高さ", "Height" }, { "キー", "Key" }
        };

        internal bool MatchesType(DocuWorksAnnotation a)
        {
            return string.IsNullOrEmpty(Type) || Type == "ALL" || a.Type == (XDW_ANNOTATION_TYPE)Names.Parse(typeof(XDW_ANNOTATION_TYPE), Type, 1);
        }

        internal bool Matches(DocuWorksAnnotation a)
        {
            if (string.IsNullOrEmpty(Attribute) || string.IsNullOrEmpty(Sign)) return true;
            string name;
            if (!sLabels.TryGetValue(Attribute, out name)) name = Attribute;
            string actual;
            if (name == "Key") actual = a.Key;
            else if (name == "TextOnFusen") actual = string.Concat(a.Annotations.Where(c => c.Type == XDW_ANNOTATION_TYPE.TEXT).Select(c => c.Attributes.Text.Value));
            else
            {
                var p = typeof(DocuWorksAnnotationAttribute).GetProperty(name);
                if (p == null) throw Err.Make("XDW_E_INVALIDARG", string.Format("検索できない属性です。 {0}", Attribute));
                var v = p.GetValue(a.Attributes, null);
                actual = (string)v.GetType().GetProperty("Ja", System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.DeclaredOnly)?.GetValue(v, null)
                    ?? v.ToString();
            }
            string want = Value ?? "";
            double x, y;
            bool bothNumbers = double.TryParse(actual, NumberStyles.Float, CultureInfo.InvariantCulture, out x) & double.TryParse(want, NumberStyles.Float, CultureInfo.InvariantCulture, out y);
            switch (Sign)
            {
                case "=": return bothNumbers ? x == y : actual == want;
                case "!=": return bothNumbers ? x != y : actual != want;
                case "<": return bothNumbers && x < y;
                case ">": return bothNumbers && x > y;
                case "<=": return bothNumbers && x <= y;
                case ">=": return bothNumbers && x >= y;
                case "Regexp": case "正規表現": return Regex.IsMatch(actual, want);
                case "RegexpGM": case "正規表現(GM)": return Regex.IsMatch(actual, want, RegexOptions.Multiline);
                default: throw Err.Make("XDW_E_INVALIDARG", string.Format("比較式が正しくありません。 {0}", Sign));
            }
        }
    }
}
