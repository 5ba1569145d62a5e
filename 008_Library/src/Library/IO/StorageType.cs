using System.Management;

namespace Library.IO
{
    /// <summary>
    /// 使用するドライブの種類を指定
    /// </summary>
    public enum StorageType
    {
        /// <summary>
        /// ドライブ
        /// </summary>
        Drive,

        /// <summary>
        /// 共有フォルダー
        /// </summary>
        ShareFolder,
    }
}
