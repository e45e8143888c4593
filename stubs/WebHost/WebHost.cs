// Stand-in for the CRM host's web edition (a host program, not rebuilt): it serves the application folder
// (site/, with 012's and 013's pages) through Mono's System.Web (ApplicationHost) and an HttpListener on
// 127.0.0.1 only. Each new web session is logged on to the sample database (Global.Session_Start).
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using System.Web;
using System.Web.Hosting;

namespace WebHost
{
    public static class Program
    {
        public const string VirtualDir = "/APFW";

        /// <summary>Usage: WebHost.exe [--port N] [--db file] [--user name] [--password pw] [--tab Region|Name|URL[|NeededRole[|Enabled]]]...;
        /// prints the base URL and serves until killed.</summary>
        public static int Main(string[] args)
        {
            int port = int.Parse(Host.Setting(args, "--port", "8089"));
            string site = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "site");
            var host = (Host)ApplicationHost.CreateApplicationHost(typeof(Host), VirtualDir, site);
            host.Start(port, args);
            Console.WriteLine("http://127.0.0.1:{0}{1}/", port, VirtualDir);
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }
    }

    /// <summary>Lives in the ASP.NET application domain; the listener hands each request to HttpRuntime.</summary>
    public class Host : MarshalByRefObject
    {
        private HttpListener m_oListener;
        private static string[] s_aArgs = new string[0];

        public override object InitializeLifetimeService() { return null; }

        public static string Setting(string[] args, string name, string def)
        {
            int i = Array.LastIndexOf(args, name);
            return i >= 0 && i + 1 < args.Length ? args[i + 1] : def;
        }

        internal static string Setting(string name, string def) { return Setting(s_aArgs, name, def); }

        internal static string[] Tabs
        {
            get { var l = new List<string>(); for (int i = 0; i + 1 < s_aArgs.Length; i++) if (s_aArgs[i] == "--tab") l.Add(s_aArgs[i + 1]); return l.ToArray(); }
        }

        public void Start(int port, string[] args)
        {
            s_aArgs = args;
            m_oListener = new HttpListener();
            m_oListener.Prefixes.Add(string.Format("http://127.0.0.1:{0}/", port));
            m_oListener.Start();
            var t = new Thread(Serve) { IsBackground = true };
            t.Start();
        }

        private void Serve()
        {
            while (m_oListener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = m_oListener.GetContext(); }
                catch (Exception) { return; }
                ThreadPool.QueueUserWorkItem(_ => HttpRuntime.ProcessRequest(new ListenerWorkerRequest(ctx)));
            }
        }
    }

    /// <summary>Bridges one HttpListener request to System.Web.</summary>
    public class ListenerWorkerRequest : HttpWorkerRequest
    {
        private readonly HttpListenerContext m_oCtx;
        private readonly MemoryStream m_oBody = new MemoryStream();
        private bool m_bHeadersSent;

        public ListenerWorkerRequest(HttpListenerContext ctx) { m_oCtx = ctx; }

        public override string GetUriPath() { return m_oCtx.Request.Url.AbsolutePath; }
        public override string GetQueryString() { string q = m_oCtx.Request.Url.Query; return q.Length > 0 ? q.Substring(1) : string.Empty; }
        public override string GetRawUrl() { return m_oCtx.Request.RawUrl; }
        public override string GetHttpVerbName() { return m_oCtx.Request.HttpMethod; }
        public override string GetHttpVersion() { return "HTTP/" + m_oCtx.Request.ProtocolVersion; }
        public override string GetRemoteAddress() { return m_oCtx.Request.RemoteEndPoint.Address.ToString(); }
        public override int GetRemotePort() { return m_oCtx.Request.RemoteEndPoint.Port; }
        public override string GetLocalAddress() { return m_oCtx.Request.LocalEndPoint.Address.ToString(); }
        public override int GetLocalPort() { return m_oCtx.Request.LocalEndPoint.Port; }
        public override string GetServerName() { return "127.0.0.1"; }
        public override string GetAppPath() { return HttpRuntime.AppDomainAppVirtualPath; }
        public override string GetAppPathTranslated() { return HttpRuntime.AppDomainAppPath; }
        // "/APFW/Page.aspx/Method" (a page method call) is the file "/APFW/Page.aspx" with path info "/Method".
        private int PathInfoStart()
        {
            var m = System.Text.RegularExpressions.Regex.Match(GetUriPath(), @"\.(aspx|asmx|ashx|axd)(?=/)", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
            return m.Success ? m.Index + m.Length : GetUriPath().Length;
        }
        public override string GetFilePath() { return GetUriPath().Substring(0, PathInfoStart()); }
        public override string GetFilePathTranslated() { return MapPath(GetFilePath()); }
        public override string GetPathInfo() { return GetUriPath().Substring(PathInfoStart()); }

        public override string MapPath(string virtualPath)
        {
            string app = HttpRuntime.AppDomainAppVirtualPath;
            string rel = virtualPath.StartsWith(app, StringComparison.OrdinalIgnoreCase) ? virtualPath.Substring(app.Length) : virtualPath;
            return Path.Combine(HttpRuntime.AppDomainAppPath, rel.TrimStart('/').Replace('/', Path.DirectorySeparatorChar));
        }

        public override string GetKnownRequestHeader(int index) { return m_oCtx.Request.Headers[GetKnownRequestHeaderName(index)]; }
        public override string GetUnknownRequestHeader(string name) { return m_oCtx.Request.Headers[name]; }

        public override string[][] GetUnknownRequestHeaders()
        {
            var list = new List<string[]>();
            foreach (string key in m_oCtx.Request.Headers.AllKeys)
                if (GetKnownRequestHeaderIndex(key) < 0) list.Add(new[] { key, m_oCtx.Request.Headers[key] });
            return list.ToArray();
        }

        public override byte[] GetPreloadedEntityBody() { return null; }
        public override bool IsEntireEntityBodyIsPreloaded() { return false; }
        public override int ReadEntityBody(byte[] buffer, int size) { return m_oCtx.Request.InputStream.Read(buffer, 0, size); }

        public override void SendStatus(int statusCode, string statusDescription)
        {
            m_oCtx.Response.StatusCode = statusCode;
            m_oCtx.Response.StatusDescription = statusDescription;
        }

        public override void SendKnownResponseHeader(int index, string value) { SendUnknownResponseHeader(GetKnownResponseHeaderName(index), value); }

        public override void SendUnknownResponseHeader(string name, string value)
        {
            if (m_bHeadersSent) return;
            if (string.Equals(name, "Content-Length", StringComparison.OrdinalIgnoreCase) ||
                string.Equals(name, "Transfer-Encoding", StringComparison.OrdinalIgnoreCase)) return;
            if (string.Equals(name, "Set-Cookie", StringComparison.OrdinalIgnoreCase)) m_oCtx.Response.Headers.Add(name, value);
            else m_oCtx.Response.Headers[name] = value;
        }

        public override void SendResponseFromMemory(byte[] data, int length) { m_oBody.Write(data, 0, length); }
        public override void SendResponseFromFile(string filename, long offset, long length)
        {
            using (var fs = File.OpenRead(filename)) { fs.Seek(offset, SeekOrigin.Begin); CopyTo(fs, length); }
        }
        public override void SendResponseFromFile(IntPtr handle, long offset, long length) { }

        private void CopyTo(Stream s, long length)
        {
            var buf = new byte[8192];
            int n;
            while (length > 0 && (n = s.Read(buf, 0, (int)Math.Min(buf.Length, length))) > 0) { m_oBody.Write(buf, 0, n); length -= n; }
        }

        public override void FlushResponse(bool finalFlush) { }

        public override void EndOfRequest()
        {
            m_bHeadersSent = true;
            try
            {
                m_oCtx.Response.ContentLength64 = m_oBody.Length;
                m_oBody.WriteTo(m_oCtx.Response.OutputStream);
                m_oCtx.Response.OutputStream.Close();
            }
            catch (Exception) { }
        }
    }
}
