using System;

namespace Library.IO
{
    /// <summary>
    /// Values are bit flags meant to be combined with |. TopFolderOnly is zero, so
    /// HasFlag(TopFolderOnly) is always true; test for top-folder-only by checking that AllFolders
    /// is absent. For example, AllFolders | TargetFile gives 0x00003.
    /// </summary>
    [Flags]
    public enum SearchOption
    {
        /// <summary>
        ///     カレントフォルダーの直下の、拡張子でフィルターしたフォルダー・ファイルを検索します。
        /// </summary>
        TopFolderOnly = 0x00000,

        /// <summary>
        ///     カレントフォルダーとサブフォルダー以下のすべての拡張子でフィルターしたフォルダー・ファイルを検索します。
        /// </summary>
        AllFolders = 0x00001,

        /// <summary>
        ///     フォルダーは対象外とし、ファイルを対象に検索します。<br/>
        ///     <br/>
        ///     指定フラグ：<br/>
        ///     TopFolderOnly = 0x00000<br/>
        ///     すべてのファイルをカレントのみ検索します。<br/>
        ///     <br/>
        ///     指定フラグ：<br/>
        ///     AllFolders = 0x00001<br/>
        ///     また、カレントとサブフォルダー以下を検索します。
        /// </summary>
        TargetFile = 0x00002,                 // 検索対象：ファイル

        /// <summary>
        ///     ファイルは対象外とし、フォルダーを対象に検索します。<br/>
        ///     <br/>
        ///     指定フラグ：<br/>
        ///     TopFolderOnly = 0x00000<br/>
        ///     すべてのフォルダーをカレントのみ検索します。<br/>
        ///     <br/>
        ///     指定フラグ：<br/>
        ///     AllFolders = 0x00001<br/>
        ///     また、カレントとサブフォルダー以下を検索します。
        /// </summary>
        TargetFolder = 0x00004,               // 検索対象：Folder

        /// <summary>
        ///     拡張子のフィルターを正規表現として検索処理を行います。<br/>
        ///     マルチパターン検索を有効にします。<br/>
        ///     .Netで使用が可能な正規表現が使用出来ます。<br/>
        ///     例）*\.doc*.hogehoge<br/>
        ///     *.docというフォルダー・ファイルかつ、<br/>
        ///     拡張子が.hogehogeという条件でフィルター処理を行います。<br/>
        ///     参照：.Net正規表現エンジン
        /// </summary>
        EnableMultiPattern = 0x00008,

        /// <summary>
        /// A single bit (0x10), so it can be added to any other combination without changing the
        /// other flags.
        /// </summary>
        IgnoreErrors = 0x00010
    }
}
