/*
 * Represents a standard stamp or one made from an image. The two SetImage overloads each send an
 * annot_set_image change, carrying either a resolved file path or the image bytes as Base64.
 * StandardName is read-only.
 */
using System;
using System.IO;

namespace BelvoRo.Pdf2
{
    /// <summary>
    /// 定型スタンプの注釈（PdfStampAnnotation）。
    /// 標準のスタンプ、または画像を起こしたスタンプです。
    /// 作成は <see cref="PdfPage.CreateStampAnnotation"/> から行います。
    /// </summary>
    public sealed class PdfStampAnnotation : PdfAnnotation
    {
        /// <summary>画像ファイルからスタンプを起こす</summary>
        public void SetImage(string imageFileName)
        {
            // PdfSession.FullPath resolves the name to a full path and takes the message to report
            // when no name is given.
            Change("annot_set_image",
                new Core.JsonArgs().Add("image_path",
                    PdfSession.FullPath(imageFileName, "画像のファイルの名前がありません。")));
        }

        /// <summary>画像のバイト列からスタンプを起こす</summary>
        public void SetImage(byte[] imageData)
        {
            if (imageData == null)
            {
                throw PdfException.Create(
                    PdfErrorCode.InvalidArgument, "画像のバイト列が null です。");
            }

            // The bytes go as Base64 text under image_base64, so a 3-byte image becomes 4
            // characters. Null is rejected above so that Convert.ToBase64String does not throw its
            // own exception.
            Change("annot_set_image",
                new Core.JsonArgs().Add("image_base64", Convert.ToBase64String(imageData)));
        }

        internal PdfStampAnnotation()
        {
        }

        /// <summary>スタンプの名前</summary>
        public string StandardName
        {
            get { return GetText("StandardName"); }
        }
    }
}
