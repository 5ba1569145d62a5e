// Stand-in for the outside AI analysis server that the AI_* macros (AppAiMacroClass) talk to, for tries and tests on
// this machine:   AiServer.exe <port> <job folder> [<api key>]
// Listens on http://127.0.0.1:<port>/api/v1 (the client's setting \Client\host, port, api_key in eDocAIServer.db):
//   GET  /health   -> {"status":"ok","model_loaded":true}
//   POST /analyze  -> {"status":"ok","result":{...}} computed from the image(s) sent (a local path or a data: URI):
//                     width, height, format, sha256, mean_color (#rrggbb) and brightness (dark/bright), plus the
//                     instruction (profile) echoed; "images" with combine "each" gives one such object per image,
//                     "together" gives count, total_pixels and one sha256 over all images.
//   POST /jobs     -> {"job_id":"..."}; the job's answer (as /analyze, with job_id, result_name, result_file and echo)
//                     is written to <job folder>/<job_id>.json.
// A request without the right X-Api-Key (when one is given) gets 401 with {"status":"error","error":{"message":...}}.
// Prints "listening <port>" when ready; runs until killed.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Web.Script.Serialization;

namespace AiServer
{
    internal static class Program
    {
        private static readonly JavaScriptSerializer Json = new JavaScriptSerializer { MaxJsonLength = int.MaxValue };

        private static void Main(string[] args)
        {
            string port = args[0], jobFolder = args[1], apiKey = args.Length > 2 ? args[2] : "";
            Directory.CreateDirectory(jobFolder);
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/api/v1/");
            listener.Start();
            Console.WriteLine("listening " + port);
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                int status = 200;
                object answer;
                try
                {
                    string path = context.Request.Url.AbsolutePath.TrimEnd('/');
                    if (apiKey != "" && context.Request.Headers["X-Api-Key"] != apiKey)
                    {
                        status = 401;
                        answer = Error("invalid api key");
                    }
                    else if (path.EndsWith("/health"))
                        answer = new Dictionary<string, object> { { "status", "ok" }, { "model_loaded", true } };
                    else if (path.EndsWith("/analyze") || path.EndsWith("/jobs"))
                    {
                        string body;
                        using (var reader = new StreamReader(context.Request.InputStream, Encoding.UTF8)) body = reader.ReadToEnd();
                        var request = Json.Deserialize<Dictionary<string, object>>(body);
                        var result = new Dictionary<string, object> { { "status", "ok" }, { "result", Analyze(request) } };
                        if (path.EndsWith("/analyze"))
                            answer = result;
                        else
                        {
                            string jobId = Guid.NewGuid().ToString("N");
                            result["job_id"] = jobId;
                            foreach (string key in new[] { "result_name", "result_file", "echo" })
                                if (request.ContainsKey(key)) result[key] = request[key];
                            File.WriteAllText(Path.Combine(jobFolder, jobId + ".json"), Json.Serialize(result), new UTF8Encoding(false));
                            answer = new Dictionary<string, object> { { "job_id", jobId } };
                        }
                    }
                    else
                    {
                        status = 404;
                        answer = Error("not found: " + path);
                    }
                }
                catch (Exception ex)
                {
                    status = 400;
                    answer = Error(ex.Message);
                }
                byte[] bytes = new UTF8Encoding(false).GetBytes(Json.Serialize(answer));
                context.Response.StatusCode = status;
                context.Response.ContentType = "application/json; charset=utf-8";
                context.Response.ContentLength64 = bytes.Length;
                context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                context.Response.Close();
            }
        }

        private static Dictionary<string, object> Error(string message)
        {
            return new Dictionary<string, object> { { "status", "error" }, { "error", new Dictionary<string, object> { { "message", message } } } };
        }

        private static object Analyze(Dictionary<string, object> request)
        {
            string instruction = request.ContainsKey("instruction") ? (string)request["instruction"] : "";
            if (request.ContainsKey("image"))
                return Describe(Load((string)request["image"]), instruction);
            List<byte[]> images = ((IEnumerable)request["images"]).Cast<string>().Select(Load).ToList();
            if ((request.ContainsKey("combine") ? (string)request["combine"] : "") == "together")
            {
                long pixels = 0;
                foreach (byte[] image in images)
                    using (var bitmap = new Bitmap(new MemoryStream(image))) pixels += (long)bitmap.Width * bitmap.Height;
                return new Dictionary<string, object> {
                    { "instruction", instruction }, { "count", images.Count }, { "total_pixels", pixels },
                    { "sha256", Sha256(images.SelectMany(b => b).ToArray()) } };
            }
            return new Dictionary<string, object> { { "images", images.Select(image => Describe(image, instruction)).ToList() } };
        }

        private static byte[] Load(string image)
        {
            if (image.StartsWith("data:"))
                return Convert.FromBase64String(image.Substring(image.IndexOf(',') + 1));
            return File.ReadAllBytes(image);
        }

        private static Dictionary<string, object> Describe(byte[] image, string instruction)
        {
            using (var bitmap = new Bitmap(new MemoryStream(image)))
            {
                long r = 0, g = 0, b = 0;
                for (int y = 0; y < bitmap.Height; y++)
                    for (int x = 0; x < bitmap.Width; x++)
                    {
                        Color c = bitmap.GetPixel(x, y);
                        r += c.R; g += c.G; b += c.B;
                    }
                long n = Math.Max(1L, (long)bitmap.Width * bitmap.Height);
                Color mean = Color.FromArgb((int)(r / n), (int)(g / n), (int)(b / n));
                return new Dictionary<string, object> {
                    { "instruction", instruction }, { "width", bitmap.Width }, { "height", bitmap.Height },
                    { "format", new ImageFormatConverter().ConvertToString(bitmap.RawFormat).ToLowerInvariant() },
                    { "sha256", Sha256(image) }, { "mean_color", string.Format("#{0:x2}{1:x2}{2:x2}", mean.R, mean.G, mean.B) },
                    { "brightness", mean.GetBrightness() < 0.5f ? "dark" : "bright" } };
            }
        }

        private static string Sha256(byte[] bytes)
        {
            using (var sha = SHA256.Create())
                return BitConverter.ToString(sha.ComputeHash(bytes)).Replace("-", "").ToLowerInvariant();
        }
    }
}
