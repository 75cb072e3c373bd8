// Stands in for the vendor's licensing, maintenance-and-support and update web services on this
// machine (a loopback HttpListener). Every activation and every support check is refused; update
// info files and packages are served from a local folder.
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;

namespace Services
{
    /// <summary>
    /// Construction starts the listener and a background thread whose loop hands each request to
    /// Answer and closes the response even if Answer throws. A matching query value or path suffix
    /// gets fixed JSON, a path under updates/ streams a file that resolves inside the updates
    /// folder, and anything else gets 404. Dispose closes the listener, which ends the loop.
    /// </summary>
    public sealed class LicensingAndUpdateService : IDisposable
    {
        public const string DefaultPrefix = "http://127.0.0.1:8731/";
        private readonly HttpListener _listener = new HttpListener();
        private readonly string _updatesFolder;

        /// <param name="prefix">A loopback URL prefix ending in "/".</param>
        /// <param name="updatesFolder">The folder served under "updates/".</param>
        public LicensingAndUpdateService(string prefix, string updatesFolder)
        {
            if (!IPAddress.IsLoopback(Dns.GetHostAddresses(new Uri(prefix).Host)[0]))
                throw new ArgumentException("The stand-in only listens on this machine.", nameof(prefix));
            _updatesFolder = Path.GetFullPath(updatesFolder ?? ".");
            _listener.Prefixes.Add(prefix);
            _listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        private void Serve()
        {
            while (_listener.IsListening)
            {
                HttpListenerContext context;
                try { context = _listener.GetContext(); }
                catch (Exception) { return; }
                try { Answer(context); }
                catch (Exception) { }
                finally { context.Response.Close(); }
            }
        }

        private void Answer(HttpListenerContext context)
        {
            var path = context.Request.Url.AbsolutePath.TrimStart('/');
            if (context.Request.QueryString["wc-api"] == "software-api")
                Write(context, "application/json", "{\"activated\":false,\"message\":\"This license key could not be activated.\"}");
            else if (path.EndsWith("get_activation12.php", StringComparison.OrdinalIgnoreCase))
                Write(context, "application/json", "{\"Status\":\"Deactivated\"}");
            else if (path.StartsWith("updates/", StringComparison.OrdinalIgnoreCase) && File.Exists(UpdatesFile(path)))
            {
                context.Response.ContentType = "application/octet-stream";
                using (var file = File.OpenRead(UpdatesFile(path))) file.CopyTo(context.Response.OutputStream);
            }
            else
                context.Response.StatusCode = 404;
        }

        private string UpdatesFile(string path)
        {
            var full = Path.GetFullPath(Path.Combine(_updatesFolder, Uri.UnescapeDataString(path.Substring("updates/".Length))));
            return full.StartsWith(_updatesFolder + Path.DirectorySeparatorChar) ? full : string.Empty;
        }

        private static void Write(HttpListenerContext context, string contentType, string body)
        {
            var bytes = Encoding.UTF8.GetBytes(body);
            context.Response.ContentType = contentType;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
        }

        public void Dispose() => _listener.Close();

        /// <summary>Services [prefix] [updates folder]: serves until Enter is pressed.</summary>
        public static void Main(string[] args)
        {
            using (new LicensingAndUpdateService(args.Length > 0 ? args[0] : DefaultPrefix, args.Length > 1 ? args[1] : "."))
            {
                Console.WriteLine("Licensing and update stand-in listening; press Enter to stop.");
                Console.ReadLine();
            }
        }
    }
}
