/*
 * Creates a directory with a unique name under the given folder, or under the temp folder when
 * none is given. Dispose deletes it through Folder.Delete and ignores any error.
 */
using System;

namespace Library.IO
{
    /// <summary>
    /// 一意な名前の作業フォルダーを作成し、Dispose で中身ごと削除します。
    /// </summary>
    public class SafeWorkFolder : IDisposable
    {
        /// <summary>作業フォルダーのパス</summary>
        public string Path { get; }

        /// <param name="folder">作業フォルダーを作るフォルダー（空の場合は一時フォルダー）</param>
        /// <param name="name">作業フォルダー名の先頭に付ける名前</param>
        public SafeWorkFolder(string folder, string name)
        {
            if (string.IsNullOrEmpty(folder))
            {
                folder = System.IO.Path.GetTempPath();
            }
            // Format "N" gives the GUID as 32 hex digits with no separator, added directly after
            // name.
            Path = System.IO.Path.Combine(folder, name + Guid.NewGuid().ToString("N"));
            System.IO.Directory.CreateDirectory(Path);
        }

        public void Dispose()
        {
            try
            {
                // Exceptions are swallowed, so Dispose never throws even if the delete fails.
                Folder.Delete(Path);
            }
            catch
            {
            }
        }
    }
}
