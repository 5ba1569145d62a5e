/*
 * Reads typed values out of the loaded value dictionary, turns typed inputs into JSON for writing,
 * and holds Table, the list of property definitions. Every getter goes through Raw, which checks
 * usability, lets the owner run EnsureFresh, then looks the name up under mSync and gives null
 * when it is absent. Property resolves a name against Table and the kind, and ToJson converts a
 * value by the property's TypeName, turning cast, format and overflow failures into
 * InvalidArgument. Enum-typed Table entries use the enum's own name as TypeName, which sends them
 * to the default branches in GetValue and ToJson.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using BelvoRo.Pdf2.Core;

namespace BelvoRo.Pdf2
{
    public abstract partial class PdfAnnotation
    {
        // ------------------------------------------------------------
        // 値の読み取り
        // ------------------------------------------------------------

        /// <summary>集合の更新に追いついてから読む</summary>
        private object Raw(string name)
        {
            // The usability check comes before EnsureFresh, so a detached annotation throws
            // without asking the owner for anything.
            ThrowIfUnusable();
            mOwner.EnsureFresh();
            // Load swaps mValues under the same lock, so the lookup sees one whole dictionary.
            lock (mSync)
            {
                object value;
                // A missing name and a stored null both give null, so callers cannot tell them
                // apart.
                return mValues.TryGetValue(name, out value) ? value : null;
            }
        }

        /// <summary>
        /// GetInteger, GetBool and GetText below never throw for a missing or mistyped value; they
        /// fall back to 0, false or an empty string. What a missing or non-numeric value reads as
        /// here is left to Json.Double.
        /// </summary>
        internal double GetNumber(string name)
        {
            return Json.Double(Raw(name));
        }

        internal int GetInteger(string name)
        {
            var raw = Raw(name);
            // Only a boxed long counts as an integer: a stored 90 reads 90, while a stored 90.0, a
            // string or a missing value reads 0.
            return raw is long ? (int)(long)raw : 0;
        }

        internal bool GetBool(string name)
        {
            var raw = Raw(name);
            // True only for a boxed bool true; the string "true", a number or a missing value
            // reads false.
            return raw is bool && (bool)raw;
        }

        internal string GetText(string name)
        {
            // Anything that is not a string, including null, reads as an empty string, so the
            // result is never null.
            return Raw(name) as string ?? "";
        }

        internal PdfColor? GetColor(string name)
        {
            // Serves the Color-typed entries in Table, TextColor, Color, LineColor and FillColor;
            // parsing is left to AnnotJson.ReadColor.
            return AnnotJson.ReadColor(Raw(name));
        }

        /// <summary>列挙値（値の文字で読む）</summary>
        internal T GetEnum<T>(string name) where T : struct
        {
            T value;
            // Enum.TryParse given null fails and yields default(T); the match is case-sensitive,
            // and a numeric string such as "2" also parses, to the value 2 whether or not it names
            // a member.
            return Enum.TryParse(Raw(name) as string, out value) ? value : default(T);
        }

        /// <summary>
        /// These four only fetch the raw value; the AnnotJson readers decide what a missing or
        /// malformed value becomes.
        /// </summary>
        internal PdfPoint GetPoint(string name) { return AnnotJson.ReadPoint(Raw(name)); }
        internal IReadOnlyList<PdfPoint> GetPoints(string name) { return AnnotJson.ReadPoints(Raw(name)); }
        internal IReadOnlyList<IReadOnlyList<PdfPoint>> GetStrokes(string name) { return AnnotJson.ReadStrokes(Raw(name)); }
        internal DateTimeOffset? GetDate(string name) { return AnnotJson.ReadDate(Raw(name)); }

        /// <summary>
        /// Serves TargetPage, the only Page-typed entry in Table.
        /// </summary>
        internal PdfPage GetPage(string name)
        {
            var raw = Raw(name);
            // A page is stored as its id, a boxed long, and looked up in the document's page list
            // by id; any other stored value gives null.
            return raw is long ? Page.Document.PagesCore.FindById((long)raw) : null;
        }

        /// <summary>
        /// Shared gate for GetValue, SetValue and GetValueText: a name is accepted only if Table
        /// has it and the entry lists this annotation's kind.
        /// </summary>
        private PdfAnnotationProperty Property(string name)
        {
            // The usability check runs first, so a detached annotation reports Detached even for a
            // name that does not exist.
            ThrowIfUnusable();
            // Find receives the name exactly as the caller passed it.
            var property = PdfAnnotationProperty.Find(name);
            // An unknown name fails as PropertyNotFound, with the name in the message.
            if (property == null)
            {
                throw PdfException.Create(PdfErrorCode.PropertyNotFound, "指定された値 [" + name + "]", Page.Document.FileName);
            }
            // A known name that does not list this kind fails the same way with a different
            // message: "FontSize" lists only Text, so asking a Line annotation for it throws
            // PropertyNotFound naming Line and FontSize.
            if (!property.AppliesTo(mKind))
            {
                throw PdfException.Create(PdfErrorCode.PropertyNotFound,
                    string.Format("（{0} のアノテーションに、項目 [{1}] はありません）", mKind, property.Name), Page.Document.FileName);
            }
            return property;
        }

        /// <summary>値を、項目の型に合わせた JSON にする</summary>
        private string ToJson(PdfAnnotationProperty p, object value)
        {
            // The try covers every branch, so a bad cast anywhere is turned into one
            // InvalidArgument error by the filter below.
            try
            {
                // TypeName is compared as a string, so a Table entry's TypeName must match one of
                // these labels exactly; anything unlisted falls to the enum branch.
                switch (p.TypeName)
                {
                    case "Number":
                        if (!IsNumber(value)) { throw new InvalidCastException(); }
                        // Any numeric type becomes a double, e.g. 3 becomes 3.0 and 0.25m becomes
                        // 0.25.
                        return AnnotJson.Number(Convert.ToDouble(value, CultureInfo.InvariantCulture));
                    case "Integer":
                        if (!IsNumber(value)) { throw new InvalidCastException(); }
                        // Convert.ToInt32 rounds floating values to the nearest integer with ties
                        // to even, so 2.5 gives 2 and 3.5 gives 4; values outside the int range
                        // throw OverflowException, which is caught below.
                        return AnnotJson.Integer(Convert.ToInt32(value, CultureInfo.InvariantCulture));
                    case "Bool":
                        // Unboxing null throws NullReferenceException and any non-bool throws
                        // InvalidCastException; both are caught below.
                        return AnnotJson.Bool((bool)value);
                    case "Text":
                        // A null string passes the cast and goes to AnnotJson.Text as null; any
                        // other type fails the cast.
                        return AnnotJson.Text((string)value);
                    case "Color":
                        // Accepts null or a boxed PdfColor; null is passed on as a color with no
                        // value.
                        return AnnotJson.Color((PdfColor?)value);
                    case "Point":
                        // Anything not a PdfPoint fails the cast and is reported as
                        // InvalidArgument.
                        return AnnotJson.Point((PdfPoint)value);
                    case "Points":
                        // Any sequence of points is accepted, such as a PdfPoint[], a
                        // List<PdfPoint> or the list GetPoints returns.
                        return AnnotJson.Points((IEnumerable<PdfPoint>)value);
                    case "Strokes":
                        // Because IEnumerable<T> is covariant, a List<List<PdfPoint>>, a
                        // PdfPoint[][] or the nested lists GetStrokes returns all pass this cast.
                        return AnnotJson.Strokes((IEnumerable<IEnumerable<PdfPoint>>)value);
                    case "Date":
                        // A DateTime is converted with new DateTimeOffset(DateTime), which uses
                        // offset zero for a Utc kind and the local offset otherwise; a
                        // DateTimeOffset or null is used as is, and any other type fails the cast.
                        return AnnotJson.Date(value is DateTime ? new DateTimeOffset((DateTime)value) : (DateTimeOffset?)value);
                    case "Page":
                        // PageJson turns null into JSON null and throws its own InvalidArgument
                        // for a page of another document; that PdfException is not a type the
                        // filter below catches, so it passes through unchanged.
                        return PageJson((PdfPage)value);
                    default: // 列挙
                        // The value's runtime type must equal p.Type exactly, so an int such as 2
                        // is rejected even when it matches an enum member's value, and so is null.
                        if (value == null || value.GetType() != p.Type) { throw new InvalidCastException(); }
                        return AnnotJson.Enum((Enum)value);
                }
            }
            catch (Exception e) when (e is InvalidCastException || e is FormatException || e is OverflowException || e is NullReferenceException)
            {
                // Only the four exception types in the filter are rewrapped; the message shows the
                // property, its TypeName and the value's ToString, or "null" for a null value.
                throw PdfException.Create(PdfErrorCode.InvalidArgument,
                    string.Format("（項目 [{0}] の型は {1} です）指定された値 [{2}]", p.Name, p.TypeName, value == null ? "null" : value.ToString()), Page.Document.FileName);
            }
        }

        /// <summary>
        /// Checks the boxed value's runtime type, so a nullable number that has a value arrives as
        /// its underlying type, and null returns false.
        /// </summary>
        private static bool IsNumber(object v)
        {
            // char and bool are left out, so SetValue rejects them for Number and Integer
            // properties rather than converting them.
            return v is byte || v is sbyte || v is short || v is ushort
                || v is int || v is uint || v is long || v is ulong
                || v is float || v is double || v is decimal;
        }

        /// <summary>
        /// 項目の表。
        /// </summary>
        internal static readonly PdfAnnotationProperty[] Table = new[]
        {
            new PdfAnnotationProperty(1, "Kind", "種類", typeof(PdfAnnotationKind), "PdfAnnotationKind", "", ""
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, false, true, "本ライブラリの種類"),
            new PdfAnnotationProperty(2, "PdfSubtype", "PDFの種類", typeof(string), "Text", "", ""
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, false, true, "PDF の種類の名前（FreeText など）"),
            new PdfAnnotationProperty(3, "Index", "重なりの順", typeof(int), "Integer", "", ""
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, false, true, "ページの中の重なりの順（0 が一番下）"),
            new PdfAnnotationProperty(4, "EditLevel", "直せる深さ", typeof(PdfEditLevel), "PdfEditLevel", "", ""
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, false, true, "直せる深さ（9.7 節）"),
            new PdfAnnotationProperty(5, "X", "左", typeof(double), "Number", "mm", ""
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, true, true, "見たままの左の位置。書くと動かす"),
            new PdfAnnotationProperty(6, "Y", "上", typeof(double), "Number", "mm", ""
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, true, true, "見たままの上の位置。書くと動かす"),
            new PdfAnnotationProperty(7, "Width", "幅", typeof(double), "Number", "mm", ""
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, true, true, "見たままの幅。書くと大きさを変える"),
            new PdfAnnotationProperty(8, "Height", "高さ", typeof(double), "Number", "mm", ""
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, true, true, "見たままの高さ。書くと大きさを変える"),
            new PdfAnnotationProperty(9, "Name", "名前", typeof(string), "Text", "", "本ライブラリが付ける"
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, true, true, "ファイルに残る名前（/NM）"),
            new PdfAnnotationProperty(10, "Author", "作成者", typeof(string), "Text", "", "既定の作成者（DefaultAuthor。無ければ Windows のユーザー名）"
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, true, true, "作成者（/T）。リンク以外は空にしない（空を書くと既定の作成者）"),
            new PdfAnnotationProperty(11, "Contents", "コメント", typeof(string), "Text", "", "空"
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, true, true, "コメント（/Contents）"),
            new PdfAnnotationProperty(12, "CreationDate", "作成日時", typeof(DateTimeOffset?), "Date", "", "足した時刻"
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, false, true, "作成日時"),
            new PdfAnnotationProperty(13, "ModifiedDate", "更新日時", typeof(DateTimeOffset?), "Date", "", "足した時刻"
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, true, true, "更新日時（/M）。直すと今の時刻になる"),
            new PdfAnnotationProperty(14, "Opacity", "不透明度", typeof(double), "Number", "0〜1", "1"
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, true, true, "不透明度"),
            new PdfAnnotationProperty(15, "Hidden", "隠す", typeof(bool), "Bool", "", "false"
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, true, true, "画面にも印刷にも出さない"),
            new PdfAnnotationProperty(16, "Printable", "印刷する", typeof(bool), "Bool", "", "true"
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, true, true, "印刷に出す"),
            new PdfAnnotationProperty(17, "Locked", "固定", typeof(bool), "Bool", "", "false"
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, true, true, "動かせない・消せない"),
            new PdfAnnotationProperty(18, "ContentsLocked", "中身の固定", typeof(bool), "Bool", "", "false"
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Note, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Stamp, PdfAnnotationKind.Link, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.Other, PdfAnnotationKind.DateStamp }, true, true, "中身を直せない"),

            new PdfAnnotationProperty(20, "Text", "文字", typeof(string), "Text", "", "空"
                , new[] { PdfAnnotationKind.Text }, true, false, "表示する文字（改行できる。PDF の /Contents と同じ）"),
            new PdfAnnotationProperty(21, "FontName", "書体", typeof(string), "Text", "", "MS ゴシック（設定の DefaultFontName）"
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.DateStamp }, true, false, "書体の名前（和名・英名。Windows に入っている書体）"),
            new PdfAnnotationProperty(22, "FontSize", "文字の大きさ", typeof(double), "Number", "pt", "10.5"
                , new[] { PdfAnnotationKind.Text }, true, false, "文字の大きさ（0.5〜500）"),
            new PdfAnnotationProperty(23, "TextColor", "文字の色", typeof(PdfColor?), "Color", "", "#000000"
                , new[] { PdfAnnotationKind.Text }, true, false, "文字の色"),
            new PdfAnnotationProperty(24, "Bold", "太字", typeof(bool), "Bool", "", "false"
                , new[] { PdfAnnotationKind.Text }, true, false, "太字（その書体に太字の書体があるときだけ。無ければふつうの字で描く＝W-304）"),
            new PdfAnnotationProperty(25, "Italic", "斜体", typeof(bool), "Bool", "", "false"
                , new[] { PdfAnnotationKind.Text }, true, false, "斜体（その書体に斜体の書体があるときだけ。無ければふつうの字で描く＝W-304）"),
            new PdfAnnotationProperty(26, "Alignment", "寄せ", typeof(PdfTextAlignment), "PdfTextAlignment", "", "Left"
                , new[] { PdfAnnotationKind.Text }, true, false, "行の寄せ（左・中央・右）"),
            new PdfAnnotationProperty(27, "LineSpacing", "行の送り", typeof(double), "Number", "倍", "1.2"
                , new[] { PdfAnnotationKind.Text }, true, false, "行の送り（文字の大きさの倍率。0.5〜5）"),
            new PdfAnnotationProperty(28, "Padding", "内側の余白", typeof(double), "Number", "mm", "1"
                , new[] { PdfAnnotationKind.Text }, true, false, "枠と文字の間（0〜100）"),
            new PdfAnnotationProperty(29, "WordWrap", "折り返し", typeof(bool), "Bool", "", "大きさを指定して足したとき true"
                , new[] { PdfAnnotationKind.Text }, true, false, "枠の幅で折り返す（自動の大きさのときは改行だけ）"),
            new PdfAnnotationProperty(35, "AutoSize", "自動の大きさ", typeof(bool), "Bool", "", "位置だけで足したとき true"
                , new[] { PdfAnnotationKind.Text }, true, false, "大きさを文字に合わせる（true の間は大きさを変えられない＝E-111）"),
            new PdfAnnotationProperty(36, "Rotation", "文字の向き", typeof(int), "Integer", "度", "0"
                , new[] { PdfAnnotationKind.Text }, true, false, "文字の向き（0・90・180・270。反時計回り）"),
            new PdfAnnotationProperty(37, "CalloutPoints", "引き出し線", typeof(IReadOnlyList<PdfPoint>), "Points", "mm", "なし"
                , new[] { PdfAnnotationKind.Text }, true, false, "引き出し線の点（先・曲がり角・枠の側の 2 つか 3 つ。1 つだけ渡すと、枠のいちばん近い辺の真ん中へつなぐ。空なら引き出し線なし）"),
            new PdfAnnotationProperty(38, "CalloutArrow", "引き出し線の先の形", typeof(PdfLineEnding), "PdfLineEnding", "", "OpenArrow"
                , new[] { PdfAnnotationKind.Text }, true, false, "引き出し線の先（1 つ目の点）の形"),

            new PdfAnnotationProperty(30, "Icon", "アイコン", typeof(PdfNoteIcon), "PdfNoteIcon", "", "Note"
                , new[] { PdfAnnotationKind.Note }, true, false, "アイコンの形"),
            new PdfAnnotationProperty(31, "Color", "色", typeof(PdfColor?), "Color", "", "#FFFF00（日付印は #E60012・文字のマーカーはハイライトが #FFFF00 でほかは #FF0000）"
                , new[] { PdfAnnotationKind.Note, PdfAnnotationKind.TextMarkup, PdfAnnotationKind.DateStamp }, true, false, "アイコンの色（ノート）・印の色（日付印）・マーカーの色（文字のマーカー）"),
            new PdfAnnotationProperty(32, "IsOpen", "開く", typeof(bool), "Bool", "", "false"
                , new[] { PdfAnnotationKind.Note }, true, false, "開いた状態で表示する"),

            new PdfAnnotationProperty(40, "Start", "始点", typeof(PdfPoint), "Point", "mm", ""
                , new[] { PdfAnnotationKind.Line }, true, false, "線の始点"),
            new PdfAnnotationProperty(41, "End", "終点", typeof(PdfPoint), "Point", "mm", ""
                , new[] { PdfAnnotationKind.Line }, true, false, "線の終点"),
            new PdfAnnotationProperty(42, "StartArrow", "始点の形", typeof(PdfLineEnding), "PdfLineEnding", "", "None"
                , new[] { PdfAnnotationKind.Line, PdfAnnotationKind.Polygon }, true, false, "始点の形（多角形は閉じていないときだけ描く）"),
            new PdfAnnotationProperty(43, "EndArrow", "終点の形", typeof(PdfLineEnding), "PdfLineEnding", "", "None"
                , new[] { PdfAnnotationKind.Line, PdfAnnotationKind.Polygon }, true, false, "終点の形（多角形は閉じていないときだけ描く）"),
            new PdfAnnotationProperty(44, "LineColor", "線の色", typeof(PdfColor?), "Color", "", "#000000（リンク・テキストはなし）"
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Link }, true, false, "線の色（テキストは枠の色）"),
            new PdfAnnotationProperty(45, "LineWidth", "線の太さ", typeof(double), "Number", "pt", "1（リンクは 0）"
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Ink, PdfAnnotationKind.Link, PdfAnnotationKind.DateStamp }, true, false, "線の太さ（0 は線なし。テキストは枠・日付印は丸と仕切りの線）"),
            new PdfAnnotationProperty(46, "LineStyle", "線の種類", typeof(PdfLineStyle), "PdfLineStyle", "", "Solid"
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon, PdfAnnotationKind.Link }, true, false, "実線か破線"),
            new PdfAnnotationProperty(47, "FillColor", "塗りの色", typeof(PdfColor?), "Color", "", "なし"
                , new[] { PdfAnnotationKind.Text, PdfAnnotationKind.Line, PdfAnnotationKind.Rectangle, PdfAnnotationKind.Ellipse, PdfAnnotationKind.Polygon }, true, false, "塗りの色（直線は矢印の中・テキストは地）"),

            new PdfAnnotationProperty(50, "Points", "点", typeof(IReadOnlyList<PdfPoint>), "Points", "mm", ""
                , new[] { PdfAnnotationKind.Polygon }, true, false, "点の並び"),
            new PdfAnnotationProperty(51, "IsClosed", "閉じる", typeof(bool), "Bool", "", "true"
                , new[] { PdfAnnotationKind.Polygon }, true, false, "閉じた多角形か（false は折れ線）"),

            new PdfAnnotationProperty(55, "Strokes", "線", typeof(IReadOnlyList<IReadOnlyList<PdfPoint>>), "Strokes", "mm", ""
                , new[] { PdfAnnotationKind.Ink }, true, false, "線の並び（点の並びの並び）"),
            new PdfAnnotationProperty(56, "IsMarker", "マーカー", typeof(bool), "Bool", "", "false"
                , new[] { PdfAnnotationKind.Ink }, true, false, "下の文字が透けるように乗算で重ねる"),

            new PdfAnnotationProperty(60, "StandardName", "定型の名前", typeof(string), "Text", "", ""
                , new[] { PdfAnnotationKind.Stamp }, false, false, "ほかのアプリの定型のスタンプの名前（/Name）"),

            new PdfAnnotationProperty(80, "StampTop", "上段", typeof(string), "Text", "", "空"
                , new[] { PdfAnnotationKind.DateStamp }, true, false, "日付印の上段の文字"),
            new PdfAnnotationProperty(81, "StampDate", "日付", typeof(string), "Text", "", "空"
                , new[] { PdfAnnotationKind.DateStamp }, true, false, "日付印の中段の文字（日付の書式は使う側が決めて文字にする）"),
            new PdfAnnotationProperty(82, "StampBottom", "下段", typeof(string), "Text", "", "空"
                , new[] { PdfAnnotationKind.DateStamp }, true, false, "日付印の下段の文字"),

            new PdfAnnotationProperty(85, "MarkupType", "マーカーの種類", typeof(PdfTextMarkupType), "PdfTextMarkupType", "", "Highlight"
                , new[] { PdfAnnotationKind.TextMarkup }, true, false, "ハイライト・下線・取り消し線・波線"),
            new PdfAnnotationProperty(86, "Quads", "文字の位置", typeof(IReadOnlyList<PdfPoint>), "Points", "mm", ""
                , new[] { PdfAnnotationKind.TextMarkup }, true, false, "印を付ける文字の位置（四角形ごとに 4 つの点＝文字の向きで見た左上・右上・左下・右下）"),

            new PdfAnnotationProperty(70, "Uri", "URL", typeof(string), "Text", "", ""
                , new[] { PdfAnnotationKind.Link }, true, false, "行き先の URL（TargetPage とどちらか）"),
            new PdfAnnotationProperty(71, "TargetPage", "行き先のページ", typeof(PdfPage), "Page", "", ""
                , new[] { PdfAnnotationKind.Link }, true, false, "行き先のページ（Uri とどちらか）"),
        };

    }
}
