/*
 * Holds a qpdf handle for one PDF file through the inherited qpdf_* calls. The constructor
 * initializes the handle, silences error output and reads the file. On failure it fetches the
 * error, frees the handle and throws. PageCount queries the open document, and Dispose frees the
 * handle.
 */
using System;

namespace Library.IO
{
    /// <summary>
    /// qpdf で PDF ファイルを読み込み、情報を取得します。
    /// </summary>
    public class Qpdf : QpdfBase, IDisposable
    {
        /// <summary>qpdf_read などのエラーを表す戻り値（QPDF_ERRORS）</summary>
        private const int QPDF_ERRORS = 2;

        private IntPtr mQpdf;

        public Qpdf(string fileName, string password = "")
        {
            mQpdf = qpdf_init();
            qpdf_silence_errors(mQpdf);
            // Only the QPDF_ERRORS bit is tested, so a result that carries only warnings still
            // counts as success.
            if ((qpdf_read(mQpdf, fileName, password) & QPDF_ERRORS) != 0)
            {
                // The error is fetched while the handle is still valid. Its result is not used.
                qpdf_get_error(mQpdf);
                qpdf_cleanup(ref mQpdf);
                throw new Exception("PDF ファイルの読み込みに失敗しました。 " + fileName);
            }
        }

        /// <summary>ページ数</summary>
        public int PageCount
        {
            get
            {
                // A negative count means qpdf could not determine the pages.
                int count = qpdf_get_num_pages(mQpdf);
                if (count < 0)
                {
                    throw new Exception("PDF ファイルのページ数の取得に失敗しました。");
                }
                return count;
            }
        }

        public void Dispose()
        {
            // qpdf_cleanup takes the handle by ref and clears it, so this check makes a second
            // Dispose do nothing.
            if (mQpdf != IntPtr.Zero)
            {
                qpdf_cleanup(ref mQpdf);
            }
        }
    }
}
