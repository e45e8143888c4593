/*
 * Test fixture that runs the host executable under mono as a child process and reads the base URL
 * it prints. It then sends requests with one shared cookie container, so all fetches join one
 * ASP.NET session. The constructor writes a two-contact XML database into a temp folder of its
 * own, picks a free loopback port, and passes the database, the user and the tab specs on the
 * command line. Dispose kills the process and deletes the temp folder.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;

// Starts the web host stand-in (stubs/WebHost) on 127.0.0.1 over a small database of its own, with the given
// BrowserTab tabs, and fetches pages within one web session (cookie).
public class WebHostFixture : IDisposable
{
    public const string ContactA = "11111111-1111-1111-1111-111111111111";
    public const string ContactB = "22222222-2222-2222-2222-222222222222";
    public readonly string BaseUrl;
    /// <summary>
    /// Unique for each instance, so separate fixtures get separate databases, temp folders and
    /// registry folders.
    /// </summary>
    public readonly string TempDir = Path.Combine(Path.GetTempPath(), "webhost-" + Guid.NewGuid().ToString("N"));
    private readonly Process m_oProcess;
    private readonly CookieContainer m_oCookies = new CookieContainer();

    public WebHostFixture() : this(new string[0]) { }

    protected WebHostFixture(params string[] tabs)
    {
        string root = AppDomain.CurrentDomain.BaseDirectory;
        while (!File.Exists(Path.Combine(root, "Directory.Build.props"))) root = Path.GetDirectoryName(root.TrimEnd('/'));
        Directory.CreateDirectory(Path.Combine(TempDir, "tmp"));
        string db = Path.Combine(TempDir, "db.xml");
        File.WriteAllText(db, "<Database name=\"WebTest\" server=\"127.0.0.1\"><User id=\"33333333-3333-3333-3333-333333333333\" name=\"Web\" role=\"Administrator\" password=\"\" />" +
            "<Region name=\"Contact\"><Field name=\"CONTACT\" display=\"Contact\" /><Field name=\"COMPANYNAME\" display=\"Company\" />" +
            "<Record id=\"" + ContactA + "\"><V f=\"CONTACT\">Anna Alt</V><V f=\"COMPANYNAME\">Alt und Co</V></Record>" +
            "<Record id=\"" + ContactB + "\"><V f=\"CONTACT\">Bernd Berg</V><V f=\"COMPANYNAME\">Berg GmbH</V></Record></Region></Database>");
        // Binding port 0 makes the OS pick a free loopback port; the listener is then stopped so
        // the host can bind that port.
        var l = new TcpListener(IPAddress.Loopback, 0);
        l.Start();
        int port = ((IPEndPoint)l.LocalEndpoint).Port;
        l.Stop();
        var args = new StringBuilder(string.Format("\"{0}\" --port {1} --db \"{2}\" --user Web", Path.Combine(root, "stubs/WebHost/bin/Debug/WebHost.exe"), port, db));
        foreach (string t in tabs) args.AppendFormat(" --tab \"{0}\"", t);
        var psi = new ProcessStartInfo("mono", args.ToString()) { UseShellExecute = false, RedirectStandardOutput = true };
        psi.EnvironmentVariables["MONO_MANAGED_WATCHER"] = "disabled";
        psi.EnvironmentVariables["MONO_IOMAP"] = "all";
        psi.EnvironmentVariables["TMPDIR"] = Path.Combine(TempDir, "tmp");
        psi.EnvironmentVariables["MONO_REGISTRY_PATH"] = Path.Combine(TempDir, "registry");
        // Called from the base constructor, so an override runs before the subclass's constructor
        // body; it can rely on TempDir and the other base fields.
        SetEnvironment(psi.EnvironmentVariables);
        m_oProcess = Process.Start(psi);
        // The host prints its base URL as its first output line. If that line has not arrived
        // after 60 seconds, the process is killed and the constructor throws.
        var line = m_oProcess.StandardOutput.ReadLineAsync();
        if (!line.Wait(60000)) { Dispose(); throw new TimeoutException("web host did not start"); }
        BaseUrl = line.Result;
    }

    /// <summary>More environment for the web host, set before it starts.</summary>
    protected virtual void SetEnvironment(System.Collections.Specialized.StringDictionary env) { }

    /// <summary>The files the web host has open (its /proc fd links).</summary>
    public string OpenFiles()
    {
        using (var ls = Process.Start(new ProcessStartInfo("ls", "-l /proc/" + m_oProcess.Id + "/fd") { UseShellExecute = false, RedirectStandardOutput = true }))
            return ls.StandardOutput.ReadToEnd();
    }

    /// <summary>GET (or POST with a JSON body, as a page method call) within the fixture's web session.</summary>
    public string Fetch(string path, string json = null)
    {
        // Paths that do not start with http are taken relative to BaseUrl, which ends in a slash.
        var req = (HttpWebRequest)WebRequest.Create(path.StartsWith("http") ? path : BaseUrl + path);
        req.CookieContainer = m_oCookies;
        req.Timeout = 60000;
        if (json != null)
        {
            req.Method = "POST";
            req.ContentType = "application/json; charset=utf-8";
            byte[] body = Encoding.UTF8.GetBytes(json);
            using (var s = req.GetRequestStream()) s.Write(body, 0, body.Length);
        }
        try
        {
            using (var resp = req.GetResponse()) using (var r = new StreamReader(resp.GetResponseStream())) return r.ReadToEnd();
        }
        catch (WebException ex) when (ex.Response != null)
        {
            using (var r = new StreamReader(ex.Response.GetResponseStream())) return r.ReadToEnd();
        }
    }

    public void Dispose()
    {
        try { if (!m_oProcess.HasExited) m_oProcess.Kill(); m_oProcess.WaitForExit(5000); } catch (Exception) { }
        try { Directory.Delete(TempDir, true); } catch (Exception) { }
    }
}
