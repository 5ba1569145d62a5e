using System;
using System.Diagnostics;

namespace BelvoRo.Pdf2.Core
{
    /// <summary>
    /// 子プロセスを、呼び出し元と一緒に終わるように結び付ける入れ物。
    /// Windows のジョブオブジェクトは Mono・Linux にはないので、結び付けずにそのことを知らせる。
    /// </summary>
    internal sealed class JobObject : IDisposable
    {
        private JobObject()
        {
        }

        /// <summary>
        /// 結び付けられたら入れ物を、できなければ null を返し、わけを <paramref name="note"/> に入れる。
        /// </summary>
        public static JobObject TryAssign(Process process, out string note)
        {
            note = string.Format("子プロセス（プロセス {0}）をジョブオブジェクトに入れられません（この環境にはジョブオブジェクトがありません）", process.Id);
            return null;
        }

        public void Dispose()
        {
        }
    }
}
