// Stands in for Microsoft.SharePoint.Client (CSOM runtime): a context whose ExecuteQuery fills the loaded
// collections from JSON files of a local folder (path or file:// URL) or from a server on this machine (http URL),
// the URL being the caller's setting.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq.Expressions;
using System.Net;
using Newtonsoft.Json;

namespace Microsoft.SharePoint.Client
{
    public class ClientObject
    {
        [JsonIgnore] internal string Source;
        /// <summary>
        /// The base does nothing, so a single object passed to Load gets no data from ExecuteQuery,
        /// unlike CSOM; only collections are filled.
        /// </summary>
        internal virtual void Fill(string json) { }
    }

    public class ClientObjectCollection<T> : ClientObject, IEnumerable<T> where T : ClientObject
    {
        private List<T> _items = new List<T>();
        internal ClientObjectCollection(string source) { Source = source; }
        internal override void Fill(string json)
        {
            _items = JsonConvert.DeserializeObject<List<T>>(json) ?? new List<T>();
            _items.ForEach(i => i.Source = Source);
        }
        public IEnumerator<T> GetEnumerator() => _items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class User : ClientObject
    {
        public string Title { get; set; }
    }

    public class WebRequestExecutor
    {
        public HttpWebRequest WebRequest { get; internal set; }
    }

    public class WebRequestEventArgs : EventArgs
    {
        public WebRequestExecutor WebRequestExecutor { get; internal set; }
    }

    public class ClientRuntimeContext : IDisposable
    {
        private readonly List<ClientObject> _pending = new List<ClientObject>();
        public ClientRuntimeContext(string webFullUrl) { Url = webFullUrl; }
        public string Url { get; }
        public ICredentials Credentials { get; set; }
        public event EventHandler<WebRequestEventArgs> ExecutingWebRequest;

        /// <summary>
        /// The retrievals are ignored: ExecuteQuery fills whole objects from the JSON, whereas CSOM
        /// loads only the properties named.
        /// </summary>
        public void Load<T>(T clientObject, params Expression<Func<T, object>>[] retrievals) where T : ClientObject => _pending.Add(clientObject);

        public IEnumerable<T> LoadQuery<T>(ClientObjectCollection<T> clientObjects) where T : ClientObject
        {
            // The collection itself is queued and returned, so after ExecuteQuery it holds the
            // items too, unlike CSOM's LoadQuery, which fills a separate result.
            _pending.Add(clientObjects);
            return clientObjects;
        }

        public void ExecuteQuery()
        {
            var pending = _pending.ToArray();
            _pending.Clear();
            foreach (var c in pending)
                c.Fill(Read(c.Source));
        }

        /// <summary>Reads one resource (e.g. "CustomFields") as JSON from the folder or the server at Url.</summary>
        internal string Read(string resource)
        {
            if (!Url.StartsWith("http", StringComparison.OrdinalIgnoreCase))
            {
                var folder = Url.StartsWith("file:", StringComparison.OrdinalIgnoreCase) ? new Uri(Url).LocalPath : Url;
                return File.ReadAllText(Path.Combine(folder, resource.Replace('/', Path.DirectorySeparatorChar) + ".json"));
            }
            var req = System.Net.WebRequest.CreateHttp(Url.TrimEnd('/') + "/_api/ProjectServer/" + resource);
            req.Credentials = Credentials;
            req.Accept = "application/json";
            ExecutingWebRequest?.Invoke(this, new WebRequestEventArgs { WebRequestExecutor = new WebRequestExecutor { WebRequest = req } });
            using (var resp = req.GetResponse())
            using (var sr = new StreamReader(resp.GetResponseStream()))
                return sr.ReadToEnd();
        }

        public void Dispose() => _pending.Clear();
    }

    public class ClientContext : ClientRuntimeContext
    {
        public ClientContext(string webFullUrl) : base(webFullUrl) { }
    }
}
