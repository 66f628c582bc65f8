// Stands in for IIS: a minimal ASP.NET host (System.Web.Hosting.ApplicationHost over HttpListener)
// serving a site folder on 127.0.0.1, because Debian's xsp4 crashes under this Mono.
// Usage: mono WebHost.exe <site folder> [port]   (port 8080 by default)
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Web;
using System.Web.Hosting;

namespace WebHost
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            string site = Path.GetFullPath(args.Length > 0 ? args[0] : ".");
            int port = args.Length > 1 ? int.Parse(args[1]) : 8080;
            string bin = Path.Combine(site, "bin");
            string self = typeof(Program).Assembly.Location;
            string prefix = "http://127.0.0.1:" + port + "/";
            while (true)
            {
                // ApplicationHost loads the host type from the site's bin folder.
                Directory.CreateDirectory(bin);
                string copy = Path.Combine(bin, Path.GetFileName(self));
                if (!File.Exists(copy) || !File.ReadAllBytes(copy).SequenceEqual(File.ReadAllBytes(self))) File.Copy(self, copy, true);
                var host = (Host)ApplicationHost.CreateApplicationHost(typeof(Host), "/", site);
                host.Start(prefix);
                Console.WriteLine("Serving " + site + " on " + prefix);
                // ASP.NET unloads the application when the site's files change: start it again.
                try { while (true) { Thread.Sleep(1000); host.Ping(); } }
                catch (AppDomainUnloadedException) { }
            }
        }
    }

    // Lives in the site's application domain and feeds each request to HttpRuntime.
    public class Host : MarshalByRefObject
    {
        HttpListener listener;

        public override object InitializeLifetimeService() { return null; }

        public void Ping() { }

        public void Start(string prefix)
        {
            AppDomain.CurrentDomain.DomainUnload += (s, e) => listener.Close();
            listener = new HttpListener();
            listener.Prefixes.Add(prefix);
            listener.Start();
            new Thread(Loop) { IsBackground = true }.Start();
        }

        void Loop()
        {
            while (listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = listener.GetContext(); }
                catch (Exception) { return; }
                // One thread per request: Response.End aborts the thread, and on pool threads Mono's
                // HttpApplication at times fails to reset that abort and never ends the request.
                new Thread(() =>
                {
                    var wr = new ListenerWorkerRequest(ctx);
                    try { HttpRuntime.ProcessRequest(wr); wr.Done.WaitOne(); }
                    catch (Exception ex) { Console.Error.WriteLine(ex); }
                    try { ctx.Response.Close(); } catch { }
                }).Start();
            }
        }
    }

    public class ListenerWorkerRequest : HttpWorkerRequest
    {
        readonly HttpListenerContext ctx;
        readonly HttpListenerRequest req;
        readonly HttpListenerResponse res;
        bool headersSent;
        public readonly ManualResetEvent Done = new ManualResetEvent(false);

        public ListenerWorkerRequest(HttpListenerContext ctx)
        {
            this.ctx = ctx; req = ctx.Request; res = ctx.Response;
        }

        public override string GetUriPath() { return Uri.UnescapeDataString(req.Url.AbsolutePath); }
        public override string GetQueryString() { string q = req.Url.Query; return q.Length > 0 ? q.Substring(1) : ""; }
        public override string GetRawUrl() { return req.RawUrl; }
        public override string GetHttpVerbName() { return req.HttpMethod; }
        public override string GetHttpVersion() { return "HTTP/" + req.ProtocolVersion; }
        public override string GetRemoteAddress() { return req.RemoteEndPoint.Address.ToString(); }
        public override int GetRemotePort() { return req.RemoteEndPoint.Port; }
        public override string GetLocalAddress() { return req.LocalEndPoint.Address.ToString(); }
        public override int GetLocalPort() { return req.LocalEndPoint.Port; }
        public override string GetServerName() { return req.Url.Host; }
        public override string GetAppPath() { return HttpRuntime.AppDomainAppVirtualPath; }
        public override string GetAppPathTranslated() { return HttpRuntime.AppDomainAppPath; }
        public override string GetFilePath() { return GetUriPath(); }
        public override string GetFilePathTranslated()
        {
            string rel = GetUriPath().TrimStart('/').Replace('/', Path.DirectorySeparatorChar);
            return Path.Combine(HttpRuntime.AppDomainAppPath, rel);
        }
        /// <summary>
        /// PathInfo is always empty in this stub, so a URL such as /page.aspx/extra is taken whole
        /// as the file path, and GetFilePathTranslated maps it as one file. IIS instead splits off
        /// the part after the handler file and reports it as PathInfo.
        /// </summary>
        public override string GetPathInfo() { return ""; }
        public override string MapPath(string virtualPath)
        {
            string rel = virtualPath.TrimStart('~').TrimStart('/').Replace('/', Path.DirectorySeparatorChar);
            return Path.Combine(HttpRuntime.AppDomainAppPath, rel);
        }

        public override string GetKnownRequestHeader(int index) { return req.Headers[GetKnownRequestHeaderName(index)]; }
        public override string GetUnknownRequestHeader(string name) { return req.Headers[name]; }
        public override string[][] GetUnknownRequestHeaders()
        {
            var list = new List<string[]>();
            foreach (string key in req.Headers.AllKeys)
                if (GetKnownRequestHeaderIndex(key) < 0) list.Add(new[] { key, req.Headers[key] });
            return list.ToArray();
        }

        // The whole body is read by ReadEntityBody; nothing is preloaded.
        public override byte[] GetPreloadedEntityBody() { return new byte[0]; }
        public override bool IsEntireEntityBodyIsPreloaded() { return !req.HasEntityBody; }
        public override int ReadEntityBody(byte[] buffer, int size) { return ReadEntityBody(buffer, 0, size); }
        public override int ReadEntityBody(byte[] buffer, int offset, int size) { return req.InputStream.Read(buffer, offset, size); }
        public override int GetTotalEntityBodyLength() { return (int)Math.Max(0, req.ContentLength64); }

        public override void SendStatus(int statusCode, string statusDescription)
        {
            res.StatusCode = statusCode; res.StatusDescription = statusDescription;
        }
        public override void SendKnownResponseHeader(int index, string value) { SendUnknownResponseHeader(GetKnownResponseHeaderName(index), value); }
        public override void SendUnknownResponseHeader(string name, string value)
        {
            if (headersSent) return;
            if (name.Equals("Content-Length", StringComparison.OrdinalIgnoreCase)) res.ContentLength64 = long.Parse(value);
            else if (name.Equals("Transfer-Encoding", StringComparison.OrdinalIgnoreCase)) { }
            else if (name.Equals("Connection", StringComparison.OrdinalIgnoreCase)) { }
            else res.AddHeader(name, value);
        }
        public override void SendResponseFromMemory(byte[] data, int length)
        {
            headersSent = true;
            if (length > 0) res.OutputStream.Write(data, 0, length);
        }
        public override void SendResponseFromFile(string filename, long offset, long length)
        {
            headersSent = true;
            using (var fs = File.OpenRead(filename))
            {
                fs.Seek(offset, SeekOrigin.Begin);
                var buf = new byte[65536];
                while (length > 0)
                {
                    int n = fs.Read(buf, 0, (int)Math.Min(buf.Length, length));
                    if (n <= 0) break;
                    res.OutputStream.Write(buf, 0, n);
                    length -= n;
                }
            }
        }
        public override void SendResponseFromFile(IntPtr handle, long offset, long length)
        {
            throw new NotSupportedException();
        }
        public override void FlushResponse(bool finalFlush) { headersSent = true; res.OutputStream.Flush(); }
        public override void EndOfRequest() { Done.Set(); }
        public override void CloseConnection() { }
        public override bool HeadersSent() { return headersSent; }
        /// <summary>
        /// This stub always reports the client as connected. IIS reports false once the client has
        /// gone away.
        /// </summary>
        public override bool IsClientConnected() { return true; }
    }
}
