namespace BelvoRo.Pdf2
{
    /// <summary>コアをどこで動かすか。</summary>
    public enum PdfHosting
    {
        /// <summary>BelvoRo.Pdf2.Module.exe を子プロセスとして動かす（既定）。</summary>
        ChildProcess,
        /// <summary>コアの DLL を呼び出し元のプロセスへ読み込む（Windows だけ）。</summary>
        InProcess,
    }
}
