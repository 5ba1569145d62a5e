/*
 * Handles stacking order, copying, removal and the properties every kind shares. Order, copy and
 * removal check ThrowIfUnusable and hand off to the owning collection, or for CopyTo to the target
 * page's collection. Shared properties read through the typed getters and write one JSON value
 * each through SetJson as an annot_set command.
 */
using System;
using System.Collections.Generic;
using BelvoRo.Pdf2.Core;

namespace BelvoRo.Pdf2
{
    public abstract partial class PdfAnnotation
    {
        // ------------------------------------------------------------
        // 重なりの順
        // ------------------------------------------------------------

        public int Index
        {
            // Position within the owning collection, from its IndexOf.
            get { ThrowIfUnusable(); return mOwner.IndexOf(this); }
        }

        public void BringToFront()
        {
            ThrowIfUnusable();
            // Asks Reorder for index int.MaxValue; placing it at the top is left to Reorder.
            mOwner.Reorder(this, int.MaxValue);
        }

        public void SendToBack()
        {
            // Index 0 is the bottom of the stack, and MoveToIndex does the usability check.
            MoveToIndex(0);
        }

        /// <summary>重なりの順を直す</summary>
        public void MoveToIndex(int index)
        {
            ThrowIfUnusable();
            mOwner.Reorder(this, index);
        }

        /// <summary>
        /// 中身を写して、別のページに足す。
        /// </summary>
        public PdfAnnotation CopyTo(PdfPage page)
        {
            ThrowIfUnusable();
            // A null target is reported as InvalidArgument instead of a NullReferenceException
            // from page.Annotations.
            if (page == null) { throw PdfException.Create(PdfErrorCode.InvalidArgument, "写し先のページが null です。"); }
            return page.Annotations.CopyFrom(this);
        }

        /// <summary>このアノテーションを消す</summary>
        public void Remove()
        {
            ThrowIfUnusable();
            mOwner.Remove(this);
        }

        /// <summary>直せる深さ</summary>
        public PdfEditLevel EditLevel
        {
            // A missing or unrecognised value reads as default(PdfEditLevel).
            get { return GetEnum<PdfEditLevel>("EditLevel"); }
        }

        // ------------------------------------------------------------
        // 共通の値
        // ------------------------------------------------------------

        public string Name
        {
            // A missing value reads as an empty string, never null.
            get { return GetText("Name"); }
            set { SetJson("Name", AnnotJson.Text(value)); }
        }

        public string Author
        {
            get { return GetText("Author"); }
            set { SetJson("Author", AnnotJson.Text(value)); }
        }

        public string Contents
        {
            get { return GetText("Contents"); }
            set { SetJson("Contents", AnnotJson.Text(value)); }
        }

        public DateTimeOffset? CreationDate
        {
            // Read-only here; only ModifiedDate below has a setter.
            get { return GetDate("CreationDate"); }
        }

        public DateTimeOffset? ModifiedDate
        {
            get { return GetDate("ModifiedDate"); }
            set { SetJson("ModifiedDate", AnnotJson.Date(value)); }
        }

        public double Opacity
        {
            get { return GetNumber("Opacity"); }
            set { SetJson("Opacity", AnnotJson.Number(value)); }
        }

        public bool Hidden
        {
            // A missing or non-bool value reads false, and the same holds for Printable, Locked
            // and ContentsLocked.
            get { return GetBool("Hidden"); }
            set { SetJson("Hidden", AnnotJson.Bool(value)); }
        }

        public bool Printable
        {
            get { return GetBool("Printable"); }
            set { SetJson("Printable", AnnotJson.Bool(value)); }
        }

        public bool Locked
        {
            get { return GetBool("Locked"); }
            set { SetJson("Locked", AnnotJson.Bool(value)); }
        }

        public bool ContentsLocked
        {
            get { return GetBool("ContentsLocked"); }
            set { SetJson("ContentsLocked", AnnotJson.Bool(value)); }
        }
    }
}
