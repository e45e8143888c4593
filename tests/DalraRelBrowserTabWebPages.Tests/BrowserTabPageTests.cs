/*
 * xUnit tests that fetch the BrowserTab pages and page methods over HTTP from a host process
 * configured with a single contact tab, with one process for each test class. Each fixture keeps
 * one cookie session, so state such as the current contact list carries over between the tests of
 * a class.
 */
using System;
using System.IO;
using Xunit;

// 012's pages, fetched over HTTP on 127.0.0.1 from the web host stand-in, which logs the session on and runs
// 005's Init with one configured contact tab.
public class ContactTabHost : WebHostFixture
{
    /// <summary>
    /// With only Region|Name|URL, the tab gets no needed role and stays enabled, because SaveTabs
    /// reads parts 4 and 5 only when they are present.
    /// </summary>
    public ContactTabHost() : base("Contact|News|http://127.0.0.1:9/news?firm={!ACT.Contact.Company}") { }
}

public class BrowserTabPageTests : IClassFixture<ContactTabHost>
{
    private const string Page = "plugins/DalraRel/BrowserTab/";
    private readonly ContactTabHost m_oHost;

    public BrowserTabPageTests(ContactTabHost host) { m_oHost = host; }

    [Fact]
    public void TabFramesTheAddressBuiltFromTheCurrentContact()
    {
        string html = m_oHost.Fetch(Page + "BrowserTab.aspx?BrowserTabID=1");
        Assert.Contains("src=\"http://127.0.0.1:9/news?firm=Alt und Co\"", html);
        Assert.Contains("id=\"BT_ButtonFrameReload\"", html);
    }

    [Fact]
    public void UnknownTabGoesToTheErrorPage()
    {
        // Only tab ID 1 was configured for the contact region, so ID 7 is unknown.
        string html = m_oHost.Fetch(Page + "BrowserTab.aspx?BrowserTabID=7");
        Assert.Contains("There is no browser tab with id:", html);
        Assert.DoesNotContain("BT_FrameBrowser", html);
    }

    [Fact]
    public void ErrorPageShowsTitleAndMessageAndLogsIt()
    {
        string sMark = Guid.NewGuid().ToString("N");
        // %0A is a URL-encoded line feed, which the page is expected to render as <br />.
        string html = m_oHost.Fetch(Page + "ErrorPage.aspx?Title=Oops&Error=" + sMark + "%0Asecond");
        Assert.Contains("Oops", html);
        Assert.Contains(sMark + "<br />second", html);
        string sLog = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/WebHost/bin/Debug/site/App_Data/ErrorLog.txt");
        Assert.Contains(sMark, File.ReadAllText(sLog));

        html = m_oHost.Fetch(Page + "ErrorPage.aspx");
        Assert.Contains("A technical problem occurred.", html);
    }
}

public class PageMethodTests : IClassFixture<ContactTabHost>
{
    private readonly ContactTabHost m_oHost;

    public PageMethodTests(ContactTabHost host) { m_oHost = host; }

    [Fact]
    public void PageMethodsChangeTheSessionsCurrentList()
    {
        const string Methods = "plugins/DalraRel/BrowserTab/BrowserTab.aspx/";
        Assert.Contains(WebHostFixture.ContactA, m_oHost.Fetch("Default.aspx"));

        // A POST with a JSON body goes to the page method path; it replaces the current list with
        // contact B alone.
        m_oHost.Fetch(Methods + "SetCurrentEntityList", "{\"EntityIDs\":[\"" + WebHostFixture.ContactB + "\"],\"EntityType\":0}");
        Assert.Contains(WebHostFixture.ContactB, m_oHost.Fetch("Default.aspx"));

        // The lookup by contact A's company matches one record and returns the count 1 in the
        // ASP.NET "d" wrapper; it also makes contact A current again.
        Assert.Contains("{\"d\":1}", m_oHost.Fetch(Methods + "LookupEntities", "{\"lEntityType\":0,\"sField\":\"Company\",\"sValue\":\"Alt und Co\"}"));
        Assert.Contains(WebHostFixture.ContactA, m_oHost.Fetch("Default.aspx"));
    }
}
