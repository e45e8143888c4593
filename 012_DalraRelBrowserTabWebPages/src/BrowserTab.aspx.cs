/*
 * Hosts a configured browser tab in an iframe. On load it reads a numeric BrowserTabID from the
 * query string, finds that tab in the plugin's tab list for the session's current detail view, and
 * points the iframe at the tab's resolved URL; if that fails it transfers to ErrorPage with the
 * collected error text. Page_Load must run first because it caches the session manager that
 * TryGetTabSettingFromID and getAppPath read. The static page methods are a separate path for
 * script on the tab page: each resolves the session by session ID and replaces the current
 * contact, company, group or opportunity list, either from given IDs or from a field lookup.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Text.RegularExpressions;
using System.Security.Cryptography;
using DalraRel.BrowserTab.Web.Plugin;
using Act.Web.Framework;
using Act.Web.Framework.Core;
using Act.Shared.Collections;
using DalraRel.SybeVel6.Plugin;
using Act.Framework;
using BrowserTabItem = DalraRel.SybeVel6.Plugin.BrowserTab.BrowserTabItem;

#endregion

namespace DalraRel.BrowserTab.Web.Pages
{
    public class BrowserTab : System.Web.UI.Page
    {
        /// <summary>
        /// Resolved per request at the start of Page_Load and null until then, so
        /// TryGetTabSettingFromID and getAppPath must not run earlier.
        /// </summary>
        private ACTSessionManager m_oSession;
        /// <summary>
        /// Created in the constructor and kept for the whole request; each SetError call appends to
        /// the text rather than replacing it, and ShowError forwards the combined text.
        /// </summary>
        private ErrorHandler m_oError;

        protected System.Web.UI.HtmlControls.HtmlForm BT_form;
        protected System.Web.UI.WebControls.Button BT_ButtonTabReload;
        protected System.Web.UI.WebControls.Button BT_ButtonFrameReload;
        protected System.Web.UI.WebControls.Button BT_ButtonCancel;
        protected System.Web.UI.WebControls.Label BT_Label;
        /// <summary>
        /// The src attribute of this iframe receives URL once a tab has been matched.
        /// </summary>
        protected System.Web.UI.HtmlControls.HtmlIframe BT_FrameBrowser;

        private string sMessage = resBrowserTab.txtCancelMessage;

        public BrowserTab()
        {
            m_oError = new ErrorHandler();
        }

	    /// <summary>
	    /// Resolved address of the selected tab; it is reset to empty on every load and filled only
	    /// when a matching tab yields a URL without error.
	    /// </summary>
	    string _URL;
	    public string URL
	    {
		    get { return _URL; }
		    set { _URL = value; }
	    }

        bool _Refresh;
        /// <summary>
        /// Copied from the matched tab item together with RefreshTyp; it stays false, and
        /// RefreshTyp stays 0, when no tab matches.
        /// </summary>
        public bool Refresh
        {
            get { return _Refresh; }
            set { _Refresh = value; }
        }

        int _RefreshTyp;
        public int RefreshTyp
        {
            get { return _RefreshTyp; }
            set { _RefreshTyp = value; }
        }

        protected void Page_Load(object sender, EventArgs e)
	    {
            // Looked up by the ASP.NET session ID; this must come before TryGetTabSettingFromID,
            // which reads the plugin object and the current view from this session.
            m_oSession = SessionStoreUtility.Get(HttpContext.Current.Session.SessionID);

            // Button and label captions come from the resource class; the reload and cancel texts
            // are also rendered as data-message attributes on their buttons.
            BT_ButtonTabReload.Text = resBrowserTab.txtReloadTab;
            BT_ButtonFrameReload.Text = resBrowserTab.txtReloadPage;
            BT_ButtonFrameReload.Attributes["data-message"] = resBrowserTab.txtReloadingPage;
            BT_ButtonCancel.Text = resBrowserTab.txtCancel;
            BT_ButtonCancel.Attributes["data-message"] = resBrowserTab.txtCancelMessage;
            BT_Label.Text = resBrowserTab.txtReloadingTab;

            // Explicit defaults, so a failed lookup leaves an empty URL, type 0 and no refresh.
            URL = string.Empty;
            RefreshTyp = 0;
            Refresh = false;

            string sTabID = string.Empty;

            sTabID = Request.QueryString["BrowserTabID"];

            // A missing or empty ID short-circuits, so no lookup runs and the error is formatted
            // with that empty value. When the lookup itself fails, its own error is already
            // recorded and the no-tab message is appended after it, so ErrorPage receives both
            // lines.
            if (!string.IsNullOrEmpty(sTabID) && TryGetTabSettingFromID(sTabID))
            {
                // Reached only with a matched tab; URL is then either the in-app form or the
                // item's final URL.
                BT_FrameBrowser.Attributes["src"] = URL;
            }
            else
            {
                m_oError.SetError(resBrowserTab.errThereIsNoBrowserTabWithIDX, sTabID);
                // ShowError hands the request over to ErrorPage through Server.Transfer, so
                // processing of this page ends there.
                ShowError();
            }
		}

        /// <summary>
        /// Finds the tab with the given ID in the list for the session's current view and stores
        /// its URL and refresh settings in the page properties. It returns false with a recorded
        /// error when the plugin object cannot be read, the ID is not an integer, or the tab item
        /// reports an error while building its URL. It returns false with nothing recorded when the
        /// view is not one of the four detail views or no tab carries the ID.
        /// </summary>
        private bool TryGetTabSettingFromID(string id)
        {
            int index;
            int iID;

            BrowserTabManager oPluginObject;

            // Key under which the plugin's manager object is stored in the ACT session.
            string cPluginTypeName = "DalraRel.BrowserTab.Web.Plugin";

            // Both a failing session indexer and a stored object of another type land in the
            // catch, which records the key name and ends the lookup with false.
            try
            {
                oPluginObject = (BrowserTabManager)m_oSession.ACTSession[cPluginTypeName];
            }
            catch (Exception exp)
            {
                m_oError.SetError(exp, resBrowserTab.errAnErrorOccurredWhileGettingSessionObjectX, cPluginTypeName);
                return false;
            }

            // Example: "12" parses to 12, while "12a" fails and records the conversion error
            // together with the raw text.
            if (!int.TryParse(id, out iID))
            {
                m_oError.SetError(resBrowserTab.errUnableToConvertIDXToInteger, id);
                return false;
            }

            // Every case follows the same pattern on its own list. The first item whose ID matches
            // wins, so a later item with the same ID is never reached, and an empty list simply
            // breaks out to the final return false.
            switch (m_oSession.CurrentView)
            {
                case "ContactDetail":
                    List<BrowserTabItem> oConTabs = oPluginObject.OContactBrowserTabList;

                    for (index = 0; index <= oConTabs.Count - 1; index++)
                    {
                        if (oConTabs[index].ID == iID)
                        {

                            // Tab URLs starting with the configured prefix are served from inside
                            // the application as app path + constKundenInfo + stored URL; with no
                            // AppPath in the session this begins with /APFW/. Any other URL is
                            // built by the item from the current contact's ID.
                            if (oConTabs[index].URL.StartsWith(resBrowserTab.constKundenInfoUrlPrefix))
                                URL = getAppPath() + resBrowserTab.constKundenInfo + oConTabs[index].URL;
                            else
                            {
                                // Guid.Parse throws FormatException if the current contact ID is
                                // not a GUID, and nothing here catches it. The item reports its
                                // own problems through its ErrorManager, whose message is copied
                                // into this page's handler before returning false.
                                URL = oConTabs[index].getFinalURL(Guid.Parse(m_oSession.CurrentContactID));
                                if (oConTabs[index].ErrorManager.HasAnError)
                                {
                                    m_oError.SetError(oConTabs[index].ErrorManager.ErrorMessage);
                                    return false;
                                }
                            }

                            // The settings are copied only after a URL was produced without error.
                            RefreshTyp = oConTabs[index].RefreshType;
                            Refresh = oConTabs[index].Refresh;

                            return true;
                        }
                    }

                    break;

                // Same steps as the contact case, keyed by the current company ID.
                case "CompanyDetail":
                    List<BrowserTabItem> oCompTabs = oPluginObject.OCompanyBrowserTabList;

                    for (index = 0; index <= oCompTabs.Count - 1; index++)
                    {
                        if (oCompTabs[index].ID == iID)
                        {

                            if (oCompTabs[index].URL.StartsWith(resBrowserTab.constKundenInfoUrlPrefix))
                                URL = getAppPath() + resBrowserTab.constKundenInfo + oCompTabs[index].URL;
                            else
                            {
                                URL = oCompTabs[index].getFinalURL(Guid.Parse(m_oSession.Companies.CurrentCompanyID));
                                if (oCompTabs[index].ErrorManager.HasAnError)
                                {
                                    m_oError.SetError(oCompTabs[index].ErrorManager.ErrorMessage);
                                    return false;
                                }
                            }

                            RefreshTyp = oCompTabs[index].RefreshType;
                            Refresh = oCompTabs[index].Refresh;

                            return true;
                        }
                    }
                    break;

                // Same steps, keyed by the current group ID.
                case "GroupDetail":
                    List<BrowserTabItem> oGroupTabs = oPluginObject.OGroupBrowserTabList;

                    for (index = 0; index <= oGroupTabs.Count - 1; index++)
                    {
                        if (oGroupTabs[index].ID == iID)
                        {
                            if (oGroupTabs[index].URL.StartsWith(resBrowserTab.constKundenInfoUrlPrefix))
                                URL = getAppPath() + resBrowserTab.constKundenInfo + oGroupTabs[index].URL;
                            else
                            {
                                URL = oGroupTabs[index].getFinalURL(Guid.Parse(m_oSession.Groups.CurrentGroupID));
                                if (oGroupTabs[index].ErrorManager.HasAnError)
                                {
                                    m_oError.SetError(oGroupTabs[index].ErrorManager.ErrorMessage);
                                    return false;
                                }
                            }

                            RefreshTyp = oGroupTabs[index].RefreshType;
                            Refresh = oGroupTabs[index].Refresh;

                            return true;
                        }
                    }
                    break;

                // Same steps, keyed by the current opportunity ID.
                case "OpportunityDetail":
                    List<BrowserTabItem> oOppTabs = oPluginObject.OOpportunityBrowserTabList;

                    for (index = 0; index <= oOppTabs.Count - 1; index++)
                    {
                        if (oOppTabs[index].ID == iID)
                        {
                            if (oOppTabs[index].URL.StartsWith(resBrowserTab.constKundenInfoUrlPrefix))
                                URL = getAppPath() + resBrowserTab.constKundenInfo + oOppTabs[index].URL;
                            else
                            {
                                URL = oOppTabs[index].getFinalURL(Guid.Parse(m_oSession.Opportunities.CurrentOpportunityID));
                                if (oOppTabs[index].ErrorManager.HasAnError)
                                {
                                    m_oError.SetError(oOppTabs[index].ErrorManager.ErrorMessage);
                                    return false;
                                }
                            }

                            RefreshTyp = oOppTabs[index].RefreshType;
                            Refresh = oOppTabs[index].Refresh;

                            return true;
                        }
                    }
                    break;
            }

            // Reached for any other view, or when no item in the chosen list has the ID.
            return false;

        }

        #region KISysManager-Methoden/Properties/Enums

        /// <summary>
        /// ACT! entity type to manipulate in functions like SetCurrentEntityList or LookupEntities.
        /// </summary>
        public enum ACTEntityType
        {
            /// <summary>
            /// Each value selects one branch in the three methods below; a numeric value outside
            /// these four matches no case, so no list changes and no descriptor is found.
            /// </summary>
            Contact,
            Group,
            Company,
            Opportunity
        }

        /// <summary>
        /// Method for JavaScript interaction on browser tab page.
        /// </summary>
        /// <param name="EntityIDs">List of entities to put into global ACT! list objects.</param>
        /// <param name="EntityType">ACT! entity type to fill ACT! global lists.</param>
        [System.Web.Services.WebMethod(EnableSession = true)]
        public static void SetCurrentEntityList(string[] EntityIDs, ACTEntityType EntityType)
        {
            // Page methods are static and have no page instance, so the ACT session is resolved
            // again from the session that EnableSession makes available.
            ACTSessionManager oSession = SessionStoreUtility.Get(HttpContext.Current.Session.SessionID);
            // The array has exactly EntityIDs.Length slots. Each string must be a GUID, otherwise
            // new Guid throws FormatException before the switch and no list is changed.
            Guid[] oIDList = new Guid[EntityIDs.Length - 1 + 1];

            for (int i = 0; i <= EntityIDs.Length - 1; i++)
                oIDList[i] = new Guid(EntityIDs[i]);

            // Each case loads the entities by ID and makes them the current list, passing a lookup
            // built from that same list. An EntityType value with no case leaves every list
            // untouched.
            switch (EntityType)
            {
                case ACTEntityType.Contact:
                    Act.Framework.Contacts.ContactList oContactList = (oSession.Framework.Contacts.GetContactsByID(null, oIDList));
                    oSession.Contacts.SetCurrentContactList(oContactList, oSession.Framework.Lookups.LookupContacts(oContactList));
                    break;

                case ACTEntityType.Company:
                    Act.Framework.Companies.CompanyList oCompanyList = (oSession.Framework.Companies.GetCompaniesByID(null, oIDList));
                    oSession.Companies.SetCurrentCompanyList(oCompanyList, oSession.Framework.Lookups.LookupCompanies(oCompanyList));
                    break;

                case ACTEntityType.Group:
                    Act.Framework.Groups.GroupList oGroupList = (oSession.Framework.Groups.GetGroupsByID(null, oIDList));
                    oSession.Groups.SetCurrentGroupList(oGroupList, oSession.Framework.Lookups.LookupGroups(oGroupList));
                    break;

                case ACTEntityType.Opportunity:
                    Act.Framework.Opportunities.OpportunityList oOpportunityList = (oSession.Framework.Opportunities.GetOpportunitiesByID(null, oIDList));
                    oSession.Opportunities.SetCurrentOpportunityList(oOpportunityList, oSession.Framework.Lookups.LookupOpportunities(oOpportunityList));
                    break;
            }
        }

        /// <summary>
        /// Performs a lookup on ACT! entities depending on specified entity type. Method for JavaScript interaction on browser tab page.
        /// </summary>
        /// <param name="lEntityType">ACT! entity type to perform lookup.</param>
        /// <param name="sField">Dataname to perform lookup upon.</param>
        /// <param name="sValue">Field value to lookup for.</param>
        /// <returns>Results counts.</returns>
        [System.Web.Services.WebMethod(EnableSession = true)]
        public static int LookupEntities(ACTEntityType lEntityType, string sField, string sValue)
        {
            ACTSessionManager oSession = SessionStoreUtility.Get(HttpContext.Current.Session.SessionID);
            Act.Framework.MutableEntities.MutableEntityFieldDescriptor oMutableEntityField;

            // The same operator is used for all four entity types.
            Act.Framework.Lookups.OperatorEnum lOperator = (Act.Framework.Lookups.OperatorEnum)3;
            int iResultCount = 0;

            // The field is matched by display name, ignoring case; an unknown name throws here
            // with the name in the message, before any list is changed.
            oMutableEntityField = GetFieldDescriptorFromDisplayName(lEntityType, sField);

            if (oMutableEntityField == null)
                throw new Exception(string.Format(resBrowserTab.errUnableToFindFieldX, sField));

            // Each case runs a replace lookup for sValue on the field and reads the resulting
            // entities. Only when both the lookup and the list are non-null does the list become
            // current. The count returned is that list's size, so 0 can mean either no match or no
            // list.
            switch (lEntityType)
            {
                case ACTEntityType.Contact:
                    Act.Framework.Lookups.ContactLookup oContactLookup = null;
                    Act.Framework.Contacts.ContactList oContactList = null;
                    oContactLookup = oSession.Framework.Lookups.LookupContactsReplace(sValue, lOperator, oMutableEntityField, true, true);
                    if (oContactLookup != null)
                        oContactList = oContactLookup.GetContacts(null);

                    if (oContactList != null)
                    {
                        oSession.Contacts.SetCurrentContactList(oContactList, oContactLookup);
                        iResultCount = oContactList.Count;
                    }
                    break;

                case ACTEntityType.Group:
                    Act.Framework.Lookups.GroupLookup oGroupLookup = null;
                    Act.Framework.Groups.GroupList oGroupList = null;
                    oGroupLookup = oSession.Framework.Lookups.LookupGroupsReplace(sValue, lOperator, oMutableEntityField);
                    if (oGroupLookup != null)
                        oGroupList = oGroupLookup.GetGroups(null);

                    if (oGroupList != null)
                    {
                        oSession.Groups.SetCurrentGroupList(oGroupList, oGroupLookup);
                        iResultCount = oGroupList.Count;
                    }
                    break;

                case ACTEntityType.Company:
                    Act.Framework.Lookups.CompanyLookup oCompanyLookup = null;
                    Act.Framework.Companies.CompanyList oCompanyList = null;
                    oCompanyLookup = oSession.Framework.Lookups.LookupCompaniesReplace(sValue, lOperator, oMutableEntityField);
                    if (oCompanyLookup != null)
                        oCompanyList = oCompanyLookup.GetCompanies(null);

                    if (oCompanyList != null)
                    {
                        oSession.Companies.SetCurrentCompanyList(oCompanyList, oCompanyLookup);
                        iResultCount = oCompanyList.Count;
                    }
                    break;

                case ACTEntityType.Opportunity:
                    Act.Framework.Lookups.OpportunityLookup oOpportunityLookup = null;
                    Act.Framework.Opportunities.OpportunityList oOpportunityList = null;
                    oOpportunityLookup = oSession.Framework.Lookups.LookupOpportunitiesReplace(sValue, lOperator, oMutableEntityField);
                    if (oOpportunityLookup != null)
                        oOpportunityList = oOpportunityLookup.GetOpportunities(null);

                    if (oOpportunityList != null)
                    {
                        oSession.Opportunities.SetCurrentOpportunityList(oOpportunityList, oOpportunityLookup);
                        iResultCount = oOpportunityList.Count;
                    }
                    break;
            }

            // Also 0 for an EntityType value with no case.
            return iResultCount;
        }

        /// <summary>
        /// Gets the MutableEntityFieldDescriptor from a specified entity for a display field name (ex. converts "BirthDate" to "Birthday").
        /// </summary>
        /// <param name="DisplayFieldName">The display name of the field (ex. "Birthday").</param>
        /// <returns>The MutableEntityFieldDescriptor.</returns>
        public static Act.Framework.MutableEntities.MutableEntityFieldDescriptor GetFieldDescriptorFromDisplayName(ACTEntityType sEntityType, string DisplayFieldName)
        {
            ACTSessionManager oSession = SessionStoreUtility.Get(HttpContext.Current.Session.SessionID);
            Act.Framework.MutableEntities.MutableEntityFieldDescriptor[] oDescriptors = null;

            // Each entity type supplies its own descriptor array; an unknown type returns null,
            // which LookupEntities turns into its unable-to-find-field exception.
            switch (sEntityType)
            {
                case ACTEntityType.Contact:
                    oDescriptors = oSession.Framework.Contacts.GetMutableEntityFieldDescriptors();
                    break;

                case ACTEntityType.Company:
                    oDescriptors = oSession.Framework.Companies.GetMutableEntityFieldDescriptors();
                    break;

                case ACTEntityType.Group:
                    oDescriptors = oSession.Framework.Groups.GetMutableEntityFieldDescriptors();
                    break;

                case ACTEntityType.Opportunity:
                    oDescriptors = oSession.Framework.Opportunities.GetMutableEntityFieldDescriptors();
                    break;

                default:
                    return null;
            }

            int i;

            // Linear search with case-insensitive string.Compare that returns the first descriptor
            // whose DisplayName matches; for example, "birthday" matches a DisplayName of
            // "Birthday".
            for (i = 0; i <= oDescriptors.Length - 1; i++)
            {
                if (string.Compare(DisplayFieldName, oDescriptors[i].DisplayName, true) == 0)
                    return oDescriptors[i];
            }

            return null;
        }

        #endregion

        /// <summary>
        /// Forwards to ShowError, which chooses the ErrorPage address from whatever the handler has
        /// collected.
        /// </summary>
        private void BrowserTab_Error(object sender, EventArgs e)
        {
            ShowError();
        }

        #region Fehlerbehandlung

        /// <summary>
        /// Zeigt eine Fehlerseite an
        /// </summary>
        private void ShowError()
        {
            // With a message, the URL-encoded text goes to ErrorPage as the Error query value and
            // the form and query data are kept. Without one, ErrorPage is opened plain and falls
            // back to the server's last exception.
            if (m_oError != null && !string.IsNullOrEmpty(m_oError.ErrorMessage))
                Server.Transfer("ErrorPage.aspx?Error=" + HttpContext.Current.Server.UrlEncode(m_oError.ErrorMessage), true);
            else
                Server.Transfer("ErrorPage.aspx", false);
        }

        private string getAppPath()
        {
            // Uses /APFW/ when the session has no application path; the result prefixes in-app tab
            // URLs in TryGetTabSettingFromID.
            if (string.IsNullOrEmpty(m_oSession.AppPath))
            {
                return "/APFW/";
            }
            return m_oSession.AppPath;
        }

        #endregion
    }
}
