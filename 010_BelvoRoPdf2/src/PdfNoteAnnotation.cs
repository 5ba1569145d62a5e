/*
 * Wraps a sticky-note annotation whose icon kind, icon colour and initial open state are typed
 * properties. Each property reads and writes one named value through the base annotation helpers.
 */
using System;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 付箋の注釈（PdfNoteAnnotation）。
    /// アイコンを押すとポップアップの本文が開く付箋です。
    /// 作成は <see cref="PdfPage.CreateNoteAnnotation"/> から行います。
    /// </summary>
    public sealed class PdfNoteAnnotation : PdfAnnotation
    {
        internal PdfNoteAnnotation()
        {
        }

        /// <summary>アイコンの種類</summary>
        public PdfNoteIcon Icon
        {
            get { return GetEnum<PdfNoteIcon>("Icon"); }
            set { SetJson("Icon", AnnotJson.Enum(value)); }
        }

        /// <summary>アイコンの色</summary>
        public PdfColor? Color
        {
            get { return GetColor("Color"); }
            set { SetJson("Color", AnnotJson.Color(value)); }
        }

        /// <summary>最初からポップアップを開いておくか</summary>
        public bool IsOpen
        {
            // Controls only whether the popup starts open; the note's body text is not a property
            // of this class.
            get { return GetBool("IsOpen"); }
            set { SetJson("IsOpen", AnnotJson.Bool(value)); }
        }
    }
}
