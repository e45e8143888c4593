// Stand-in for the CRM host's web edition: the session log-on, the detail view (the current record's custom tabs
// as links) and the host's error page (Errors/Error.aspx?err=...).
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Web;
using System.Web.UI;
using Act.Web.Framework;
using Act.Web.Framework.Core.Layouts;
using DalraRel.SybeVel6.Plugin;
using DalraRel.SybeVel6.Plugin.BrowserTab;

namespace WebHost
{
    /// <summary>
    /// Each new web session logs an ACTSessionManager on with the --user, --password and --db
    /// settings, then stores it under the session ID and in session state. It then writes the --tab
    /// entries as browser-tab preferences, loads each DLL in bin that loads without error, and
    /// calls Init with that session on each concrete IWebPlugin class. DetailView takes the view
    /// from the query string, picks the matching record ID and layout type, and lists that record's
    /// custom tabs as HTML links. ErrorView shows the encoded err parameter.
    /// </summary>
    public class Global : HttpApplication
    {
        /// <summary>Each new web session is logged on to the sample database, then every IWebPlugin in bin gets Init.</summary>
        protected void Session_Start(object sender, EventArgs e)
        {
            var session = new ACTSessionManager();
            session.AppPath = HttpRuntime.AppDomainAppVirtualPath.TrimEnd('/') + "/";
            if (!session.LogOn(Host.Setting("--user", "Clara Hummel"), Host.Setting("--password", ""), Host.Setting("--db", Path.Combine(HttpRuntime.BinDirectory, "SampleDatabase.xml"))))
                throw new UnauthorizedAccessException("The web host could not log on to the database.");
            SessionStoreUtility.Add(Session.SessionID, session);
            Session["ACTSessionManager"] = session;
            SaveTabs(session);
            foreach (string dll in Directory.GetFiles(HttpRuntime.BinDirectory, "*.dll"))
            {
                Type[] types;
                try { types = Assembly.Load(AssemblyName.GetAssemblyName(dll)).GetTypes(); }
                catch (ReflectionTypeLoadException ex) { types = ex.Types.Where(t => t != null).ToArray(); }
                catch (Exception) { continue; }
                foreach (Type t in types.Where(t => typeof(IWebPlugin).IsAssignableFrom(t) && t.IsClass && !t.IsAbstract))
                    ((IWebPlugin)Activator.CreateInstance(t)).Init(session);
            }
        }

        /// <summary>
        /// What the desktop plug-in's BrowserTab settings would have stored: each "--tab Region|Name|URL[|NeededRole[|Enabled]]"
        /// becomes a tab
        /// (IDs 1, 2, ... per region) saved through 011's BrowserTabItem, and the region's ID list.
        /// </summary>
        private static void SaveTabs(ACTSessionManager session)
        {
            var fw = session.Framework;
            var prefs = new PrefManagerDB(ref fw);
            foreach (var region in Host.Tabs.Select(t => t.Split('|')).GroupBy(t => t[0]))
            {
                var actRegion = (ActGlobal.ActRegion)Enum.Parse(typeof(ActGlobal.ActRegion), region.Key, true);
                int id = 0;
                foreach (string[] tab in region)
                {
                    var item = new BrowserTabItem(fw) { ActRegion = (int)actRegion, ID = ++id, Name = tab[1], URL = tab[2], Enabled = tab.Length < 5 || bool.Parse(tab[4]) };
                    if (tab.Length > 3) item.NeededRole = int.Parse(tab[3]);
                    item.savePref(PrefManagerDB.SaveMode.SaveStandard, PrefOptionAttribute.SyncType.ALL_DATA);
                }
                string path = actRegion == ActGlobal.ActRegion.Company ? ResBrowserTab.constPrevPathBrowserTabCompany
                    : actRegion == ActGlobal.ActRegion.Group ? ResBrowserTab.constPrevPathBrowserTabGroup
                    : actRegion == ActGlobal.ActRegion.Opportunity ? ResBrowserTab.constPrevPathBrowserTabOpportunity
                    : ResBrowserTab.constPrevPathBrowserTabContact;
                prefs.PrefSetStringValue(path, "!<array>" + string.Join(",", Enumerable.Range(1, id)) + "</array>", fw.CurrentUser.ID, PrefOptionAttribute.PrefType.StandardPref);
            }
        }
    }

    /// <summary>The current record's detail view: its custom tabs as links (?view=ContactDetail|CompanyDetail|GroupDetail|OpportunityDetail).</summary>
    public class DetailView : Page
    {
        protected override void Render(HtmlTextWriter w)
        {
            var session = SessionStoreUtility.Get(Session.SessionID);
            if (!string.IsNullOrEmpty(Request.QueryString["view"])) session.CurrentView = Request.QueryString["view"];
            LayoutType type;
            string id;
            switch (session.CurrentView)
            {
                case "CompanyDetail": type = LayoutType.Account; id = session.Companies.CurrentCompanyID; break;
                case "GroupDetail": type = LayoutType.Team; id = session.Groups.CurrentGroupID; break;
                case "OpportunityDetail": type = LayoutType.Opportunity; id = session.Opportunities.CurrentOpportunityID; break;
                default: type = LayoutType.Contact; id = session.CurrentContactID; break;
            }
            w.Write("<html><head><title>{0}</title></head><body><h2>{0} {1}</h2><ul>", HttpUtility.HtmlEncode(session.CurrentView), HttpUtility.HtmlEncode(id));
            foreach (var tab in session.LayoutTabs.GetCustomTabs(type, session))
                w.Write("<li><a href=\"{0}\">{1}</a></li>", HttpUtility.HtmlAttributeEncode(tab.Value), HttpUtility.HtmlEncode(tab.Key));
            w.Write("</ul></body></html>");
        }
    }

    /// <summary>The host's error page.</summary>
    public class ErrorView : Page
    {
        protected override void Render(HtmlTextWriter w)
        {
            w.Write("<html><head><title>Error</title></head><body><h2>Error</h2><p>{0}</p></body></html>", HttpUtility.HtmlEncode(Request.QueryString["err"]));
        }
    }
}
