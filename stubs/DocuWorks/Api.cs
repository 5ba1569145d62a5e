// Stand-in for the DocuWorks host (its API DLL and the maker's .NET wrapper): the XDW_* option,
// information and enum types the project uses. Values are held by DwProperty wrappers whose Ja/En/Any
// text forms round-trip; lengths are in 0.01 mm with Ja in mm.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;

namespace BelvoRo.DocuWorksAPI
{
    /// <summary>One API value: Value is typed, Ja/En/Any read and write it as text.</summary>
    public class DwProperty<T>
    {
        readonly Func<T> mGet;
        readonly Action<T> mSet;
        internal readonly int Scale;
        internal Type Labels;

        internal DwProperty(T aValue, int aScale = 1) { T v = aValue; mGet = () => v; mSet = x => v = x; Scale = aScale; }
        internal DwProperty(Func<T> aGet, Action<T> aSet, int aScale = 1) { mGet = aGet; mSet = aSet; Scale = aScale; }

        public T Value
        {
            get { return mGet(); }
            set { if (mSet == null) throw Err.Make("XDW_E_INVALID_OPERATION", "この値は変更できません。"); mSet(value); }
        }
        Type Kind { get { return Labels ?? typeof(T); } }
        object Typed(object v) { return Labels == null ? v : Convert.ChangeType(v, typeof(T)); }
        /// <summary>A blank text leaves a value other than a string unchanged.</summary>
        public string Ja { get { return Names.Format(Kind, Labels == null ? (object)Value : Enum.ToObject(Labels, Value), Scale, true); } set { if (Kind != typeof(string) && string.IsNullOrWhiteSpace(value)) return; Value = (T)Typed(Names.Parse(Kind, value, Scale)); } }
        public string En { get { return Names.Format(Kind, Labels == null ? (object)Value : Enum.ToObject(Labels, Value), Scale, false); } set { if (Kind != typeof(string) && string.IsNullOrWhiteSpace(value)) return; Value = (T)Typed(Names.Parse(Kind, value, Scale)); } }
        public object Any
        {
            get { return Value; }
            set
            {
                if (value == null) return;
                if (value is T) Value = (T)value;
                else if (value is string) Ja = (string)value;
                else Value = (T)Names.FromNumber(typeof(T), value);
            }
        }
        public bool IsDefined(string aText)
        {
            object v;
            return Names.TryParse(Kind, aText, Scale, out v) && (!Kind.IsEnum || Enum.IsDefined(Kind, v));
        }
        public override string ToString() { return Ja; }
    }

    [AttributeUsage(AttributeTargets.Field)]
    sealed class JaAttribute : Attribute { public readonly string Text; public JaAttribute(string aText) { Text = aText; } }

    /// <summary>Text forms of values: enum names and Japanese labels, mm for 0.01 mm lengths.</summary>
    static class Names
    {
        static readonly Dictionary<Type, List<Tuple<long, string, string>>> sCache = new Dictionary<Type, List<Tuple<long, string, string>>>();

        static List<Tuple<long, string, string>> Entries(Type t)
        {
            lock (sCache)
            {
                List<Tuple<long, string, string>> l;
                if (!sCache.TryGetValue(t, out l))
                {
                    l = t.GetFields(BindingFlags.Public | BindingFlags.Static).Select(f => Tuple.Create(Convert.ToInt64(f.GetValue(null)), f.Name,
                        f.GetCustomAttributes(typeof(JaAttribute), false).Cast<JaAttribute>().Select(a => a.Text).FirstOrDefault())).ToList();
                    sCache[t] = l;
                }
                return l;
            }
        }

        static string Norm(string s) { return s.Replace("_", "").Replace("-", "").ToLowerInvariant(); }

        internal static string Format(Type t, object v, int scale, bool ja)
        {
            if (t.IsEnum)
            {
                long n = Convert.ToInt64(v);
                var e = Entries(t).FirstOrDefault(x => x.Item1 == n);
                return e == null ? n.ToString(CultureInfo.InvariantCulture) : (ja && e.Item3 != null ? e.Item3 : e.Item2);
            }
            if (v is int && scale > 1) return ((decimal)(int)v / scale).ToString("0.##", CultureInfo.InvariantCulture);
            return Convert.ToString(v, CultureInfo.InvariantCulture) ?? "";
        }

        internal static object Parse(Type t, string s, int scale)
        {
            object v;
            if (!TryParse(t, s, scale, out v)) throw Err.Make("XDW_E_INVALIDARG", string.Format("値 [{0}] は指定できません。", s));
            return v;
        }

        internal static bool TryParse(Type t, string s, int scale, out object v)
        {
            v = null;
            if (t == typeof(string)) { v = s ?? ""; return true; }
            if (s == null) return false;
            s = s.Trim();
            decimal d;
            bool isNum = decimal.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out d);
            if (t == typeof(int)) { if (isNum) v = (int)Math.Round(d * scale); return isNum; }
            if (t == typeof(double)) { if (isNum) v = (double)d; return isNum; }
            if (t == typeof(bool))
            {
                bool b;
                if (bool.TryParse(s, out b)) { v = b; return true; }
                if (isNum) v = d != 0;
                return isNum;
            }
            if (!t.IsEnum) return false;
            var l = Entries(t);
            bool tf;
            if (bool.TryParse(s, out tf)) s = tf ? "On" : "Off";
            var e = l.FirstOrDefault(x => x.Item3 == s) ?? l.FirstOrDefault(x => Norm(x.Item2) == Norm(s))
                ?? l.FirstOrDefault(x => { var p = x.Item2.Split('_'); return Enumerable.Range(1, p.Length - 1).Any(k => Norm(string.Join("", p.Skip(k))) == Norm(s)); });
            if (e != null) { v = Enum.ToObject(t, e.Item1); return true; }
            if (isNum) { v = Enum.ToObject(t, (long)d); return true; }
            return false;
        }

        internal static object FromNumber(Type t, object n)
        {
            if (t.IsEnum) return Enum.ToObject(t, Convert.ToInt64(n));
            return Convert.ChangeType(n, t, CultureInfo.InvariantCulture);
        }
    }

    public enum XDW_TOGGLE { Off = 0, XDW_TOGGLE_OFF = 0, On = 1, XDW_TOGGLE_ON = 1 }
    public enum XDW_WW { NoWrap = 0, XDW_WW_OFF = 0, Wrap = 1, XDW_WW_ON = 1, XDW_WW_AUTO = 1 }
    public enum XDW_TO { XDW_TO_HORIZONTAL = 0 }
    public enum XDW_STARCH { XDW_STARCH_OFF = 0, XDW_STARCH_ON = 1 }
    public enum XDW_SA { [Ja("表示")] XDW_SA_SHOWN = 0, [Ja("非表示")] XDW_SA_HIDDEN = 1 }
    public enum XDW_SUCCESSION { XDW_SC_ANNOTATION = 1 }
    public enum XDW_PAPER_ORIENTATION { [Ja("縦")] XDW_PO_VERTICAL = 0, [Ja("横")] XDW_PO_HORIZONTAL = 1 }
    public enum XDW_FOUND_RECT_STATUS { XDW_FOUND_RECT_STATUS_HIT = 0 }
    public enum XDW_GI { XDW_GI_INSTALLPATH = 2 }
    public enum XDW_AID { XDW_AID_LEFT = 0 }
    public enum XDW_CRTP { [Ja("文書変換完了")] XDW_CRTP_FINISHED = 8, [Ja("文書変換キャンセル")] XDW_CRTP_CANCELED = 9 }
    public enum XDW_SIGNATURE { [Ja("電子印鑑")] XDW_SIGNATURE_STAMP = 100, [Ja("PKI")] XDW_SIGNATURE_PKI = 102, [Ja("PKI(SHA256)")] XDW_SIGNATURE_PKI_SHA256 = 105 }
    public enum XDW_PROTECT { [Ja("パスワード")] XDW_PROTECT_PSWD = 1 }
    public enum XDW_PAGEFORM_OTHER { [Ja("STAY")] STAY = 0, [Ja("REMOVE")] REMOVE = 1 }
    public enum XDW_PERMISSION { [Ja("制限なし")] All = 0 }
    public enum XDW_OPEN { Read_Only = 0, XDW_OPEN_READONLY = 0, XDW_OPEN_READ_ONLY = 0, XDW_OPEN_MODE_VIEWING = 0, Modify = 1, XDW_OPEN_READ_WRITE = 1, XDW_OPEN_HIDE_ANNOTATIONS = 2 }
    public enum XDW_AUTH { Normal = 0, XDW_AUTH_DEFAULT = 0, XDW_AUTH_NONE = 1, XDW_DISCLOSURE_KEY_NONE = 1 }
    /// <summary>Each caller's name for a binder shares the binder's value, and its names for a document (or container) share theirs.</summary>
    public enum XDW_DT { [Ja("ドキュメント")] XDW_DT_DOCUMENT = 0, Original_Data = 0, XDW_DT_ONEFILE = 0, [Ja("バインダー")] XDW_DT_BINDER = 1, Document = 1, XDW_DT_XDW = 1, [Ja("コンテナ")] XDW_DT_CONTAINER = 2, Message = 2, XDW_DT_OLE_STORAGE = 2 }
    public enum XDW_ATYPE { INT = 0, XDW_ATYPE_INT = 0, STRING = 1, XDW_ATYPE_STRING = 1, XDW_AT_STRING = 1, DATE = 2, XDW_ATYPE_DATE = 2, BOOL = 3, XDW_ATYPE_BOOL = 3, OCTS = 4, XDW_ATYPE_OCTS = 4, OTHER = 999 }
    public enum XDW_PGT { [Ja("イメージ")] XDW_PGT_FROMIMAGE = 1, XDW_PGT_IMAGE = 1, [Ja("アプリケーション")] XDW_PGT_FROMAPPL = 2 }
    public enum XDW_PC { [Ja("カラー")] XDW_PC_COLOR = 0, [Ja("白黒")] XDW_PC_BW = 1, [Ja("グレー")] XDW_PC_GRAY = 3 }
    public enum XDW_IMAGE_COLOR { [Ja("カラー")] Color = 0, XDW_COLOR_FULL = 0, RGB = 0, XDW_IMAGE_COLOR_24 = 0, XDW_IMAGE_COLOR_COLOR = 0, [Ja("白黒")] Mono = 1, XDW_COLOR_MONO = 1, [Ja("白黒高画質")] MonoHighQuality = 2, [Ja("グレー")] Gray = 3, GRAYSCALE = 3, XDW_COLOR_GRAY = 3 }
    public enum XDW_COMPRESS { NORMAL = 0, LOSSLESS = 1, HIGHQUALITY = 2, HIGHCOMPRESS = 3, NOCOMPRESS = 4, JPEG = 5, PACKBITS = 6, G4 = 7, MRC_NORMAL = 8, MRC_HIGHQUALITY = 9, MRC_HIGHCOMPRESS = 10 }
    public enum XDW_COMPRESS_TIFF { NOCOMPRESS = 0, PACKBITS = 1, JPEG = 2, XDW_COMPRESS_TIFF_JPEG = 2, G4 = 3, LZW = 4, XDW_CT_TIFF_LZW = 4 }
    public enum XDW_CREATE { FITDEF = 0, FIT = 1, AutoSel_Local = 2, UseInternalFit = 3 }
    public enum XDW_BITMAP_DPI { [Ja("指定しない")] Image = 0, [Ja("ページのdpiにあわせる")] Page = 1, [Ja("指定する")] Specified = 2 }
    public enum XDW_OCR_MULTIPLE_LANGUAGES_V9
    {
        XDW_OCRV9_JAPANESE = 1, XDW_OCRV9_ENGLISH = 2, XDW_OCRV9_SIMPLIFIED_CHINESE = 4, XDW_OCRV9_TRADITIONAL_CHINESE = 8, XDW_OCRV9_THAI = 16,
        XDW_OCRV9_KOREAN = 32, XDW_OCRV9_VIETNAMESE = 64, XDW_OCRV9_INDONESIAN = 128, XDW_OCRV9_MALAY = 256, XDW_OCRV9_TAGALOG = 512
    }
    public enum XDW_BINDER_COLOR
    {
        [Ja("紺")] Navy = 0, [Ja("緑")] Green = 1, XDW_BINDER_COLOR_GREEN_BINDER = 1, [Ja("青")] Blue = 2, [Ja("黄")] Yellow = 3, [Ja("オレンジ")] Orange = 4,
        [Ja("赤")] Red = 5, [Ja("赤紫")] Fuchsia = 6, [Ja("ピンク")] Pink = 7, [Ja("紫")] Purple = 8, [Ja("茶")] Brown = 9, [Ja("オリーブ")] Olive = 10,
        [Ja("黄緑")] Lime = 11, [Ja("水")] Aqua = 12, [Ja("クリーム")] Cream = 13, [Ja("灰")] Silver = 14, [Ja("白")] White = 15, [Ja("黒")] Black = 16,
        [Ja("表紙なし")] NoClip = 17, XDW_BNDCOL_NOCOVER = 17
    }
    public enum XDW_BINDER_COLOR_JA { NoClip = 17 }
    public enum XDW_SIZE
    {
        [Ja("ページ最大サイズ")] Page_Maximum = 0, [Ja("A3縦")] A3 = 1, [Ja("A3横")] A3_LANDSCAPE = 2, [Ja("A4縦")] A4 = 3, XDW_SIZE_A4 = 3, XDW_SIZE_A4SIZE = 3,
        [Ja("A4横")] A4_LANDSCAPE = 4, [Ja("A5縦")] A5 = 5, [Ja("A5横")] A5_LANDSCAPE = 6, [Ja("B4縦")] B4 = 7, [Ja("B4横")] B4_LANDSCAPE = 8, [Ja("B5縦")] B5 = 9, [Ja("B5横")] B5_LANDSCAPE = 10
    }
    public enum XDW_SIZE_JA { A4 = 3 }
    public enum XDW_ANNOTATION_TYPE
    {
        [Ja("テキスト")] TEXT = 32785, XDW_AT_TEXT = 32785, [Ja("日付印")] STAMP = 32819, XDW_AT_DATESTAMP = 32819, [Ja("付箋")] FUSEN = 32794, XDW_AT_FUSEN = 32794,
        [Ja("直線")] STRAIGHTLINE = 32828, XDW_AT_LINE = 32828, [Ja("矩形")] RECTANGLE = 32829, XDW_AT_RECT = 32829, [Ja("楕円")] ARC = 32830, XDW_AT_ARC = 32830,
        [Ja("マーカー")] MARKER = 32795, [Ja("リンク")] LINK = 49199, XDW_AT_LINK = 49199, [Ja("OLE")] OLE = 32783, [Ja("ビットマップ")] BITMAP = 32831, XDW_AT_BITMAP = 32831,
        [Ja("多角形")] POLYGON = 32834, [Ja("受付印")] RECEIVEDSTAMP = 32832, [Ja("カスタム")] CUSTOM = 32837, [Ja("タイトル")] TITLE = 32838, [Ja("グループ")] GROUP = 32839
    }
    /// <summary>Attribute names used as user-data keys (only their names matter).</summary>
    public enum XDW_ATN
    {
        XDW_AN_ANNOTATION_HORIZONTAL_POSITION = 1, XDW_AN_ANNOTATION_VERTICAL_POSITION, XDW_AN_ANNOTATION_WIDTH, XDW_AN_ANNOTATION_HEIGHT,
        XDW_AN_ANNOTATION_VECTOR_LENGTH_HORIZONTAL, XDW_AN_ANNOTATION_VECTOR_LENGTH_VERTICAL, XDW_ATN_AA_HORIZONTAL_POS, XDW_ATN_AA_VERTICAL_POS,
        JAH, JAV, JAW, JAL, XDW_APO_ANO_HOR_POS, XDW_APO_ANO_VER_POS, XDW_APO_ANO_WIDTH, XDW_APO_ANO_HEIGHT, XDW_APO_ANO_AUTO_RESIZE,
        XDW_APO_TEXT_WITH_PHRASE, XDW_APO_FontName, XDW_APO_FontStyle, XDW_APO_FontSize, XDW_APO_ForeColor, XDW_APO_BACK_COLOR,
        XDW_APO_TEXT_DIRECTION, XDW_APO_LINE_SPACE, XDW_APO_TEXT_SPACE, XDW_APO_TEXT_TOP_MARGIN, XDW_APO_TEXT_RIGHT_MARGIN,
        XDW_APO_TEXT_BOTTOM_MARGIN, XDW_APO_TEXT_LEFT_MARGIN, XDW_APO_WORD_WRAP, XDW_APO_TEXT_AUTO_RESIZE, XDW_APO_TEXT_ORIENTATION,
        XDW_APO_BORDER_COLOR, XDW_APO_BORDER_STYLE, XDW_APO_BORDER_WIDTH, XDW_APO_BORDER_TRANSPARENT, XDW_APO_FILL_COLOR,
        XDW_APO_FILL_COLOR_FUSEN, XDW_APO_FILL_TRANSPARENT, XDW_APO_TopField, XDW_APO_BottomField, XDW_APO_DateStyle, XDW_APO_BASIS_YEAR_STYLE,
        XDW_APO_BASIS_YEAR, XDW_APO_DateField_FirstChar, XDW_APO_YearField, XDW_APO_MonthField, XDW_APO_DayField, XDW_APO_DATE_FORMAT,
        XDW_APO_DATE_ORDER, XDW_APO_STAMP_FUSEN_DATE, XDW_APO_LINE_HOR_VECTOR, XDW_APO_LINE_VER_VECTOR, XDW_APO_UES_LINE_ARROWHEAD_TYPE,
        XDW_APO_UES_LINE_ARROWHEAD_FORM, XDW_APO_UES_BORDER_TYPE, XDW_APO_LinkCaption, XDW_APO_SHOW_ICON, XDW_APO_INVISIBLE, XDW_APO_LINK_TOOLTIP,
        XDW_APO_LinkType, XDW_APO_URL, XDW_APO_ANOTHER_DOCUMENT_PATH, XDW_APO_ANOTHER_DOCUMENT_PATH_RELATIVE, XDW_APO_ANOTHER_DOCUMENT_LINK,
        XDW_APO_ANOTHER_DOCUMENT_DOCUMENT_NAME, XDW_APO_ANOTHER_DOCUMENT_PAGE, XDW_APO_OTHER_ANNOTATION_TITLE, XDW_APO_OTHER_FILE_PATH,
        XDW_APO_OTHER_FILE_PATH_RELATIVE, XDW_APO_MAIL_ADDRESS
    }

    static class P
    {
        internal static DwProperty<int> Mm(int v = 0) { return new DwProperty<int>(v, 100); }
        internal static DwProperty<T> Of<T>(T v) { return new DwProperty<T>(v); }
        internal static DwProperty<T> Get<T>(T v) { return new DwProperty<T>(() => v, null); }
        internal static DwProperty<int> GetMm(int v) { return new DwProperty<int>(() => v, null, 100); }
    }

    public class XDW_OPEN_MODE_EX
    {
        public XDW_OPEN_MODE_EX(XDW_OPEN aOption, XDW_AUTH aAuthMode) { Option = P.Of(aOption); AuthMode = P.Of(aAuthMode); }
        public DwProperty<XDW_OPEN> Option { get; private set; }
        public DwProperty<XDW_AUTH> AuthMode { get; private set; }
    }

    public class XDW_BINDER_INITIAL_DATA_V10
    {
        public XDW_BINDER_INITIAL_DATA_V10(XDW_BINDER_COLOR aColor, XDW_SIZE aSize, int aCoverColor) { BinderColor = P.Of(aColor); BinderSize = P.Of(aSize); }
        public DwProperty<XDW_BINDER_COLOR> BinderColor { get; private set; }
        public DwProperty<XDW_SIZE> BinderSize { get; private set; }
    }

    public class XDW_DOCUMENT_INFO_V10
    {
        public DwProperty<int> Pages { get; internal set; }
        public DwProperty<string> Version { get; internal set; }
        public DwProperty<int> OriginalData { get; internal set; }
        public DwProperty<XDW_DT> DocType { get; internal set; }
        public DwProperty<XDW_PERMISSION> Permission { get; internal set; }
        public DwProperty<XDW_SA> ShowAnnotations { get; internal set; }
        public DwProperty<int> Documents { get; internal set; }
        public DwProperty<XDW_BINDER_COLOR> BinderColor { get; internal set; }
        public DwProperty<XDW_SIZE> BinderSize { get; internal set; }
    }

    public class XDW_PAGE_INFO_EX
    {
        public DwProperty<int> Width { get; internal set; }
        public DwProperty<int> Height { get; internal set; }
        public DwProperty<XDW_PGT> PageType { get; internal set; }
        public DwProperty<int> HorRes { get; internal set; }
        public DwProperty<int> VerRes { get; internal set; }
        public DwProperty<XDW_COMPRESS> CompressType { get; internal set; }
        public DwProperty<int> Annotations { get; internal set; }
        public DwProperty<int> Degree { get; internal set; }
        public DwProperty<int> OrgWidth { get; internal set; }
        public DwProperty<int> OrgHeight { get; internal set; }
        public DwProperty<int> OrgHorRes { get; internal set; }
        public DwProperty<int> OrgVerRes { get; internal set; }
        public DwProperty<int> ImageWidth { get; internal set; }
        public DwProperty<int> ImageHeight { get; internal set; }
    }

    public class XDW_PAGE_COLOR_INFO
    {
        public DwProperty<XDW_PC> Color { get; internal set; }
        public DwProperty<int> ImageDepth { get; internal set; }
    }

    public class XDW_ANNOTATION_INFO
    {
        /// <summary>The API's type id (XDW_ANNOTATION_TYPE values; Ja gives the Japanese name).</summary>
        public DwProperty<int> AnnotationType { get; internal set; }
        public DwProperty<int> HorPos { get; internal set; }
        public DwProperty<int> VerPos { get; internal set; }
        public DwProperty<int> Width { get; internal set; }
        public DwProperty<int> Height { get; internal set; }
        public DwProperty<int> ChildAnnotations { get; internal set; }
    }

    public class XDW_IMAGE_OPTION
    {
        public DwProperty<int> Dpi { get; } = P.Of(100);
        public DwProperty<XDW_IMAGE_COLOR> Color { get; } = P.Of(XDW_IMAGE_COLOR.Color);
    }
    public class XDW_IMAGE_OPTION_TIFF
    {
        public DwProperty<XDW_COMPRESS_TIFF> Compress { get; } = P.Of(XDW_COMPRESS_TIFF.LZW);
        public DwProperty<int> EndOfMultiPages { get; } = P.Of(0);
    }
    public class XDW_IMAGE_OPTION_PDF
    {
        public DwProperty<XDW_COMPRESS> Compress { get; } = P.Of(XDW_COMPRESS.NORMAL);
        public DwProperty<int> EndOfMultiPages { get; } = P.Of(0);
    }
    public class XDW_IMAGE_OPTION_JPEG { public DwProperty<XDW_COMPRESS> Compress { get; } = P.Of(XDW_COMPRESS.NORMAL); }
    public class XDW_IMAGE_OPTION_DIB { }

    public class XDW_CREATE_OPTION_EX2
    {
        public DwProperty<XDW_CREATE> FitImage { get; } = P.Of(XDW_CREATE.FITDEF);
        public DwProperty<XDW_COMPRESS> Compress { get; } = P.Of(XDW_COMPRESS.NORMAL);
        /// <summary>Zoom in percent.</summary>
        public DwProperty<double> ZoomDetail { get; } = P.Of(100.0);
        public DwProperty<int> Width { get; } = P.Mm();
        public DwProperty<int> Height { get; } = P.Mm();
    }

    public class XDW_BEGIN_CREATE_OPTION { public DwProperty<bool> NoUseSpecifiedApp { get; } = P.Of(false); }

    public class XDW_CREATE_STATUS
    {
        public DwProperty<XDW_CRTP> Phase { get; internal set; }
        public DwProperty<int> Page { get; internal set; }
        public DwProperty<int> TotalPage { get; internal set; }
    }

    public class XDW_RECT
    {
        public DwProperty<int> Left { get; } = P.Mm();
        public DwProperty<int> Top { get; } = P.Mm();
        public DwProperty<int> Width { get; } = P.Mm();
        public DwProperty<int> Height { get; } = P.Mm();
    }

    public class XDW_FOUND_RECT
    {
        internal XDW_FOUND_RECT(int x, int y, int w, int h) { Left = P.GetMm(x); Top = P.GetMm(y); Width = P.GetMm(w); Height = P.GetMm(h); }
        public DwProperty<int> Left { get; private set; }
        public DwProperty<int> Top { get; private set; }
        public DwProperty<int> Width { get; private set; }
        public DwProperty<int> Height { get; private set; }
        public DwProperty<XDW_FOUND_RECT_STATUS> Status { get; } = P.Get(XDW_FOUND_RECT_STATUS.XDW_FOUND_RECT_STATUS_HIT);
    }

    public class XDW_SECURITY_OPTION_PSWD
    {
        public DwProperty<XDW_PERMISSION> Permission { get; } = P.Of(XDW_PERMISSION.All);
        public DwProperty<string> OpenPswd { get; } = P.Of("");
        public DwProperty<string> FullAccessPswd { get; } = P.Of("");
        public DwProperty<string> Comment { get; } = P.Of("");
    }

    public class XDW_SIGNATURE_OPTION_V5
    {
        public DwProperty<XDW_SIGNATURE> SignatureType { get; } = P.Of(XDW_SIGNATURE.XDW_SIGNATURE_STAMP);
        public DwProperty<int> Page { get; } = P.Of(1);
        public DwProperty<int> HorPos { get; } = P.Mm();
        public DwProperty<int> VerPos { get; } = P.Mm();
    }

    public class PropertyProtectType : DwProperty<XDW_PROTECT> { public PropertyProtectType() : base(XDW_PROTECT.XDW_PROTECT_PSWD) { } }
    public class PropertyOtherPageForm : DwProperty<XDW_PAGEFORM_OTHER> { public PropertyOtherPageForm(string aText) : base(XDW_PAGEFORM_OTHER.STAY) { if (!string.IsNullOrEmpty(aText)) Ja = aText; } }

    /// <summary>Initial data of a new annotation; positions in 0.01 mm.</summary>
    public abstract class XDW_AA_INITIAL_DATA_ABSTRACT
    {
        internal abstract XDW_ANNOTATION_TYPE Type { get; }
        public DwProperty<int> HorPos { get; } = P.Mm();
        public DwProperty<int> VerPos { get; } = P.Mm();
    }
    public abstract class XDW_AA_SIZED_INITIAL_DATA : XDW_AA_INITIAL_DATA_ABSTRACT
    {
        public DwProperty<int> Width { get; } = P.Mm(5000);
        public DwProperty<int> Height { get; } = P.Mm(3000);
    }
    public class XDW_AA_TEXT_INITIAL_DATA : XDW_AA_INITIAL_DATA_ABSTRACT { internal override XDW_ANNOTATION_TYPE Type { get { return XDW_ANNOTATION_TYPE.TEXT; } } }
    public class XDW_AA_LINK_INITIAL_DATA : XDW_AA_INITIAL_DATA_ABSTRACT { internal override XDW_ANNOTATION_TYPE Type { get { return XDW_ANNOTATION_TYPE.LINK; } } }
    public class XDW_AA_RECT_INITIAL_DATA : XDW_AA_SIZED_INITIAL_DATA { internal override XDW_ANNOTATION_TYPE Type { get { return XDW_ANNOTATION_TYPE.RECTANGLE; } } }
    public class XDW_AA_ARC_INITIAL_DATA : XDW_AA_SIZED_INITIAL_DATA { internal override XDW_ANNOTATION_TYPE Type { get { return XDW_ANNOTATION_TYPE.ARC; } } }
    public class XDW_AA_FUSEN_INITIAL_DATA : XDW_AA_SIZED_INITIAL_DATA { internal override XDW_ANNOTATION_TYPE Type { get { return XDW_ANNOTATION_TYPE.FUSEN; } } }
    public class XDW_AA_STAMP_INITIAL_DATA : XDW_AA_INITIAL_DATA_ABSTRACT
    {
        internal override XDW_ANNOTATION_TYPE Type { get { return XDW_ANNOTATION_TYPE.STAMP; } }
        public DwProperty<int> Width { get; } = P.Mm(2000);
    }
    public class XDW_AA_STRAIGHTLINE_INITIAL_DATA : XDW_AA_INITIAL_DATA_ABSTRACT
    {
        internal override XDW_ANNOTATION_TYPE Type { get { return XDW_ANNOTATION_TYPE.STRAIGHTLINE; } }
        public DwProperty<int> HorVec { get; } = P.Mm(5000);
        public DwProperty<int> VerVec { get; } = P.Mm();
    }
    public class XDW_AA_BITMAP_INITIAL_DATA : XDW_AA_INITIAL_DATA_ABSTRACT
    {
        internal override XDW_ANNOTATION_TYPE Type { get { return XDW_ANNOTATION_TYPE.BITMAP; } }
        public DwProperty<string> ImagePath { get; } = P.Of("");
        public DwProperty<XDW_BITMAP_DPI> ImageDpiHandling { get; } = P.Of(XDW_BITMAP_DPI.Image);
        public DwProperty<int> ImageDpi { get; } = P.Of(0);
    }

    /// <summary>Builds DocuWorksException for the API's error codes.</summary>
    static class Err
    {
        static readonly Dictionary<string, string> sCodes = new Dictionary<string, string>
        {
            { "XDW_E_FILE_NOT_FOUND", "80070002|ファイルが見つかりません。" },
            { "XDW_E_FILE_EXISTS", "80070050|ファイルが既に存在します。" },
            { "XDW_E_BAD_FORMAT", "8007000B|ファイルの形式が正しくありません。" },
            { "XDW_E_INFO_NOT_FOUND", "80040002|情報がありません。" },
            { "XDW_E_INVALIDARG", "80070057|引数が正しくありません。" },
            { "XDW_E_INVALID_ACCESS", "80040003|操作する権利がありません。" },
            { "XDW_E_INVALID_OPERATION", "80040004|その操作はできません。" },
            { "XDW_E_NOT_INSTALLED", "80040001|必要な機能がインストールされていません。" },
            { "XDW_E_APPLICATION_FAILED", "800E0006|アプリケーションで文書を作成できません。" },
            { "XDW_E_SIGNATURE_MODULE", "800E0007|署名モジュールがありません。" },
            { "XDW_E_PROTECT_MODULE", "800E0008|セキュリティモジュールがありません。" },
        };

        internal static DocuWorksException Make(string aCode, string aSituation)
        {
            string[] c = sCodes[aCode].Split('|');
            MethodBase m = new System.Diagnostics.StackTrace().GetFrames().Select(f => f.GetMethod())
                .FirstOrDefault(x => x != null && x.DeclaringType != null && x.DeclaringType.IsVisible && !x.DeclaringType.Name.StartsWith("DwProperty"));
            return new DocuWorksException(string.Format("{0} (0x{1}) {2}", aCode, c[0], c[1]), aSituation, m == null ? "" : m.DeclaringType.Name, m == null ? "" : m.Name);
        }
    }
}

namespace BelvoRo
{
    /// <summary>An error reported by the DocuWorks API.</summary>
    public class DocuWorksException : Exception
    {
        internal DocuWorksException(string aErrorMessage, string aSituation, string aClassName, string aMethodName)
            : base(aSituation + " " + aErrorMessage)
        {
            ErrorMessage = aErrorMessage; ErrorMessageSituation = aSituation; ClassName = aClassName; MethodName = aMethodName;
        }
        public string ErrorMessage { get; private set; }
        public string ErrorMessageSituation { get; private set; }
        public string ClassName { get; private set; }
        public string MethodName { get; private set; }
    }
}
