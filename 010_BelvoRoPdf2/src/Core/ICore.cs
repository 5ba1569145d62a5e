/*
 * Declares the contract with the core: a domain name, a version string, a blocking request call
 * that takes a command and its arguments with progress and cancellation, an abandon path, and
 * disposal.
 */
using System;
using System.Collections.Generic;
using System.Threading;

namespace BelvoRo.Pdf2.Core
{
    /// <summary>
    /// コア（子プロセスか、読み込んだ DLL）との窓口。
    /// </summary>
    internal interface ICore : IDisposable
    {
        /// <summary>コアが動いている領域の名前。同じ名前なら文書どうしでページをやり取りできる。</summary>
        string Domain { get; }

        string GetVersion();

        /// <summary>要求を 1 つ送って、成功なら <c>result</c> の中身を返す。失敗は <see cref="PdfException"/>。</summary>
        Dictionary<string, object> Call(string command, string arguments,
            IProgress<PdfProgress> progress, CancellationToken token);

        /// <summary>待たずに、問わずに終わらせる（ファイナライザーから呼ぶ）。</summary>
        void Abandon();
    }
}
