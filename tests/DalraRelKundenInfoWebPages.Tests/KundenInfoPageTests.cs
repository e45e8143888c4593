/*
 * xUnit tests for the KundenInfo page, fetched over HTTP from host processes started by
 * WebHostFixture. One host has the default definitions. The other is SqlCommandHost, whose
 * single-page definition file holds only the SQL connection string command. The tests check
 * rendered fields, rewritten links, page-method parameters, error messages and the closing of the
 * SQL connection.
 */
using System.IO;
using Xunit;

// 013's KundenInfo page, fetched over HTTP on 127.0.0.1 from the web host stand-in; the KundenInfo4 stand-in
// builds the page from its definition file (kunden://contact).
public class KundenInfoPageTests : IClassFixture<WebHostFixture>
{
    private const string Page = "plugins/DalraRel/KundenInfo/KundenInfo.aspx";
    private readonly WebHostFixture m_oHost;

    public KundenInfoPageTests(WebHostFixture host) { m_oHost = host; }

    [Fact]
    public void PageIsBuiltFromTheCurrentRecordWithItsLinksRewritten()
    {
        string html = m_oHost.Fetch(Page + "?kiurl=kunden://contact");
        Assert.Contains("<h1>Alt und Co</h1>", html);
        Assert.Contains("Contact: Anna Alt (" + WebHostFixture.ContactA + "), user Web", html);
        Assert.Contains("src=\"ResourceHTML/kundeninfo.js\"", html);
        Assert.Contains("href=\"ResourceHTML/kundeninfo.css\"", html);
        Assert.Contains("doCmdGotoURL('history','KundenInfo.aspx?kiurl=kunden://history','_self')", html);
        // No KI_* files may remain in the host's TMPDIR, which the fixture set to this tmp folder.
        Assert.Empty(Directory.GetFiles(Path.Combine(m_oHost.TempDir, "tmp"), "KI_*"));
    }

    [Fact]
    public void ParametersSetByThePageMethodFillThePage()
    {
        Assert.Contains("Color: blue", m_oHost.Fetch(Page + "?kiurl=kunden://contact"));
        // The value set here is expected both from the getter and on the next page load in the
        // same cookie session.
        m_oHost.Fetch(Page + "/SetKIParameter", "{\"sName\":\"Color\",\"sValue\":\"red\"}");
        Assert.Contains("{\"d\":\"red\"}", m_oHost.Fetch(Page + "/GetKIParameter", "{\"sName\":\"Color\"}"));
        Assert.Contains("Color: red", m_oHost.Fetch(Page + "?kiurl=kunden://contact"));
    }

    [Fact]
    public void ErrorsGoToTheHostsErrorPage()
    {
        Assert.Contains("Unknown KIUrl", m_oHost.Fetch(Page + "?kiurl=kunden://nothing"));
        // Switching the session to the company detail view makes the contact page unfit. The
        // finally block restores the contact view so that later tests in the class start from it.
        m_oHost.Fetch("Default.aspx?view=CompanyDetail");
        try
        {
            Assert.Contains("does not fit to the current ACT View", m_oHost.Fetch(Page + "?kiurl=kunden://contact"));
        }
        finally { m_oHost.Fetch("Default.aspx?view=ContactDetail"); }
    }
}

// A page with the SQL connection string command, on a web host that writes its SQL tables (WebTest.sqlite).
public class SqlCommandHost : WebHostFixture
{
    /// <summary>
    /// Writes the definition file before the host starts and points both environment variables into
    /// the fixture's own temp folder.
    /// </summary>
    protected override void SetEnvironment(System.Collections.Specialized.StringDictionary env)
    {
        File.WriteAllText(Path.Combine(TempDir, "ki.xml"), "<kundeninfo><page url=\"kunden://sql\"><![CDATA[<p>[[ACT7SQLConnectionString]]</p>]]></page></kundeninfo>");
        env["KUNDENINFO4_DEFINITIONS"] = Path.Combine(TempDir, "ki.xml");
        env["DATASTANDIN_SQLSERVER_DIR"] = TempDir;
    }
}

public class KundenInfoSqlTests : IClassFixture<SqlCommandHost>
{
    private readonly SqlCommandHost m_oHost;

    public KundenInfoSqlTests(SqlCommandHost host) { m_oHost = host; }

    [Fact]
    public void SqlConnectionStringCommandClosesItsConnection()
    {
        for (int i = 0; i < 3; i++)
            Assert.Contains("Provider=SQLOLEDB;Data Source=127.0.0.1;Initial Catalog=WebTest;", m_oHost.Fetch("plugins/DalraRel/KundenInfo/KundenInfo.aspx?kiurl=kunden://sql"));
        // After three fetches, the host's open file descriptors must not include the SQL database
        // file, which shows that each request closed its connection.
        Assert.DoesNotContain("WebTest.sqlite", m_oHost.OpenFiles());
    }
}
