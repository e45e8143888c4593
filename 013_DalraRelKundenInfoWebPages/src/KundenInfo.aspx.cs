/*
 * Renders a page for the kiurl query parameter in four steps. A KundenInfo4.KIServer COM object
 * lists the commands that URL needs. Each command is resolved against the current Act session:
 * entity fields, user details, database settings or session-stored parameters. A KundenInfoTask
 * then turns URL, commands and values into a temporary HTML file within a configurable timeout,
 * which is streamed to the response with script, stylesheet and doCmdGotoURL references rewritten,
 * then deleted. Page_Load drives this after Initialize fills the shared fields, and every failure
 * goes through SetError, which cancels the task, releases the COM object and transfers to the
 * error page.
 */
using System;
using System.IO;
using System.Web.UI;
using System.Web.SessionState;
using System.Web.Security;
using System.Runtime.InteropServices;

using System.Data;
using System.Configuration;
using System.Text.RegularExpressions;
using System.Text;
using System.Web;

using KundenInfo4;

using Act.Web.Framework;
using Act.Web.Framework.Core;
using Act.Shared.Collections;
using Act.Framework;
using Act.Framework.Contacts;
using Act.Framework.Companies;
using Act.Framework.Groups;
using Act.Framework.Licences;
using Act.Framework.History;
using Act.Framework.Teams;
using Act.Framework.Users;
using Act.Framework.MutableEntities;

using DalraRel.ACTRemote;
using DalraRel.BrowserTab.Web.Plugin;

namespace DalraRel.KundenInfo.Web.Pages
{
  public partial class KundenInfo : Page
  {
    /// <summary>
    /// COM object that supplies the command list; released with Marshal.ReleaseComObject in
    /// SetError or Page_Unload, whichever runs first, and nulled so it is not released twice.
    /// </summary>
    private KundenInfo4.KIServer m_oKIServer = null;
    /// <summary>
    /// Commands split on "||"; GetCommandsValues produces values in the same order, so positions
    /// pair up.
    /// </summary>
    private string[] m_aCommands = null;
    private string m_sCommandValues = null;
    /// <summary>
    /// Raw "||"-separated command string as returned by the server; empty when the call failed.
    /// </summary>
    private string m_sCommands = null;

    /// <summary>
    /// Replaced by the session's framework in Initialize when a session is found.
    /// </summary>
    private Act.Framework.ActFramework oActfwk = new Act.Framework.ActFramework();

    private Act.Web.Framework.ACTSessionManager oSession;

    /// <summary>
    /// Matches a script line with src= or a link line with href=; the lazy Link group stops where
    /// the file name ending in js or css begins, so for src="scripts/app.js" Link is scripts/.
    /// </summary>
    private string m_PathReg = @"(^\s*<script\s+.*src=[""'](?<Link>.+?)([\w_-]+\.)*js.*$)|(^\s*<link\s+.*href=[""'](?<Link>.+?)([\w_-]+\.)*css.*$)";
    private DalraRel.BrowserTab.Web.Plugin.RegExpManager m_PathAnalyser = null;

    /// <summary>
    /// Matches doCmdGotoURL('name','target',...) with Link holding the second argument, for example
    /// page.htm, and requires at least one character after its closing quote.
    /// </summary>
    private string m_CmdReg = @"doCmdGotoURL+\('\w+\','(?<Link>.+?)([\w_-]+\.)*\'.+$";
    private DalraRel.BrowserTab.Web.Plugin.RegExpManager m_CmdAnalyser = null;

    private string m_request = null;

    /// <summary>
    /// Background task that builds the temp HTML file; set to null once cancelled so later cleanup
    /// skips it.
    /// </summary>
    private DalraRel.BrowserTab.Web.Plugin.KundenInfoTask m_kiTask = null;

    //default timeout in ms
    private int KiTimeOutLimit = 120000;

    /// <summary>
    /// Order matters: Initialize must fill the session, server and task before the commands are
    /// fetched, and values are computed before CreateTempfile passes them on.
    /// </summary>
    protected void Page_Load(object sender, EventArgs e)
    {
      Initialize();

      //get timeout from web.config
      try
      {
        // The setting is in seconds: "30" gives 30000 ms; a missing or non-numeric value leaves
        // TryParse at 0, so the 120000 default is restored.
        if (!Int32.TryParse(ConfigurationManager.AppSettings["KundenInfoTaskTimeOut"], out KiTimeOutLimit)) KiTimeOutLimit = 120000;
        else KiTimeOutLimit *= 1000; // time value is in seconds
      }
      catch (Exception exceptionToWorkaroundJIT_TSE_Error)
      {
        SetError("An error occurred while getting KundenInfoTaskTimeOut value from web.config." + Environment.NewLine + exceptionToWorkaroundJIT_TSE_Error.Message);
      }

      //set timeout to min 2s max 5min
      KiTimeOutLimit = Math.Min(Math.Max(2000, KiTimeOutLimit), 300000);

      Title = resKundenInfo.txtProductDisplayName;

      // An absent or empty kiurl parameter means there is nothing to render.
      m_request = ParseRequest();
      //KIURL does not exist
      if (String.IsNullOrEmpty(m_request)) SetError(resKundenInfo.txtInvalidKIUrl);
      else
      {
        m_aCommands = GetCommands();

        // m_sCommands is set by GetCommands; when it is empty no values are resolved.
        if (String.IsNullOrEmpty(m_sCommands)) m_sCommandValues = String.Empty;
        else m_sCommandValues = GetCommandsValues(m_aCommands);

        CreateTempfile();
      }
    }

    /// <summary>
    /// Looks up the Act session by the ASP.NET session ID; without one, SetError gets an empty
    /// message and shows the generic error page.
    /// </summary>
    private void Initialize()
    {
      oSession = (Act.Web.Framework.ACTSessionManager)Act.Web.Framework.SessionStoreUtility.Get(System.Web.HttpContext.Current.Session.SessionID);
      if (oSession != null)
      {
        oActfwk = oSession.Framework;
      }
      else SetError(String.Empty);
      try
      {
        // Creating the COM server can fail if it is not available, which is reported with the
        // exception text appended.
        m_oKIServer = new KundenInfo4.KIServer();
      }
      catch (Exception exceptionToWorkaroundJIT_TSE_Error)
      {
        SetError(resKundenInfo.errUnableToCreateKundenInfoServerObject + Environment.NewLine + exceptionToWorkaroundJIT_TSE_Error.Message);
      }

      m_kiTask = new KundenInfoTask();
      // Both patterns are compiled and case-insensitive, so "SRC=" and "docmdgotourl" also match.
      m_PathAnalyser = new RegExpManager(m_PathReg, RegexOptions.Compiled | RegexOptions.IgnoreCase);
      m_CmdAnalyser = new RegExpManager(m_CmdReg, RegexOptions.Compiled | RegexOptions.IgnoreCase);
    }

    private string ParseRequest()
    {
      return Request.QueryString["kiurl"];
    }

    /// <summary>
    /// Asks the server for the commands of m_request and splits them on "||". m_sCommands starts
    /// empty so the split after an exception still returns an array, one empty element. Server-side
    /// failures are reported through HasAnError instead of an exception.
    /// </summary>
    private string[] GetCommands()
    {
      string[] sep = new string[] { "||" };
      m_sCommands = String.Empty;

      try
      {
        m_sCommands = m_oKIServer.GetCommands(m_request);
      }
      catch (Exception exceptionToWorkaroundJIT_TSE_Error)
      {
        SetError(String.Format(resKundenInfo.txtErrorOccurredWhileGettingKICommandsForKIUrlX, m_request) + " " + exceptionToWorkaroundJIT_TSE_Error.Message);
        return m_sCommands.Split(sep, StringSplitOptions.None);
      }

      if (m_oKIServer.HasAnError)
      {
        SetError(String.Format(resKundenInfo.txtErrorOccurredWhileGettingKICommandsForKIUrlX, m_request) + " " + m_oKIServer.ErrorMessage);
      }

      return m_sCommands.Split(sep, StringSplitOptions.None);
    }

    /// <summary>
    /// Resolves each command and joins the results with "||" in command order, e.g. commands
    /// "act,GUID" and "actcurrentuser" give "&lt;contact id&gt;||&lt;user name&gt;".
    /// </summary>
    private string GetCommandsValues(string[] acommand)
    {
      string Value = String.Empty;
      for (int i = 0; i <= acommand.Length - 1; i++)
      {
        if (i > 0) Value += "||";
        Value += GetCommandValue(acommand[i]);
      }
      return Value;
    }

    /// <summary>
    /// Runs the task with the URL, commands and values and waits up to KiTimeOutLimit. On success
    /// Result is the temp file path; an empty path or a failed wait means Status holds the message
    /// to show.
    /// </summary>
    private void CreateTempfile()
    {
      KundenInfoTaskArg arg = new KundenInfoTaskArg(this.m_request, this.m_sCommands, this.m_sCommandValues);

      string sTempFile = String.Empty;

      if (m_kiTask.TryDoTask(arg, KiTimeOutLimit))
      {
        sTempFile = m_kiTask.Result;

        if (!String.IsNullOrEmpty(sTempFile)) CreatePage(sTempFile);
        else
        {
          string sTempError = m_kiTask.Status;

          m_kiTask.Cancel(); m_kiTask = null;

          //failed to create session dependent temp file
          SetError(sTempError);
        }

        // The temp file is removed after the page has been written from it.
        if (File.Exists(sTempFile))
        {
          //try to clear the temp directory
          try
          {
            File.Delete(sTempFile);
          }
          catch (Exception e)
          {
            SetError(e.Message);
          }
        }
      }
      else
      {
        string sTimeout = m_kiTask.Status;

        m_kiTask.Cancel(); m_kiTask = null;

        SetError(sTimeout);
      }
    }

    /// <summary>
    /// Streams the temp file into the response after discarding any buffered page output.
    /// </summary>
    private void CreatePage(string filename)
    {
      string aFilename = "ResourceHTML/";
      string aCommand = "KundenInfo.aspx?kiurl=";
      string sPathOrCmd = String.Empty;

      Response.ClearContent();
      Encoding enc = Encoding.GetEncoding(1252); //German, Deutsch
      // The file is read as Windows-1252.
      string[] lines = File.ReadAllLines(filename, enc);

      for (int i = 0; i <= lines.Length - 1; i++)
      {
        // Whitespace-only lines are dropped; the rest are written without line separators, so
        // output lines are joined together.
        if (!String.IsNullOrEmpty(lines[i].Trim()))
        {
          // Only lines containing src= or href= go through the path regex, whose replacement text
          // is the ResourceHTML/ folder.
          if ((lines[i].IndexOf("src=") >= 0) | (lines[i].IndexOf("href=") >= 0))
            sPathOrCmd = m_PathAnalyser.TryReplace(lines[i], aFilename);
          else
            sPathOrCmd = lines[i];

          // aCommand names this page and the kiurl parameter ParseRequest reads.
          if (sPathOrCmd.IndexOf("doCmdGotoURL") >= 0)
            sPathOrCmd = m_CmdAnalyser.TryInject(sPathOrCmd, aCommand);

          Response.Write(sPathOrCmd);
        }
      }
    }

    /// <summary>
    /// A command is "source[,field[,default]]" split on commas and trimmed, e.g. "actcontact,
    /// Phone, n/a" gives source actcontact, field Phone, default n/a. More than three parts leave
    /// the source empty, which ends in the unknown-command error. The value found, or the default
    /// when it is null, DBNull or empty, is returned.
    /// </summary>
    private string GetCommandValue(string sCommand)
    {
      string theSource = String.Empty;
      string theField = String.Empty;
      string theDefault = String.Empty;

      string theValue = String.Empty;
      object oValue = null;

      string[] singleParams = sCommand.Split(',');

      switch (singleParams.Length)
      {
        case 1:
          theSource = singleParams[0].Trim();
          break;
        case 2:
          theSource = singleParams[0].Trim();
          theField = singleParams[1].Trim();
          break;
        case 3:
          theSource = singleParams[0].Trim();
          theField = singleParams[1].Trim();
          theDefault = singleParams[2].Trim();
          break;
        default:
          break;
      }

      switch (theSource.ToLower())
      {
        case "act":
        case "actkontakt":
        case "actcontact":
        case "act7":
        case "act7kontakt":
        case "act7contact":
        case "act8":
        case "act8kontakt":
        case "act8contact":
        case "act9":
        case "act9kontakt":
        case "act9contact":

          // Contact commands only work while the session shows a contact detail view; the same
          // check applies to companies, groups and opportunities below.
          if (oSession.CurrentView != "ContactDetail")
          {
            SetError(String.Format(resKundenInfo.txtSourceCommandXYdoesNotFitToCurrentActView, theSource, theField));
            break;
          }

          // Field GUID (any case) returns the current ID without loading the entity.
          if (String.Compare(theField.Trim(), "GUID", true) == 0) theValue = oSession.CurrentContactID;
          else
          {
            // Loads the current contact by its ID; the field is then looked up by its display
            // name, not its internal name.
            Contact oContact = oActfwk.Contacts.GetContactsByID(null, new Guid[] { new Guid(oSession.CurrentContactID) })[0];

            if (oContact == null)
            {
              SetError(String.Format(resKundenInfo.txtSourceCommandNoCurrentContact, sCommand, "contact"));
              break;
            }

            MutableEntityFieldDescriptor oFD = GetFieldDescriptorFromDisplayName(oContact, theField);

            if (oFD == null)
            {
              SetError(String.Format(resKundenInfo.txtFieldNotFound, theField));
              break;
            }

            oValue = oFD.GetValue(oContact);

            // Null, DBNull and empty values all fall back to the third command part.
            if (oValue != null && oValue != DBNull.Value && !String.IsNullOrEmpty(oValue.ToString())) theValue = oValue.ToString();
            else theValue = theDefault;
          }
          break;

        case "actfirma":
        case "actcompany":
        case "act7firma":
        case "act7company":
        case "act8firma":
        case "act8company":
        case "act9firma":
        case "act9company":

          if (oSession.CurrentView != "CompanyDetail")
          {
            SetError(String.Format(resKundenInfo.txtSourceCommandXYdoesNotFitToCurrentActView, theSource, theField));
            break;
          }

          // Same lookup as for contacts, using the company ID from the session's company state.
          if (String.Compare(theField.Trim(), "GUID", true) == 0) theValue = oSession.Companies.CurrentCompanyID;
          else
          {
            Company oCompany = oActfwk.Companies.GetCompaniesByID(null, new Guid[] { new Guid(oSession.Companies.CurrentCompanyID) })[0];

            if (oCompany == null)
            {
              SetError(String.Format(resKundenInfo.txtSourceCommandNoCurrentCompany, sCommand, "company"));
              break;
            }

            MutableEntityFieldDescriptor oFD = GetFieldDescriptorFromDisplayName(oCompany, theField);

            if (oFD == null)
            {
              SetError(String.Format(resKundenInfo.txtFieldNotFound, theField));
              break;
            }

            oValue = oFD.GetValue(oCompany);

            if (oValue != null && oValue != DBNull.Value && !String.IsNullOrEmpty(oValue.ToString())) theValue = oValue.ToString();
            else theValue = theDefault;
          }
          break;

        case "actgruppe":
        case "actgroup":
        case "act7gruppe":
        case "act7group":
        case "act8gruppe":
        case "act8group":
        case "act9gruppe":
        case "act9group":

          if (oSession.CurrentView != "GroupDetail")
          {
            SetError(String.Format(resKundenInfo.txtSourceCommandXYdoesNotFitToCurrentActView, theSource, theField));
            break;
          }

          // Same lookup as for contacts, using the current group ID.
          if (String.Compare(theField.Trim(), "GUID", true) == 0) theValue = oSession.Groups.CurrentGroupID;
          else
          {
            Act.Framework.Groups.Group oGroup = oActfwk.Groups.GetGroupsByID(null, new Guid[] { new Guid(oSession.Groups.CurrentGroupID) })[0];

            if (oGroup == null)
            {
              SetError(String.Format(resKundenInfo.txtSourceCommandNoCurrentGroup, sCommand, "group"));
              break;
            }

            MutableEntityFieldDescriptor oFD = GetFieldDescriptorFromDisplayName(oGroup, theField);

            if (oFD == null)
            {
              SetError(String.Format(resKundenInfo.txtFieldNotFound, theField));
              break;
            }

            oValue = oFD.GetValue(oGroup);

            if (oValue != null && oValue != DBNull.Value && !String.IsNullOrEmpty(oValue.ToString())) theValue = oValue.ToString();
            else theValue = theDefault;
          }
          break;

        case "actverkaufschance":
        case "actopportunity":

          if (oSession.CurrentView != "OpportunityDetail")
          {
            SetError(String.Format(resKundenInfo.txtSourceCommandXYdoesNotFitToCurrentActView, theSource, theField));
            break;
          }

          // Same lookup as for contacts, using the current opportunity ID.
          if (String.Compare(theField.Trim(), "GUID", true) == 0) theValue = oSession.Opportunities.CurrentOpportunityID;
          else
          {
            Act.Framework.Opportunities.Opportunity oOpportunity = oActfwk.Opportunities.GetOpportunitiesByID(null, new Guid[] { new Guid(oSession.Opportunities.CurrentOpportunityID) })[0];

            if (oOpportunity == null)
            {
              SetError(String.Format(resKundenInfo.txtSourceCommandNoCurrentOpportunity, sCommand, "opportunity"));
              break;
            }

            MutableEntityFieldDescriptor oFD = GetFieldDescriptorFromDisplayName(oOpportunity, theField);

            if (oFD == null)
            {
              SetError(String.Format(resKundenInfo.txtFieldNotFound, theField));
              break;
            }

            oValue = oFD.GetValue(oOpportunity);

            if (oValue != null && oValue != DBNull.Value && !String.IsNullOrEmpty(oValue.ToString())) theValue = oValue.ToString();
            else theValue = theDefault;
          }
          break;

        // Builds an OLE DB connection string by prefixing the provider to the connection string of
        // a freshly opened connection to the current host and database; the field part is ignored.
        case "act7sqlconnectionstring":

          // Quellenangabe wird nicht verwendet!
          ACTSQL ocACTSQL = new ACTSQL();

          // Requires a logged-on framework; the connection is closed again once its string has
          // been read.
          if (oActfwk.IsLoggedOn)
          {
            ocACTSQL.Server = oActfwk.CurrentHost;
            ocACTSQL.Database = oActfwk.CurrentDatabase;
            ocACTSQL.Connect();
            if (ocACTSQL.IsConnected())
              theValue = "Provider=SQLOLEDB;" + ocACTSQL.Connection.ConnectionString;
            else
            { SetError(resKundenInfo.txtActDbConnectionFailed); }
            ocACTSQL.Disconnect();
          }
          else
          { SetError(String.Format(resKundenInfo.txtSourceCommandNotLoggedIntoACTDatabase, sCommand)); }
          break;

        // Returns the workgroup path of the supplemental file manager.
        case "actcurrentdatabasefolder":
          // Quellenangabe wird nicht verwendet!
          try
          { theValue = oActfwk.SupplementalFileManager.Workgroup.Path; }
          catch (Exception ex)
          {
            SetError(ex.Message);
            break;
          }
          break;

        case "actinstallfolder":
          // Quellenangabe wird nicht verwendet!
          try
          { theValue = "Not implemented yet"; }
          catch (Exception ex)
          {
            SetError(ex.Message);
            break;
          }
          break;

        case "actpluginfolder":
          // Quellenangabe wird nicht verwendet!
          try
          { theValue = "Not implemented yet"; }
          catch (Exception ex)
          {
            SetError(ex.Message);
            break;
          }
          break;

        // User commands read the current user of the framework; any exception is reported as an
        // error.
        case "actcurrentuser":
          // Quellenangabe wird nicht verwendet!
          try
          { theValue = oActfwk.CurrentUser.DisplayName; }
          catch (Exception ex)
          {
            SetError(ex.Message);
            break;
          }
          break;

        case "actcurrentuserid":
          // Quellenangabe wird nicht verwendet!
          try
          { theValue = oActfwk.CurrentUser.ID.ToString(); }
          catch (Exception ex)
          {
            SetError(ex.Message);
            break;
          }
          break;

        case "actcurrentuserrole":
          // Quellenangabe wird nicht verwendet!
          try
          { theValue = oActfwk.CurrentUser.Role.ToString(); }
          catch (Exception ex)
          {
            SetError(ex.Message);
            break;
          }
          break;

        case "actcurrentuserroleid":
          // Quellenangabe wird nicht verwendet!
          try
          { theValue = oActfwk.CurrentUser.Role.RoleID.ToString(); }
          catch (Exception ex)
          {
            SetError(ex.Message);
            break;
          }
          break;

        // Joins the names of the user's teams with ";", e.g. two teams give "Sales;Support"; a
        // null result gives an empty string.
        case "actcurrentuserteams":
          // Quellenangabe wird nicht verwendet!
          try
          {
            int i = 0;
            Team[] oTeams = oActfwk.Teams.GetUsersTeams(oActfwk.CurrentUser);

            if (oTeams == null) theValue = String.Empty;
            else
            {
              for (i = 0; i <= oTeams.Length - 1; i++)
              {
                if (!String.IsNullOrEmpty(theValue)) theValue += ";";
                theValue += oTeams[i].Name;
              }
            }
          }
          catch (Exception ex)
          {
            SetError(ex.Message);
            break;
          }

          break;

        // Reads the value stored under the prefix plus field name by SetKIParameter. When nothing
        // non-empty is stored, the part of the field name before the first '_' chooses how the
        // default is interpreted.
        case "registryvalue":
          object value = oSession.ACTSession[resKundenInfo.constKundenInfoRegValueSessionPrefix + theField];
          if (value != null && !String.IsNullOrEmpty(value.ToString())) theValue = value.ToString();
          else
          {
            if (String.IsNullOrEmpty(theField)) theValue = String.Empty;
            else
            {
              switch (theField.Split(new char[] { '_' })[0].ToLower())
              {
                // For a date_ field, default "today" formats local time and "now" formats UTC
                // time, both as yyyy-MM-ddTHH:mm:ss.000Z; any other default is used as is.
                case "date":
                  switch (theDefault.ToLower())
                  {
                    case "today":
                      theValue = DateTime.Now.ToString("yyyy-MM-dd\\THH:mm:ss.000Z");
                      break;
                    case "now":
                      theValue = DateTime.UtcNow.ToString("yyyy-MM-dd\\THH:mm:ss.000Z");
                      break;
                    default:
                      theValue = theDefault;
                      break;
                  }
                  break;

                // List fields take the first ';' entry of the default and, if it has a '|', the
                // part before it: "A|1;B|2" gives "A".
                case "select":
                case "picklist":
                case "dropdownlist":
                  if (String.IsNullOrEmpty(theDefault)) theValue = String.Empty;
                  else
                  {
                    theValue = (theDefault.Split(new char[] { ';' })[0]);
                    if (!String.IsNullOrEmpty(theValue) && theValue.IndexOf("|") >= 0) theValue = (theValue.Split(new char[] { '|' })[0]);
                  }
                  break;

                default:
                  theValue = theDefault;
                  break;
              }
            }
          }
          break;

        // An unrecognised source, including an empty one, is reported with its name.
        default:
          SetError(String.Format(resKundenInfo.txtUnknownKICommandX, theSource));
          theValue = String.Empty;
          break;
      }
      return theValue;
    }

    private void Page_Error(object sender, EventArgs e)
    {
      // do not show standard ACT! Exception Page.
      SetError(String.Empty);
    }

    /// <summary>
    /// Releases the task and COM object if SetError has not done so already.
    /// </summary>
    private void Page_Unload(object sender, EventArgs e)
    {
      if (m_kiTask != null)
      {
        m_kiTask.Cancel();
        m_kiTask = null;
      }

      if (m_oKIServer != null)
      {
        Marshal.ReleaseComObject(m_oKIServer);
        m_oKIServer = null;
      }
    }

    /// <summary>
    /// Chooses the descriptor list by the entity's runtime type name; any other type transfers to
    /// the error page and yields null.
    /// </summary>
    private MutableEntityFieldDescriptor GetFieldDescriptorFromDisplayName(MutableEntity oEntity, string DisplayFieldName)
    {
      MutableEntityFieldDescriptor[] fields = null;

      switch (oEntity.GetType().ToString())
      {
        case "Act.Framework.Contacts.Contact":
          fields = oSession.Framework.Contacts.GetMutableEntityFieldDescriptors();
          break;
        case "Act.Framework.Companies.Company":
          fields = oSession.Framework.Companies.GetMutableEntityFieldDescriptors();
          break;
        case "Act.Framework.Groups.Group":
          fields = oSession.Framework.Groups.GetMutableEntityFieldDescriptors();
          break;
        case "Act.Framework.Opportunities.Opportunity":
          fields = oSession.Framework.Opportunities.GetMutableEntityFieldDescriptors();
          break;
        default:
          Server.Transfer(resKundenInfo.constErrorPagePath + resKundenInfo.txtUnsupportedView, false);
          return null;
      }

      return GetFieldDescriptorFromDisplayName(DisplayFieldName, fields);

    }

    /// <summary>
    /// Case-insensitive comparison of the trimmed name with each display name; the first match is
    /// returned, null if none match.
    /// </summary>
    private MutableEntityFieldDescriptor GetFieldDescriptorFromDisplayName(string DisplayFieldName, MutableEntityFieldDescriptor[] Fields)
    {
      int i = 0;

      for (i = 0; i <= Fields.Length - 1; i++)
      {
        if (String.Compare(DisplayFieldName.Trim(), Fields[i].DisplayName, true) == 0)
          return Fields[i];
      }

      return null;
    }

    /// <summary>
    /// Cancels the task and releases the COM server before leaving the page. An empty message goes
    /// to the error page under the session's application path, or "~/" without a session. Otherwise
    /// the message is stripped of &amp;nbsp; and line breaks, "display:none" becomes "display:",
    /// and it is URL-encoded onto the error page path.
    /// </summary>
    private void SetError(string sError)
    {
      if (m_kiTask != null)
      {
        m_kiTask.Cancel();
        m_kiTask = null;
      }
      if (m_oKIServer != null)
      {
        Marshal.ReleaseComObject(m_oKIServer);
        m_oKIServer = null;
      }

      if (String.IsNullOrEmpty(sError))
        Server.Transfer((oSession != null ? oSession.AppPath : "~/") + resKundenInfo.constErrorPagePath, false);
      else
      {
        sError = sError.Replace("&nbsp;", String.Empty);
        sError = sError.Replace(System.Environment.NewLine, String.Empty);
        sError = sError.Replace("display:none", "display:");

        Server.Transfer(oSession.AppPath + resKundenInfo.constErrorPagePath + HttpUtility.UrlEncode(sError), true);
      }
    }

    /// <summary>
    /// Page method for client script: stores a value under the session prefix plus name, read back
    /// by the registryvalue command. An empty name is ignored.
    /// </summary>
    [System.Web.Services.WebMethod(EnableSession = true)]
    public static void SetKIParameter(string sName, string sValue)
    {
      ACTSessionManager oActSession = (ACTSessionManager)Act.Web.Framework.SessionStoreUtility.Get(System.Web.HttpContext.Current.Session.SessionID);
      if (String.IsNullOrEmpty(sName)) return;

      oActSession.ACTSession[resKundenInfo.constKundenInfoRegValueSessionPrefix + sName] = sValue;
    }

    [System.Web.Services.WebMethod(EnableSession = true)]
    public static string GetKIParameter(string sName)
    {
      ACTSessionManager oActSession = (ACTSessionManager)Act.Web.Framework.SessionStoreUtility.Get(System.Web.HttpContext.Current.Session.SessionID);
      string sValue = String.Empty;
      if (String.IsNullOrEmpty(sName)) return sValue;

      if (oActSession.ACTSession[resKundenInfo.constKundenInfoRegValueSessionPrefix + sName] != null)
        sValue = oActSession.ACTSession[resKundenInfo.constKundenInfoRegValueSessionPrefix + sName].ToString();

      return sValue;
    }
  }
}
