/*
 * Acts as a handle to a set of annotations grouped inside a PdfAnnotationCollection. The handle is
 * identified only by the owning collection and the id of its primary annotation. Every read goes
 * back to the owner through GroupMembers, so the handle keeps no member list of its own and always
 * reflects the collection's current state. Move, remove and ungroup are forwarded to the owner's
 * GroupCommand with the primary annotation and JSON arguments. CopyTo builds a new group on
 * another page from per-annotation copies.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using BelvoRo.Pdf2.Core;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 束ねた注釈の組。中の注釈は collection に残っており、組は代表（最初の 1 つ）の id で指すだけ。
    /// 代表が消えたり、ungroup されたりすると、組に触ったときに例外になる。
    /// </summary>
    public sealed class PdfAnnotationGroup : IEquatable<PdfAnnotationGroup>
    {
        private readonly PdfAnnotationCollection mOwner;
        private readonly long mPrimaryId;
        /// <summary>
        /// These two values are the handle's whole identity, and Equals and GetHashCode use exactly
        /// them.
        /// </summary>
        internal PdfAnnotationGroup(PdfAnnotationCollection owner, long primaryId)
        {
            mOwner = owner;
            mPrimaryId = primaryId;
        }

        /// <summary>組が載っているページ。</summary>
        public PdfPage Page => mOwner.Page;

        /// <summary>代表の注釈。</summary>
        public PdfAnnotation Primary
        {
            get
            {
                // This call is made only for its check, so a dissolved group throws Detached here
                // before the id lookup.
                MembersOrThrow();
                return mOwner.FindById(mPrimaryId);
            }
        }

        /// <summary>中の注釈。</summary>
        public IReadOnlyList<PdfAnnotation> Members => MembersOrThrow();

        /// <summary>入っている注釈の数。</summary>
        public int Count => Members.Count;

        /// <summary>部品が占める外接矩形。</summary>
        public PdfRect Bounds
        {
            get
            {
                var members = Members;
                // Members is never empty once MembersOrThrow has passed, so Min and Max never see
                // an empty sequence. Example: members at (10,20) sized 5×5 and at (30,10) sized
                // 10×20 give left 10, top 10, right 40 and bottom 30, so the result is at 10,10
                // with size 30×20.
                var left = members.Min(a => a.Bounds.X);
                var top = members.Min(a => a.Bounds.Y);
                var right = members.Max(a => a.Bounds.Right);
                var bottom = members.Max(a => a.Bounds.Bottom);
                return new PdfRect(left, top, right - left, bottom - top);
            }
        }

        /// <summary>部品の外接矩形の anchor_point を mm 単位の座標に動かし、中身もいっしょに動かす。</summary>
        public void MoveTo(double x, double y,
            PdfAnchor pageAnchor = PdfAnchor.TopLeft, PdfAnchor selfAnchor = PdfAnchor.TopLeft)
        {
            // The coordinates go through AnnotJson.Number as raw JSON numbers, while the anchors
            // are sent as their enum names.
            mOwner.GroupCommand("annot_group_move", Primary,
                new JsonArgs().AddRaw("x", AnnotJson.Number(x)).AddRaw("y", AnnotJson.Number(y))
                    .Add("page_anchor", pageAnchor.ToString()).Add("self_anchor", selfAnchor.ToString()));
        }

        /// <summary>部品を消す。</summary>
        public void Remove()
        {
            mOwner.GroupCommand("annot_group_remove", Primary, new JsonArgs());
        }

        /// <summary>部品を解く（中身は残る）。</summary>
        public void Ungroup()
        {
            mOwner.GroupCommand("annot_ungroup", Primary, new JsonArgs());
        }

        /// <summary>
        /// 部品まるごと別のページに写す（元のは残る）。代表を先に写し、写したものは
        /// 写し先で新しい組になる。
        /// </summary>
        public PdfAnnotationGroup CopyTo(PdfPage page)
        {
            if (page == null)
                throw PdfException.Create(PdfErrorCode.InvalidArgument, "写し先のページが null です。");
            // Members is read before anything is copied, so a dissolved group throws before the
            // target page is touched.
            var members = Members;
            var primary = Primary;
            // The primary's copy goes first in the list, ahead of the other members in their
            // current order.
            var copies = new List<PdfAnnotation> { primary.CopyTo(page) };
            try
            {
                // The primary also appears in Members, so it is skipped by reference to avoid
                // copying it twice.
                foreach (var member in members)
                    if (!ReferenceEquals(member, primary))
                        copies.Add(member.CopyTo(page));
                // A failure while copying or grouping lands in the catch below. It removes each
                // copy that is not yet detached, ignores any PdfException from those removals, and
                // rethrows the original exception.
                return page.Annotations.Group(copies);
            }
            catch
            {
                // 写し損ねたら、写し先に置いた分を全部消して戻す。
                foreach (var copied in copies)
                    try { if (!copied.IsDetached) copied.Remove(); }
                    catch (PdfException) { /* 写し先の失敗を、消し損ねの失敗で覆わない */ }
                throw;
            }
        }

        /// <summary>
        /// This reads GroupMembers directly instead of going through MembersOrThrow, so it does not
        /// throw on a dissolved group and shows 0 instead.
        /// </summary>
        public override string ToString() =>
            "グループ（" + mOwner.GroupMembers(mPrimaryId).Count + " 個）";

        public bool Equals(PdfAnnotationGroup other) =>
            other != null && ReferenceEquals(other.mOwner, mOwner) && other.mPrimaryId == mPrimaryId;
        public override bool Equals(object obj) => Equals(obj as PdfAnnotationGroup);
        public override int GetHashCode() => mPrimaryId.GetHashCode() ^ mOwner.GetHashCode();

        // 解かれたグループを後から触っても黙って何もしないより、そう言って止めた方がいい。
        private IReadOnlyList<PdfAnnotation> MembersOrThrow()
        {
            var members = mOwner.GroupMembers(mPrimaryId);
            // An empty member list is taken as the sign that the group no longer exists.
            if (members.Count == 0)
                throw PdfException.Create(PdfErrorCode.Detached, "（このグループは解かれたか、最初の 1 つが消されました）",
                    Page.Document.FileName);
            return members;
        }
    }
}
