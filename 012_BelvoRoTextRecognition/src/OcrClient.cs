/*
 * Runs the OCR module as a long-lived child process and exchanges one JSON request line for one
 * JSON reply line over its standard input and output. Call serialises access under one lock,
 * starts the process on demand through Start, and tears it down through Stop whenever a reply
 * times out or the pipe breaks, so the next call gets a fresh process. Recognize and Version build
 * requests on top of Call, and LastError keeps the message of the latest failure. A shared
 * instance is available through Default.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Threading.Tasks;

namespace BelvoRo.TextRecognition
{
   // OCR の部品（外部プロセス）を 起動し、標準入出力で JSON の 指示を 一行ずつ やりとりする 窓口。
   // 部品は 次の 場所に ある。
   //   <exe>/BelvoRo.Ocr/BelvoRo.Ocr.Module.exe
   //                        /onnxruntime.dll /models/*
   //
   // 最初に使われたときだけ 部品を 起こし、 <see cref="IdleSeconds"/> の 間
   // 使われなければ 部品の側が 自分で 終わる。
   public sealed class OcrClient : IDisposable
   {
      public const string FolderName = "BelvoRo.Ocr";
      public const string ExeName = "BelvoRo.Ocr.Module.exe";

      public static readonly string[] ModelFiles = {
         "PP-OCRv6_small_det.onnx", "PP-OCRv6_small_rec.onnx", "PP-OCRv6_small_rec.dict.txt",
      };

      public string Folder { get; }

      public string ExePath => Path.Combine( Folder, ExeName );

      // 部品（実行ファイル・onnxruntime.dll・モデル）が 揃っているか
      public bool Available => Environment.Is64BitOperatingSystem
                            && File.Exists( ExePath )
                            && ( File.Exists( Path.Combine( Folder, "onnxruntime.dll" ) ) || File.Exists( Path.Combine( Folder, "libonnxruntime.so" ) ) )
                            && Array.TrueForAll( ModelFiles, lM =>
                                   File.Exists( Path.Combine( Folder, "models", lM ) ) );

      // 最後の 指示のあと、次の指示がなければ 部品が 自分で 終わるまでの 秒数。
      public int IdleSeconds { get; set; }

      // 答えが 返らなかったとき（時間切れ・死亡・起動失敗）に残した 記録。
      public string LastError => mLastError;

      // 既定の 窓口（一つを 使い回す）
      static OcrClient sDefault;

      static readonly object sDefaultLock = new object();

      public static OcrClient Default {
         // Created lazily under its own lock, so concurrent first calls still share one instance
         // rooted at the application's base directory.
         get { lock ( sDefaultLock ) { return sDefault ?? ( sDefault = new OcrClient() ); } }
      }

      public static string DefaultFolder( string aBaseDirectory )
         => Path.Combine( aBaseDirectory ?? "", FolderName );

      readonly object mLock = new object();

      public OcrClient( string aFolder = null )
      {
         // A null or empty folder falls back to the BelvoRo.Ocr folder beside the application.
         Folder = string.IsNullOrEmpty( aFolder ) ? DefaultFolder( AppDomain.CurrentDomain.BaseDirectory ) : aFolder;
         IdleSeconds = 600;
      }

      string mLastError;

      // 画像（または その一部）を 読み取る。答えが 返らなければ null
      public OcrResult Recognize( string aImagePath, int[] aRegion, int aTimeoutMs, bool aTables = false, int aDpi = 300 )
      {
         var lReq = new Dictionary<string, object> { ["cmd"] = "ocr", ["image"] = aImagePath };
         // Only the first four values of aRegion are sent; an array shorter than four throws
         // before anything reaches the process.
         if ( aRegion != null )
            lReq["region"] = new List<object> { aRegion[0], aRegion[1], aRegion[2], aRegion[3] };
         if ( aTables )
         {
            lReq["tables"] = true;
            // dpi is sent only together with tables, so aDpi is ignored when aTables is false.
            lReq["dpi"] = aDpi;
         }
         var lR = Call( lReq, aTimeoutMs );
         // Null only when no reply line came back; a reply that could not be parsed becomes an
         // OcrResult with Ok false.
         return lR == null ? null : OcrResult.From( lR );
      }

      // 指示を 部品へ送り、答えの 一行を 辞書で 返す。返らなかったとき（時間切れ・死亡）は null
      // にして、記録を残す。指示は 一つずつ 通す。
      // 途中で死んだら 起動し直して 一度だけ やり直す。
      public Dictionary<string, object> Call( Dictionary<string, object> aReq, int aTimeoutMs )
      {
         // The lock is held for the whole exchange, including the wait, so one request and its
         // reply line never interleave with another caller's; Shutdown blocks on the same lock
         // until a running call finishes.
         lock ( mLock )
         {
            if ( ! Available )
            {
               mLastError = "OCR の部品（" + FolderName + "\\" + ExeName + " と PaddleOCR のモデル）がありません。";
               return null;
            }
            // At most two attempts: a dead process or broken pipe leads to a restart and one
            // retry, while a timeout returns at once without retrying.
            for ( int lTry = 0; lTry < 2; lTry++ )
            {
               if ( ! Start() ) return null;
               try
               {
                  string lLine = JsonValue.Serialize( aReq ) + "\n";
                  // Written as UTF-8 bytes without a byte order mark straight to the base stream,
                  // so the bytes sent do not depend on the encoding of the StandardInput writer.
                  byte[] lBytes = new UTF8Encoding( false ).GetBytes( lLine );
                  Stream lIn = mProc.StandardInput.BaseStream;
                  lIn.Write( lBytes, 0, lBytes.Length );
                  lIn.Flush();
                  // 答えの 一行を 時間を 区切って 待つ
                  var lTask = mProc.StandardOutput.ReadLineAsync();
                  // On timeout the process is stopped rather than reused, since its late reply
                  // would otherwise be read as the answer to the next request.
                  if ( ! lTask.Wait( aTimeoutMs ) )
                  {
                     // Integer division: a timeout of 1500 ms is reported as 1 second.
                     mLastError = "OCR が時間内に終わりませんでした（" + ( aTimeoutMs / 1000 ) + " 秒）。";
                     Stop();
                     return null;
                  }
                  string lOut = lTask.Result;
                  // Null means end of stream, so the process ended without answering; the loop
                  // restarts it and retries.
                  if ( lOut == null )
                  {
                     mLastError = "OCR の処理が答えずに終わりました。";
                     Stop();
                     continue;
                  }
                  // A malformed reply yields an empty dictionary rather than null, so it counts as
                  // an answer and is not retried.
                  try { return JsonValue.Parse( lOut ); }
                  catch ( ArgumentException ) { return new Dictionary<string, object>(); }
               }
               catch ( Exception lEx ) when ( lEx is IOException || lEx is InvalidOperationException
                                           || lEx is AggregateException || lEx is ObjectDisposedException )
               {
                  // Pipe errors also stop the process and fall through to the next attempt; after
                  // the second failure the loop exits and returns null with this message kept.
                  mLastError = "OCR の処理と話せません: " + lEx.Message;
                  Stop();
               }
            }
            return null;
         }
      }

      // 部品の 版。答えが 返らなければ null
      public string Version( int aTimeoutMs = 30000 )
      {
         var lR = Call( new Dictionary<string, object> { ["cmd"] = "version" }, aTimeoutMs );
         // Null also when the reply carries no version key.
         return lR == null ? null : JsonValue.Str( lR, "version" );
      }

      Process mProc;

      bool Start()
      {
         // A running process is reused; if HasExited itself fails the handle is unusable, so it is
         // treated as dead and cleaned up before a new start.
         if ( mProc != null )
         {
            bool lDead;
            try { lDead = mProc.HasExited; }
            catch ( InvalidOperationException ) { lDead = true; }
            if ( ! lDead ) return true;
            Stop();
         }
         var lInfo = new ProcessStartInfo {
            FileName = ExePath,
            Arguments = "--serve --idle " + Math.Max( 0, IdleSeconds ),
            UseShellExecute = false,
            CreateNoWindow = true,
            RedirectStandardInput = true,
            RedirectStandardOutput = true,
            RedirectStandardError = true,
            StandardOutputEncoding = new UTF8Encoding( false ),
            StandardErrorEncoding = new UTF8Encoding( false ),
            WorkingDirectory = Folder,
         };
         try
         {
            mProc = Process.Start( lInfo );
            // The local copy ties the reader task to this process, so a later Stop that clears
            // mProc does not affect which stream it drains.
            var lErrName = mProc;
            Task.Run( () => {
               // 標準エラーを 読み捨てて、詰まらないようにする
               try { lErrName.StandardError.ReadToEnd(); }
               catch ( Exception lEx ) when ( lEx is IOException || lEx is InvalidOperationException
                                           || lEx is ObjectDisposedException ) { }
            } );
            return true;
         }
         catch ( Exception lEx ) when ( lEx is IOException || lEx is InvalidOperationException
                                     || lEx is Win32Exception )
         {
            mLastError = "OCR の処理を起動できません: " + lEx.Message;
            mProc = null;
            return false;
         }
      }

      void Stop()
      {
         var lProc = mProc;
         // Clearing the field first means that a Start after any failure below still launches a
         // fresh process.
         mProc = null;
         if ( lProc == null ) return;
         try
         {
            // 入力を 閉じて 終了を 促し、終わらなければ 止める
            try { lProc.StandardInput.Close(); }
            catch ( IOException ) { }
            catch ( InvalidOperationException ) { }
            // The process gets 2 seconds to exit after its input is closed before it is killed;
            // the handle is disposed in every case.
            if ( ! lProc.WaitForExit( 2000 ) ) lProc.Kill();
         }
         catch ( InvalidOperationException ) { }
         catch ( Win32Exception ) { }
         finally { lProc.Dispose(); }
      }

      // 開いているプロセスを畳む
      public void Shutdown() { lock ( mLock ) Stop(); }

      public void Dispose() => Shutdown();
   }
}
