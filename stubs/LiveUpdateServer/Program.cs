// Stand-in for the live-update and licence server that PalmLiveUpdate (002) and JalraRia (003) call at
// http://liveupdate.example:31000, http://www.liveupdate.example:31000 and http://www.licenseserver.example:31000.
// It listens on 127.0.0.1 only and is reached through http_proxy=http://127.0.0.1:<port>, which makes the clients
// send their requests here with the full URL. It always refuses licences: requestNewLicense gives none,
// checkLicense answers INVALID, activateProduct answers status ER. It serves product updates for real from a
// folder of <product>_V<version>.zip files: getAvailableProducts lists them, getProduct sends the one asked for.
// Start: mono LiveUpdateServer.exe <products folder> [port, default 31000]
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Security;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;

namespace LiveUpdateServer
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            var listener = Start(args.Length > 0 ? args[0] : ".", args.Length > 1 ? int.Parse(args[1]) : 31000);
            Console.WriteLine("LiveUpdateServer on " + listener.LocalEndpoint + ", products in " + Path.GetFullPath(args.Length > 0 ? args[0] : "."));
            Thread.Sleep(Timeout.Infinite);
        }

        /// <summary>Listens on 127.0.0.1:port (0 = any free port) and answers on a background thread.</summary>
        public static TcpListener Start(string productsFolder, int port)
        {
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            new Thread(() =>
            {
                while (true)
                {
                    TcpClient client;
                    try { client = listener.AcceptTcpClient(); } catch (SocketException) { return; } catch (ObjectDisposedException) { return; }
                    // Each connection carries one request and is closed after the reply.
                    // Connections are taken one at a time on this single thread. An HTTP/1.1
                    // server normally keeps connections open and can serve several clients at
                    // once.
                    using (client)
                        try { Serve(client.GetStream(), productsFolder); } catch (Exception ex) { Console.WriteLine("error: " + ex.Message); }
                }
            }) { IsBackground = true }.Start();
            return listener;
        }

        static void Serve(NetworkStream stream, string folder)
        {
            var head = new StringBuilder();
            while (!head.ToString().EndsWith("\r\n\r\n"))
            {
                int b = stream.ReadByte();
                if (b < 0) return;
                head.Append((char)b);
            }
            var lines = head.ToString().Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries);
            var target = lines[0].Split(' ')[1];
            Console.WriteLine(lines[0]);
            int length = 0;
            foreach (var line in lines)
            {
                if (line.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase)) length = int.Parse(line.Substring(15).Trim());
                if (line.StartsWith("Expect:", StringComparison.OrdinalIgnoreCase)) Write(stream, Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue\r\n\r\n"));
            }
            // The body is skipped by Content-Length alone. A chunked request body, which HTTP/1.1
            // requires a server to accept, is not read here.
            for (int read = 0; read < length; read++) if (stream.ReadByte() < 0) break;

            var query = new Dictionary<string, string>();
            int q = target.IndexOf('?');
            if (q >= 0)
                foreach (var pair in target.Substring(q + 1).Split('&'))
                {
                    int eq = pair.IndexOf('=');
                    // Query names and values are kept exactly as sent, with no percent-decoding,
                    // so an escaped value is compared in its escaped form.
                    if (eq > 0) query[pair.Substring(0, eq)] = pair.Substring(eq + 1);
                }
            string action, product;
            query.TryGetValue("action", out action);
            switch (action)
            {
                case "requestNewLicense": Reply(stream, "200 OK", "text/xml", "<response></response>"); break;
                case "checkLicense": Reply(stream, "200 OK", "text/xml", "<response><newToken>INVALID</newToken></response>"); break;
                case "activateProduct": Reply(stream, "200 OK", "text/xml", "<response><status>ER</status><license></license></response>"); break;
                case "getAvailableProducts": Reply(stream, "200 OK", "text/xml", Catalogue(folder)); break;
                case "getProduct":
                    query.TryGetValue("product", out product);
                    var file = Path.Combine(folder, Path.GetFileName(product ?? ""));
                    if (product != null && File.Exists(file)) Reply(stream, "200 OK", "application/zip", File.ReadAllBytes(file));
                    else Reply(stream, "404 Not Found", "text/plain", "no such product");
                    break;
                default: Reply(stream, "404 Not Found", "text/plain", "unknown action"); break;
            }
        }

        /// <summary>One product element per &lt;name&gt;_V&lt;version&gt;.zip in the folder.</summary>
        static string Catalogue(string folder)
        {
            var xml = new StringBuilder("<?xml version='1.0' encoding='UTF-8'?><products>");
            foreach (var path in Directory.GetFiles(folder, "*.zip"))
            {
                var m = Regex.Match(Path.GetFileName(path), @"^(.+)_V([0-9.]+)\.zip$", RegexOptions.IgnoreCase);
                if (!m.Success) continue;
                var info = new FileInfo(path);
                xml.AppendFormat(CultureInfo.InvariantCulture, "<product name=\"{0}\" version=\"{1}\" date=\"{2:yyyy-MM-dd}\" size=\"{3}\"/>",
                    SecurityElement.Escape(m.Groups[1].Value), m.Groups[2].Value, info.LastWriteTime, info.Length);
            }
            return xml.Append("</products>").ToString();
        }

        static void Reply(NetworkStream stream, string status, string type, string body)
        {
            Reply(stream, status, type, Encoding.UTF8.GetBytes(body));
        }

        static void Reply(NetworkStream stream, string status, string type, byte[] body)
        {
            Write(stream, Encoding.ASCII.GetBytes("HTTP/1.1 " + status + "\r\nContent-Type: " + type + "\r\nContent-Length: " + body.Length + "\r\nConnection: close\r\n\r\n"));
            Write(stream, body);
        }

        static void Write(NetworkStream stream, byte[] bytes)
        {
            stream.Write(bytes, 0, bytes.Length);
        }
    }
}
