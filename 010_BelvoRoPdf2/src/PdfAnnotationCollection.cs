/*
 * Keeps the annotations of one page in step with a document core that is driven by named commands
 * sent through the page's document. Each public Add method builds a list of name and JSON value
 * pairs and passes it to Add, which sends "annot_add" and appends the annotation from the reply to
 * the local list and id map. Commands that can reshape the whole page (group, clear, reorder,
 * group commands) return the full "annotations" array, and ApplyList rebuilds local state from it,
 * reusing objects by id. The stale flag makes reads fetch "annot_list" first, and where both locks
 * are held the command lock is taken before the list lock.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using BelvoRo.Pdf2.Core;

namespace BelvoRo.Pdf2;

public sealed class PdfAnnotationCollection : IReadOnlyList<PdfAnnotation>
{
    private readonly PdfPage mPage;
    /// <summary>
    /// Serializes every command sent to the core for this page, so that a reply and the local
    /// update made from it happen as one step.
    /// </summary>
    private readonly object mOpLock = new();
    /// <summary>
    /// Guards mList and mById for short reads and writes; it is held only around in-memory work.
    /// </summary>
    private readonly object mSync = new();
    /// <summary>
    /// Page order as last reported by the core; ApplyList replaces the whole list rather than
    /// editing it in place, so GetEnumerator snapshots stay unaffected.
    /// </summary>
    private List<PdfAnnotation> mList = new();
    /// <summary>
    /// Lets ApplyList and FindById reuse the same annotation object for an id across refreshes, so
    /// references held by callers stay attached.
    /// </summary>
    private readonly Dictionary<long, PdfAnnotation> mById = new();
    /// <summary>
    /// Starts true so the first read loads the page from the core; volatile so EnsureFresh's
    /// unlocked check sees writes from other threads.
    /// </summary>
    private volatile bool mStale = true;

    internal PdfAnnotationCollection(PdfPage page)
    {
        mPage = page;
    }

    public PdfPage Page
    {
        get
        {
            return mPage;
        }
    }

    public int Count
    {
        get
        {
            // Refresh before taking mSync, because EnsureFresh may call the core under mOpLock.
            EnsureFresh();
            lock (mSync)
            {
                return mList.Count;
            }
        }
    }

    public PdfAnnotation this[int index]
    {
        get
        {
            EnsureFresh();
            lock (mSync)
            {
                // Checked under the lock against the current list, so the count in the message
                // matches the list the index was tested on.
                if (index < 0 || index >= mList.Count)
                {
                    throw PdfException.Create(PdfErrorCode.IndexOutOfRange, string.Format("（アノテーションは {0} 個）指定された値 [{1}]", mList.Count, index), mPage.Document.FileName);
                }
                return mList[index];
            }
        }
    }

    public PdfTextAnnotation AddText(double x, double y, string text, PdfTextStyle style = null)
    {
        // The rectangle gets zero width and height here, so only the position reaches the core.
        return AddTextCore(Rect(x, y, 0, 0), text, style, System.Array.Empty<KeyValuePair<string, string>>());
    }

    public PdfTextAnnotation AddText(double x, double y, double width, double height, string text, PdfTextStyle style = null)
    {
        // Written as !(width > 0) rather than width <= 0 so that NaN is rejected as well.
        if (!(width > 0) || !(height > 0))
        {
            throw PdfException.Create(PdfErrorCode.InvalidArgument, string.Format("幅と高さは 0 より大きくしてください（位置だけで足すときは AddText(x, y, text)）。指定された値 [{0} × {1}]", width, height));
        }
        return AddTextCore(Rect(x, y, width, height), text, style, System.Array.Empty<KeyValuePair<string, string>>());
    }

    public PdfTextAnnotation AddCallout(double x, double y, double width, double height, string text, PdfPoint target, PdfTextStyle style = null)
    {
        if (!(width > 0) || !(height > 0))
        {
            throw PdfException.Create(PdfErrorCode.InvalidArgument, string.Format("幅と高さは 0 より大きくしてください（位置だけで足すときは AddCallout(x, y, text, target)）。指定された値 [{0} × {1}]", width, height));
        }
        // The single target point is sent as a one-element points array under "CalloutPoints",
        // next to the text and any style pairs.
        return AddTextCore(Rect(x, y, width, height), text, style, new KeyValuePair<string, string>("CalloutPoints", AnnotJson.Points(new PdfPoint[] { target })));
    }

    public PdfTextAnnotation AddCallout(double x, double y, string text, PdfPoint target, PdfTextStyle style = null)
    {
        return AddTextCore(Rect(x, y, 0, 0), text, style, new KeyValuePair<string, string>("CalloutPoints", AnnotJson.Points(new PdfPoint[] { target })));
    }

    /// <summary>
    /// Each rectangle becomes four points in the order (X,Y), (Right,Y), (X,Bottom),
    /// (Right,Bottom); two rectangles give eight points, which the point overload sends as "Quads".
    /// </summary>
    public PdfTextMarkupAnnotation AddTextMarkup(PdfTextMarkupType type, IEnumerable<PdfRect> rects, PdfColor? color = default(PdfColor?))
    {
        if (rects == null)
        {
            throw PdfException.Create(PdfErrorCode.InvalidArgument, "文字の位置（矩形の並び）が null です。");
        }
        List<PdfPoint> list = new();
        foreach (PdfRect item in rects)
        {
            list.Add(new PdfPoint(item.X, item.Y));
            list.Add(new PdfPoint(item.Right, item.Y));
            list.Add(new PdfPoint(item.X, item.Bottom));
            list.Add(new PdfPoint(item.Right, item.Bottom));
        }
        return AddTextMarkup(type, list, color);
    }

    public PdfTextMarkupAnnotation AddTextMarkup(PdfTextMarkupType type, IEnumerable<PdfPoint> quadPoints, PdfColor? color = default(PdfColor?))
    {
        // MarkupType and Quads are always sent; Color is added only when given, so the core
        // applies its own default otherwise.
        List<KeyValuePair<string, string>> list = new() { Pair("MarkupType", AnnotJson.Enum(type)), Pair("Quads", AnnotJson.Points(quadPoints)) };
        if (color.HasValue)
        {
            list.Add(Pair("Color", AnnotJson.Color(color)));
        }
        return (PdfTextMarkupAnnotation)Add(PdfAnnotationKind.TextMarkup, null, list);
    }

    public PdfDateStampAnnotation AddDateStamp(double x, double y, double diameter, PdfDateStampContent content, PdfDateStampStyle style = null)
    {
        if (content == null)
        {
            throw PdfException.Create(PdfErrorCode.InvalidArgument, "日付印の中身が null です。");
        }
        if (!(diameter > 0))
        {
            throw PdfException.Create(PdfErrorCode.InvalidArgument, string.Format("日付印の直径は 0 より大きくしてください。指定された値 [{0}]", diameter));
        }
        // The content pairs come first and the style pairs after them, both in one "values"
        // object.
        List<KeyValuePair<string, string>> list = new(content.Values());
        if (style != null)
        {
            list.AddRange(style.Values());
        }
        // The diameter is used for both width and height, so the stamp's rectangle is a square at
        // (x, y).
        return (PdfDateStampAnnotation)Add(PdfAnnotationKind.DateStamp, Rect(x, y, diameter, diameter), list);
    }

    public PdfNoteAnnotation AddNote(double x, double y, string contents)
    {
        // Only the position is sent for a note; its size comes from the core.
        return (PdfNoteAnnotation)Add(PdfAnnotationKind.Note, Rect(x, y, 0, 0), new KeyValuePair<string, string>[] { Pair("Contents", AnnotJson.Text(contents)) });
    }

    public PdfLineAnnotation AddLine(double x1, double y1, double x2, double y2, PdfShapeStyle style = null)
    {
        List<KeyValuePair<string, string>> values = new() { Pair("Start", AnnotJson.Point(new PdfPoint(x1, y1))), Pair("End", AnnotJson.Point(new PdfPoint(x2, y2))) };
        // The style is asked for the pairs that suit the line kind, since one PdfShapeStyle serves
        // several shapes.
        return (PdfLineAnnotation)Add(PdfAnnotationKind.Line, null, With(values, style, PdfAnnotationKind.Line));
    }

    public PdfRectangleAnnotation AddRectangle(double x, double y, double width, double height, PdfShapeStyle style = null)
    {
        return (PdfRectangleAnnotation)Add(PdfAnnotationKind.Rectangle, Rect(x, y, width, height), With(new List<KeyValuePair<string, string>>(), style, PdfAnnotationKind.Rectangle));
    }

    public PdfEllipseAnnotation AddEllipse(double x, double y, double width, double height, PdfShapeStyle style = null)
    {
        return (PdfEllipseAnnotation)Add(PdfAnnotationKind.Ellipse, Rect(x, y, width, height), With(new List<KeyValuePair<string, string>>(), style, PdfAnnotationKind.Ellipse));
    }

    public PdfPolygonAnnotation AddPolygon(IEnumerable<PdfPoint> points, bool isClosed = true, PdfShapeStyle style = null)
    {
        List<KeyValuePair<string, string>> values = new() { Pair("Points", AnnotJson.Points(points)), Pair("IsClosed", AnnotJson.Bool(isClosed)) };
        return (PdfPolygonAnnotation)Add(PdfAnnotationKind.Polygon, null, With(values, style, PdfAnnotationKind.Polygon));
    }

    public PdfInkAnnotation AddInk(IEnumerable<IEnumerable<PdfPoint>> strokes, PdfShapeStyle style = null)
    {
        // Each inner sequence is one stroke; AnnotJson.Strokes turns them into one nested JSON
        // value.
        List<KeyValuePair<string, string>> values = new() { Pair("Strokes", AnnotJson.Strokes(strokes)) };
        return (PdfInkAnnotation)Add(PdfAnnotationKind.Ink, null, With(values, style, PdfAnnotationKind.Ink));
    }

    public PdfInkAnnotation AddMarker(IEnumerable<PdfPoint> points, double lineWidth, PdfColor color)
    {
        if (points == null)
        {
            throw PdfException.Create(PdfErrorCode.InvalidArgument, "点の並びが null です。");
        }
        // Unlike AddInk, no style object is used: width and colour are sent directly, and
        // "IsMarker" is set to true in every call.
        List<KeyValuePair<string, string>> values = new()
        {
            Pair("Strokes", AnnotJson.Strokes(new IEnumerable<PdfPoint>[] { points })),
            Pair("IsMarker", "true"),
            Pair("LineWidth", AnnotJson.Number(lineWidth)),
            Pair("LineColor", AnnotJson.Color(color))
        };
        return (PdfInkAnnotation)Add(PdfAnnotationKind.Ink, null, values);
    }

    public PdfStampAnnotation AddImage(double x, double y, double width, double height, string imageFileName)
    {
        // The path is made absolute before sending, and the extra JsonArgs carries it outside the
        // "values" object.
        return (PdfStampAnnotation)Add(PdfAnnotationKind.Stamp, Rect(x, y, width, height), null, new JsonArgs().Add("image_path", PdfSession.FullPath(imageFileName, "画像のファイルの名前がありません。")));
    }

    public PdfStampAnnotation AddImage(double x, double y, double width, double height, byte[] imageData)
    {
        if (imageData == null)
        {
            throw PdfException.Create(PdfErrorCode.InvalidArgument, "画像のバイト列が null です。");
        }
        // The bytes travel inline as base64 in the command, so the whole image becomes part of the
        // request.
        return (PdfStampAnnotation)Add(PdfAnnotationKind.Stamp, Rect(x, y, width, height), null, new JsonArgs().Add("image_base64", Convert.ToBase64String(imageData)));
    }

    public PdfLinkAnnotation AddLink(double x, double y, double width, double height, string uri)
    {
        return (PdfLinkAnnotation)Add(PdfAnnotationKind.Link, Rect(x, y, width, height), new KeyValuePair<string, string>[] { Pair("Uri", AnnotJson.Text(uri)) });
    }

    public PdfLinkAnnotation AddLink(double x, double y, double width, double height, PdfPage targetPage)
    {
        // A link target must belong to the same PdfDocument object, because only the page id is
        // sent and the core resolves it within this document.
        if (targetPage == null || targetPage.Document != mPage.Document)
        {
            throw PdfException.Create(PdfErrorCode.InvalidArgument, "行き先のページは、同じ文書のページにしてください。");
        }
        targetPage.ThrowIfUnusable();
        return (PdfLinkAnnotation)Add(PdfAnnotationKind.Link, Rect(x, y, width, height), new KeyValuePair<string, string>[] { Pair("TargetPage", targetPage.Id.ToString(CultureInfo.InvariantCulture)) });
    }

    public PdfAnnotationGroup Group(params PdfAnnotation[] annotations)
    {
        return Group((IEnumerable<PdfAnnotation>)annotations);
    }

    public PdfAnnotationGroup Group(IEnumerable<PdfAnnotation> annotations)
    {
        if (annotations == null)
        {
            throw PdfException.Create(PdfErrorCode.InvalidArgument, "アノテーションの並びが null です。");
        }
        // Materialized once so the sequence is not enumerated twice and the same items are checked
        // and sent.
        List<PdfAnnotation> list = annotations.ToList();
        foreach (PdfAnnotation item in list)
        {
            if (item == null)
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument, "アノテーションが null です。");
            }
            if (item.Owner != this)
            {
                throw PdfException.Create(PdfErrorCode.InvalidArgument, "グループにできるのは、同じページのアノテーションだけです。");
            }
            item.ThrowIfUnusable();
        }
        // The count is checked after each item has been validated, so a single null or foreign
        // item is reported as such rather than as "fewer than two".
        if (list.Count < 2)
        {
            throw PdfException.Create(PdfErrorCode.InvalidArgument, "グループにするアノテーションを 2 つ以上指定してください。");
        }
        mPage.ThrowIfUnusable();
        lock (mOpLock)
        {
            // The ids are joined into a raw JSON array, for example ids 7 and 9 give "[7,9]".
            string arrayJson = "[" + string.Join(",", list.Select((PdfAnnotation a) => a.Id.ToString(CultureInfo.InvariantCulture))) + "]";
            Dictionary<string, object> reply = mPage.Document.CallDoc("annot_group", new JsonArgs().Add("page", mPage.Id).AddRaw("annots", arrayJson));
            // Grouping can change other annotations, so the local list is rebuilt from the full
            // list in the reply.
            ApplyList(Json.List(reply, "annotations"));
            mPage.Document.SetModified(Json.Bool(reply, "modified"));
        }
        // The first annotation passed is the group's primary; GroupMembers later finds members by
        // matching this id.
        return new PdfAnnotationGroup(this, list[0].Id);
    }

    public void Remove(PdfAnnotation annotation)
    {
        if (annotation == null)
        {
            throw PdfException.Create(PdfErrorCode.InvalidArgument, "アノテーションが null です。");
        }
        if (annotation.Owner != this)
        {
            throw PdfException.Create(PdfErrorCode.InvalidArgument, "ほかのページのアノテーションです。");
        }
        annotation.ThrowIfUnusable();
        lock (mOpLock)
        {
            // Checked again inside the lock because another thread may have removed or detached
            // the annotation after the first check.
            annotation.ThrowIfUnusable();
            // Read before the call, since removal may change or clear the group data.
            bool wasGrouped = annotation.GroupIdRaw.HasValue;
            Dictionary<string, object> reply = CallAnnot("annot_remove", annotation, new JsonArgs());
            lock (mSync)
            {
                // Only the removed entry is dropped locally, without waiting for a full list from
                // the core.
                mList.Remove(annotation);
                mById.Remove(annotation.Id);
            }
            annotation.Detach();
            if (wasGrouped)
            {
                // Removing a group member can change the remaining members on the core's side, so
                // the next read fetches the whole list again.
                mStale = true;
            }
            mPage.Document.SetModified(Json.Bool(reply, "modified"));
        }
    }

    public void RemoveAt(int index)
    {
        // The indexer refreshes and range-checks first, so a bad index fails before any command is
        // sent.
        Remove(this[index]);
    }

    public void Clear()
    {
        mPage.ThrowIfUnusable();
        lock (mOpLock)
        {
            // The reply's list is applied rather than just emptying the local list, so any
            // annotations the core still reports are kept and every other one is detached.
            Dictionary<string, object> reply = mPage.Document.CallDoc("annot_clear", new JsonArgs().Add("page", mPage.Id));
            ApplyList(Json.List(reply, "annotations"));
            mPage.Document.SetModified(Json.Bool(reply, "modified"));
        }
    }

    public IEnumerator<PdfAnnotation> GetEnumerator()
    {
        EnsureFresh();
        List<PdfAnnotation> copy;
        lock (mSync)
        {
            // Enumeration runs over a copy made under the lock, so later changes never invalidate
            // it.
            copy = new List<PdfAnnotation>(mList);
        }
        return copy.GetEnumerator();
    }

    IEnumerator IEnumerable.GetEnumerator()
    {
        return GetEnumerator();
    }

    public override string ToString()
    {
        return string.Format("{0} ページ目のアノテーション（{1} 個）", mPage.Number, Count);
    }

    private static PdfRect? Rect(double x, double y, double w, double h)
    {
        // Returns a nullable rectangle so calls match Add's rect parameter, where null means that
        // no "rect" is sent.
        return new PdfRect(x, y, w, h);
    }

    private static KeyValuePair<string, string> Pair(string name, string json)
    {
        return new KeyValuePair<string, string>(name, json);
    }

    private PdfTextAnnotation AddTextCore(PdfRect? rect, string text, PdfTextStyle style, params KeyValuePair<string, string>[] extra)
    {
        if (text == null)
        {
            throw PdfException.Create(PdfErrorCode.InvalidArgument, "テキストの文字が null です。");
        }
        // Text goes first, then the style pairs, then any extra pairs, all in one "values" object.
        List<KeyValuePair<string, string>> list = new() { Pair("Text", AnnotJson.Text(text)) };
        if (style != null)
        {
            list.AddRange(style.Values());
        }
        list.AddRange(extra);
        return (PdfTextAnnotation)Add(PdfAnnotationKind.Text, rect, list);
    }

    private static IEnumerable<KeyValuePair<string, string>> With(List<KeyValuePair<string, string>> values, PdfShapeStyle style, PdfAnnotationKind kind)
    {
        if (style != null)
        {
            // Mutates and returns the same list that the caller passed in.
            values.AddRange(style.ValuesFor(kind));
        }
        return values;
    }

    private PdfAnnotation Add(PdfAnnotationKind kind, PdfRect? rect, IEnumerable<KeyValuePair<string, string>> values, JsonArgs extra = null)
    {
        mPage.ThrowIfUnusable();
        // A caller-provided JsonArgs is reused and gets "page" and "kind" added to it.
        JsonArgs jsonArgs = extra ?? new JsonArgs();
        jsonArgs.Add("page", mPage.Id).Add("kind", kind.ToString());
        if (rect.HasValue)
        {
            PdfRect value = rect.Value;
            // The rectangle is sent as a raw array [x,y,width,height]; for x=10, y=20, width=30,
            // height=40 that is "[10,20,30,40]" as AnnotJson.Number formats them.
            jsonArgs.AddRaw("rect", "[" + AnnotJson.Number(value.X) + "," + AnnotJson.Number(value.Y) + "," + AnnotJson.Number(value.Width) + "," + AnnotJson.Number(value.Height) + "]");
        }
        if (values != null)
        {
            jsonArgs.AddRaw("values", AnnotJson.Object(values));
        }
        lock (mOpLock)
        {
            // The local list is brought up to date before appending, so the new annotation is not
            // added to a stale list that a later refresh would replace.
            EnsureFresh();
            Dictionary<string, object> r = mPage.Document.CallDoc("annot_add", jsonArgs);
            return Appended(r);
        }
    }

    private PdfAnnotation Appended(Dictionary<string, object> r)
    {
        // Also used by CopyFrom, whose import and copy replies carry the same "annotation",
        // "modified" and warning fields.
        Dictionary<string, object> json = Json.Dict(r, "annotation");
        PdfAnnotation pdfAnnotation = Make(json);
        lock (mSync)
        {
            mList.Add(pdfAnnotation);
            mById[pdfAnnotation.Id] = pdfAnnotation;
        }
        mPage.Document.SetModified(Json.Bool(r, "modified"));
        mPage.Document.AddWarnings(PdfWarning.FromReply(r));
        return pdfAnnotation;
    }

    private PdfAnnotation Make(Dictionary<string, object> json)
    {
        long id = Json.Long(json, "id");
        // The return value of TryParse is not checked; on an unknown kind string, kind keeps its
        // default value.
        Enum.TryParse<PdfAnnotationKind>(Json.String(json, "kind"), out var kind);
        PdfAnnotation pdfAnnotation = PdfAnnotation.New(kind);
        // Attach binds the new object to this collection before Load fills its properties from the
        // JSON.
        pdfAnnotation.Attach(this, id, kind);
        pdfAnnotation.Load(json);
        return pdfAnnotation;
    }

    private void ApplyList(List<object> items)
    {
        List<PdfAnnotation> list = new(items.Count);
        HashSet<long> ids = new();
        lock (mSync)
        {
            foreach (object item in items)
            {
                // Entries that are not JSON objects are skipped without an error.
                if (!(item is Dictionary<string, object> json))
                {
                    continue;
                }
                long id = Json.Long(json, "id");
                if (mById.TryGetValue(id, out var value))
                {
                    // When the kind of a known id has changed, the old object cannot represent it,
                    // so it is detached and a new object of the right type replaces it under the
                    // same id.
                    if (!(value.Kind.ToString() == Json.String(json, "kind")))
                    {
                        value.Detach();
                        value = Make(json);
                        mById[id] = value;
                    }
                    else
                    {
                        value.Load(json);
                    }
                }
                else
                {
                    value = Make(json);
                    mById[id] = value;
                }
                list.Add(value);
                ids.Add(id);
            }
            // Any annotation in the old list whose id is missing from the reply is detached and
            // removed from the id map.
            foreach (PdfAnnotation mListItem in mList)
            {
                if (!ids.Contains(mListItem.Id))
                {
                    mListItem.Detach();
                    mById.Remove(mListItem.Id);
                }
            }
            mList = list;
            // Cleared here under mSync, so a reader passing EnsureFresh's fast path sees a
            // complete list.
            mStale = false;
        }
    }

    /// <summary>
    /// Sets the flag only; the next read does the reload.
    /// </summary>
    internal void Invalidate()
    {
        mStale = true;
    }

    internal void EnsureFresh()
    {
        mPage.ThrowIfUnusable();
        // The unlocked check is the fast path; the second check under mOpLock stops two threads
        // that both saw true from both fetching the list.
        if (!mStale)
        {
            return;
        }
        lock (mOpLock)
        {
            if (!mStale)
            {
                return;
            }
            Dictionary<string, object> reply = mPage.Document.CallDoc("annot_list", new JsonArgs().Add("page", mPage.Id));
            ApplyList(Json.List(reply, "annotations"));
        }
    }

    internal int IndexOf(PdfAnnotation a)
    {
        EnsureFresh();
        lock (mSync)
        {
            return mList.IndexOf(a);
        }
    }

    internal PdfAnnotation FindById(long id)
    {
        EnsureFresh();
        lock (mSync)
        {
            return mById.TryGetValue(id, out var value) ? value : null;
        }
    }

    internal IReadOnlyList<PdfAnnotation> GroupMembers(long primaryId)
    {
        EnsureFresh();
        lock (mSync)
        {
            // Copied to an array under the lock so callers get a stable result.
            return mList.Where((PdfAnnotation a) => a.GroupIdRaw == primaryId).ToArray();
        }
    }

    internal void GroupCommand(string command, PdfAnnotation primary, JsonArgs args)
    {
        lock (mOpLock)
        {
            primary.ThrowIfUnusable();
            // Group commands can affect several annotations, so the reply's full list is applied
            // rather than a single annotation.
            Dictionary<string, object> reply = CallAnnot(command, primary, args);
            ApplyList(Json.List(reply, "annotations"));
            mPage.Document.SetModified(Json.Bool(reply, "modified"));
        }
    }

    internal Dictionary<string, object> CallAnnot(string command, PdfAnnotation a, JsonArgs args)
    {
        // Adds "page" and "annot" to the caller's args and passes them through; the locking is
        // left to the caller.
        return mPage.Document.CallDoc(command, args.Add("page", mPage.Id).Add("annot", a.Id));
    }

    internal void ChangeAnnot(string command, PdfAnnotation a, JsonArgs args)
    {
        lock (mOpLock)
        {
            a.ThrowIfUnusable();
            Dictionary<string, object> reply = CallAnnot(command, a, args);
            Dictionary<string, object> annotationJson = Json.Dict(reply, "annotation");
            // Some replies carry no "annotation"; the local object is reloaded only when one is
            // present.
            if (annotationJson != null)
            {
                a.Load(annotationJson);
            }
            mPage.Document.SetModified(Json.Bool(reply, "modified"));
            mPage.Document.AddWarnings(PdfWarning.FromReply(reply));
        }
    }

    internal void Reorder(PdfAnnotation a, int index)
    {
        lock (mOpLock)
        {
            a.ThrowIfUnusable();
            int count;
            lock (mSync)
            {
                count = mList.Count;
            }
            // int.MaxValue means "last": with 5 annotations the target becomes 4, and with none it
            // becomes 0.
            if (index == int.MaxValue)
            {
                index = Math.Max(0, count - 1);
            }
            // Only negative values are rejected here; an index past the end is passed on to the
            // core.
            if (index < 0)
            {
                throw PdfException.Create(PdfErrorCode.IndexOutOfRange, string.Format("（アノテーションは {0} 個）指定された値 [{1}]", count, index), mPage.Document.FileName);
            }
            Dictionary<string, object> reply = CallAnnot("annot_reorder", a, new JsonArgs().Add("to", index));
            ApplyList(Json.List(reply, "annotations"));
            mPage.Document.SetModified(Json.Bool(reply, "modified"));
        }
    }

    internal PdfAnnotation CopyFrom(PdfAnnotation source)
    {
        mPage.ThrowIfUnusable();
        PdfDocument sourceDocument = source.Page.Document;
        PdfDocument document = mPage.Document;
        lock (mOpLock)
        {
            EnsureFresh();
            Dictionary<string, object> reply;
            // When the source document is this one or shares its core, the core copies directly,
            // and "source" names the other document only when they differ.
            if (sourceDocument == document || document.SharesCoreWith(sourceDocument))
            {
                JsonArgs jsonArgs = new JsonArgs().Add("page", mPage.Id).Add("source_page", source.Page.Id).Add("annot", source.Id);
                if (sourceDocument != document)
                {
                    jsonArgs.Add("source", sourceDocument.DocId);
                }
                reply = document.CallDoc("annot_copy", jsonArgs);
            }
            else
            {
                // Otherwise the annotation goes through a uniquely named PDF file, in the
                // document's temp folder or the system one.
                string tempFile = Path.Combine(document.TempFolder ?? Path.GetTempPath(), "pdf2_annot_" + Guid.NewGuid().ToString("N") + ".pdf");
                try
                {
                    sourceDocument.CallDoc("annot_export", new JsonArgs().Add("page", source.Page.Id).Add("annot", source.Id).Add("path", tempFile));
                }
                catch
                {
                    // If the export fails, the temp file is deleted on a best-effort basis, and
                    // the original exception is rethrown.
                    try
                    {
                        File.Delete(tempFile);
                    }
                    catch (IOException)
                    {
                    }
                    catch (UnauthorizedAccessException)
                    {
                    }
                    throw;
                }
                // "temp" is set to true on the import, so the temp file is not deleted here on
                // success.
                reply = document.CallDoc("annot_import_file", new JsonArgs().Add("page", mPage.Id).Add("path", tempFile).Add("temp", true));
            }
            // When copying within this same collection, EnsureFresh runs once more before Appended
            // adds the copy to the list.
            if (source.Owner == this)
            {
                source.Owner.EnsureFresh();
            }
            return Appended(reply);
        }
    }
}
