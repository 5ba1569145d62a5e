// Stand-in for the outside SMTP server that SEND_MAIL (SmtpClass over MailKit) talks to, for tries and tests on this machine:
//   SmtpServer.exe <port> <mail folder> [<user> <password>]
// Listens on 127.0.0.1:<port> in plain SMTP (no TLS), speaks EHLO, AUTH (CRAM-MD5, LOGIN: the two SmtpClass uses; offered
// and required only when a user is given, checked against that user and password), MAIL, RCPT, DATA, QUIT,
// and writes each received mail to <mail folder>/<n>.eml as sent, after "X-Envelope-From/To:" lines.
// Prints "listening <port>" when ready; runs until killed.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Text;
using System.Threading;

namespace SmtpServer
{
    internal static class Program
    {
        private static string mFolder, mUser, mPassword;
        private static int mCount;

        private static void Main(string[] args)
        {
            int port = int.Parse(args[0]);
            mFolder = args[1];
            Directory.CreateDirectory(mFolder);
            if (args.Length > 3) { mUser = args[2]; mPassword = args[3]; }
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("listening " + port);
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                new Thread(() => { try { Serve(client); } catch (IOException) { } finally { client.Close(); } }).Start();
            }
        }

        private static void Serve(TcpClient client)
        {
            NetworkStream stream = client.GetStream();
            var reader = new StreamReader(stream, Encoding.ASCII);
            var writer = new StreamWriter(stream, Encoding.ASCII) { NewLine = "\r\n", AutoFlush = true };
            writer.WriteLine("220 127.0.0.1 SMTP stand-in ready");
            bool authed = mUser == null;
            string from = null;
            var to = new StringBuilder();
            string line;
            while ((line = reader.ReadLine()) != null)
            {
                string verb = line.Split(' ')[0].ToUpperInvariant();
                string rest = line.Length > verb.Length ? line.Substring(verb.Length + 1) : "";
                switch (verb)
                {
                    case "EHLO":
                        writer.WriteLine("250-127.0.0.1");
                        if (mUser != null) writer.WriteLine("250-AUTH CRAM-MD5 LOGIN");
                        writer.WriteLine("250 8BITMIME");
                        break;
                    case "AUTH":
                        authed = Authenticate(rest, reader, writer);
                        writer.WriteLine(authed ? "235 2.7.0 Authentication successful" : "535 5.7.8 Authentication credentials invalid");
                        break;
                    case "MAIL":
                        if (!authed) { writer.WriteLine("530 5.7.0 Authentication required"); break; }
                        from = rest.Substring(rest.IndexOf(':') + 1).Trim(); to.Clear();
                        writer.WriteLine("250 OK");
                        break;
                    case "RCPT":
                        to.Append(to.Length > 0 ? ", " : "").Append(rest.Substring(rest.IndexOf(':') + 1).Trim());
                        writer.WriteLine("250 OK");
                        break;
                    case "DATA":
                        writer.WriteLine("354 End data with <CR><LF>.<CR><LF>");
                        var mail = new StringBuilder();
                        mail.Append("X-Envelope-From: ").Append(from).Append("\r\nX-Envelope-To: ").Append(to).Append("\r\n");
                        while ((line = reader.ReadLine()) != null && line != ".")
                            mail.Append(line.StartsWith(".") ? line.Substring(1) : line).Append("\r\n");
                        string file = Path.Combine(mFolder, Interlocked.Increment(ref mCount) + ".eml");
                        File.WriteAllText(file + ".part", mail.ToString(), Encoding.ASCII);
                        File.Move(file + ".part", file);
                        from = null; to.Clear();
                        writer.WriteLine("250 OK queued as " + Path.GetFileName(file));
                        break;
                    case "QUIT": writer.WriteLine("221 Bye"); return;
                    default: writer.WriteLine("502 5.5.2 Command not implemented"); break;
                }
            }
        }

        private static bool Authenticate(string rest, StreamReader reader, StreamWriter writer)
        {
            switch (rest.Split(' ')[0].ToUpperInvariant())
            {
                case "CRAM-MD5":
                    string challenge = "<" + Guid.NewGuid().ToString("N") + "@127.0.0.1>";
                    writer.WriteLine("334 " + Convert.ToBase64String(Encoding.ASCII.GetBytes(challenge)));
                    string[] answer = Decode(reader.ReadLine()).Split(' ');
                    using (var hmac = new HMACMD5(Encoding.UTF8.GetBytes(mPassword ?? "")))
                    {
                        string digest = BitConverter.ToString(hmac.ComputeHash(Encoding.ASCII.GetBytes(challenge))).Replace("-", "").ToLowerInvariant();
                        return answer.Length == 2 && answer[0] == mUser && answer[1] == digest;
                    }
                case "LOGIN":
                    writer.WriteLine("334 " + Convert.ToBase64String(Encoding.ASCII.GetBytes("Username:")));
                    string user = Decode(reader.ReadLine());
                    writer.WriteLine("334 " + Convert.ToBase64String(Encoding.ASCII.GetBytes("Password:")));
                    return user == mUser && Decode(reader.ReadLine()) == mPassword;
                default:
                    return false;
            }
        }

        private static string Decode(string base64)
        {
            try { return Encoding.UTF8.GetString(Convert.FromBase64String(base64 ?? "")); }
            catch (FormatException) { return ""; }
        }
    }
}
