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
        Assert.Empty(Directory.GetFiles(Path.Combine(m_oHost.TempDir, "tmp"), "KI_*"));
    }

    [Fact]
    public void ParametersSetByThePageMethodFillThePage()
    {
        Assert.Contains("Color: blue", m_oHost.Fetch(Page + "?kiurl=kunden://contact"));
        m_oHost.Fetch(Page + "/SetKIParameter", "{\"sName\":\"Color\",\"sValue\":\"red\"}");
        Assert.Contains("{\"d\":\"red\"}", m_oHost.Fetch(Page + "/GetKIParameter", "{\"sName\":\"Color\"}"));
        Assert.Contains("Color: red", m_oHost.Fetch(Page + "?kiurl=kunden://contact"));
    }

    [Fact]
    public void ErrorsGoToTheHostsErrorPage()
    {
        Assert.Contains("Unknown KIUrl", m_oHost.Fetch(Page + "?kiurl=kunden://nothing"));
        m_oHost.Fetch("Default.aspx?view=CompanyDetail");
        try
        {
            Assert.Contains("does not fit to the current ACT View", m_oHost.Fetch(Page + "?kiurl=kunden://contact"));
        }
        finally { m_oHost.Fetch("Default.aspx?view=ContactDetail"); }
    }
}
