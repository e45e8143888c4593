/*
 * Shows an error in one of two modes: when error text arrives in the query string it logs and
 * shows that text; otherwise it logs and shows the server's last exception, or a default one.
 * Messages, inner exceptions and stack traces are shown only to local requests, while remote
 * requests see the resource's default text. In both modes the pending server error is cleared.
 */
using System;
using System.Web.UI.WebControls;
using DalraRel.BrowserTab.Web.Plugin;

namespace DalraRel.BrowserTab.Web.Pages
{
    /// <summary>
    /// Zeigt eine allgemeine Fehlerinformation an.
    /// </summary>
    public class ErrorPage : System.Web.UI.Page
    {
        #region controls

        protected System.Web.UI.HtmlControls.HtmlForm ErrorPage_form;
        protected System.Web.UI.WebControls.Label ErrorPage_Title;
        protected System.Web.UI.WebControls.Panel ErrorPage_InnerErrorPanel;
        protected System.Web.UI.WebControls.Label ErrorPage_innerMessage;
        protected System.Web.UI.WebControls.Label ErrorPage_innerTraceLabel;
        protected System.Web.UI.WebControls.Label ErrorPage_exMessage;
        protected System.Web.UI.WebControls.Label ErrorPage_exTrace;

        #endregion

        protected void Page_Load(object sender,EventArgs e)
        {
            // Generic text shown to remote requests, and the message used when no exception is
            // pending.
            string sDefaultError = resBrowserTab.txtSafeErrorMsg;

            //ggf. einen Titel ausgeben
            if (String.IsNullOrEmpty(Request.QueryString["Title"]))
                ErrorPage_Title.Text = resBrowserTab.txtErrorPage;
            else
                ErrorPage_Title.Text = Server.HtmlEncode(Server.UrlDecode(Request.QueryString[resBrowserTab.urlParameterTitle]));

            // With no error text in the query, the page describes the last server exception
            // instead.
            if (String.IsNullOrEmpty(Request.QueryString[resBrowserTab.urlParameterError]))
            {
                //Exception holen
                Exception exc = Server.GetLastError();
                if (exc == null)
                    exc = new Exception(sDefaultError);

                //protokoll
                ExceptionUtility.LogException(exc, "Generic Error Page");

                // Inner details are always filled in, but their panel is visible only for local
                // requests.
                if (exc.InnerException != null)
                {
                    ErrorPage_innerTraceLabel.Text = exc.InnerException.StackTrace;
                    ErrorPage_InnerErrorPanel.Visible = Request.IsLocal;
                    ErrorPage_innerMessage.Text = exc.InnerException.Message;
                }

                //Exception in WebPage umwandeln um es von der Backendexception zu unterscheiden
                if (Request.IsLocal)
                    ErrorPage_exTrace.Visible = true;
                else
                    exc = new Exception(sDefaultError, exc);

                // For remote requests exc was wrapped in a new, never-thrown exception carrying
                // the default text, so the message is generic and the trace is null. Local
                // requests see the original message and trace.
                ErrorPage_exMessage.Text = exc.Message;
                ErrorPage_exTrace.Text = exc.StackTrace;

                Server.ClearError();
            }
            else
            {
                ExceptionUtility.LogException(new Exception(Request.QueryString[resBrowserTab.urlParameterError]), "Generic Error Page");

                // The text is HTML-encoded before line breaks are replaced, so only the inserted
                // <br /> tags act as markup.
                if (Request.IsLocal)
                    ErrorPage_exMessage.Text = Server.HtmlEncode(Server.UrlDecode(Request.QueryString[resBrowserTab.urlParameterError])).Replace(Environment.NewLine,"<br />");
                else
                    ErrorPage_exMessage.Text = sDefaultError;

                Server.ClearError();
            }

        }

        private void Page_Error(object sender,System.EventArgs e)
        {
            // An unhandled error on this page transfers to the page again, keeping form and query
            // data.
            Server.Transfer("ErrorPage.aspx",true);
        }
    }
}
