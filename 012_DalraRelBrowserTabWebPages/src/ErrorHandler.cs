#region

using System;
using System.Diagnostics;
using System.Web;

#endregion

namespace DalraRel.BrowserTab.Web.Pages
{
    /// <summary>
    /// Kapselt und mit dem Fehler verbundene Daten
    /// </summary>
    public class ErrorHandler
    {
        private string m_sErrorMessage;

        /// <summary>
        /// Konstruktor
        /// </summary>
        public ErrorHandler()
        {
            //Fehlermeldung zurücksetzen
            m_sErrorMessage = string.Empty;
        }

        #region Properties

        /// <summary>
        /// Gibt die Fehlermeldung zurück
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public string ErrorMessage
        {
            get { return m_sErrorMessage; }
        }

        /// <summary>
        /// Gibt den ob ein Fehler ausgelöst wurde
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public bool HasAnError
        {
            get { return m_sErrorMessage.Length > 0; }
        }

        #endregion

        #region Methoden

        /// <summary>
        /// Meldet einen Fehler
        /// </summary>
        /// <param name="Message">Eine Fehlermeldung, die dem Anwender vorgelegt werden kann</param>
        public void SetError(string Message)
        {
            SetError(null, null, Message, null);
        }

        /// <summary>
        /// Meldet einen Fehler
        /// </summary>
        /// <param name="Message">Eine Fehlermeldung, die dem Anwender vorgelegt werden kann</param>
        /// <param name="Args">Parameter für ein Format-String</param>
        public void SetError(string Message, params object[] Args)
        {
            SetError(null, null, Message, Args);
        }

        /// <summary>
        /// Meldet einen Fehler
        /// </summary>
        /// <param name="CurrentException">Die ursprüngliche Exception</param>
        /// <param name="Message">Eine Fehlermeldung, die dem Anwender vorgelegt werden kann</param>
        /// <param name="Args">Parameter für ein Format-String</param>
        public void SetError(Exception CurrentException, string Message, params object[] Args)
        {
            SetError(null, CurrentException, Message, Args);
        }

        /// <summary>
        /// Meldet einen Fehler
        /// </summary>
        /// <param name="oSubError">Ein bereits im gleichen Objekt aufgetretener Fehler</param>
        /// <param name="Message">Eine Fehlermeldung, die dem Anwender vorgelegt werden kann</param>
        /// <param name="Args">Parameter für ein Format-String</param>
        public void SetError(ErrorHandler oSubError, string Message, params object[] Args)
        {
            SetError(oSubError, null, Message, Args);
        }

        /// <summary>
        /// Meldet einen Fehler
        /// </summary>
        /// <param name="oSubError">Ein bereits im gleichen Objekt aufgetretener Fehler</param>
        /// <param name="CurrentException">Die ursprüngliche Exception</param>
        /// <param name="Message">Eine Fehlermeldung, die dem Anwender vorgelegt werden kann</param>
        /// <param name="Args">Parameter für ein Format-String</param>
        public void SetError(ErrorHandler oSubError, Exception CurrentException, string Message, params object[] Args)
        {
            string sSource = string.Empty;

            StackFrame Frame = new StackFrame(1);
            sSource = string.Format("({0}: {1}.{2})",
                                    "Source",
                                    Frame.GetMethod().ReflectedType.Name,
                                    Frame.GetMethod().Name);

            if (m_sErrorMessage != string.Empty) m_sErrorMessage += Environment.NewLine;

            if (Args != null)
            {
                if (Args.Length == 0)
                    m_sErrorMessage += Message;
                else
                    m_sErrorMessage += string.Format(Message, Args);
            }
            else
                m_sErrorMessage += Message;

            if (CurrentException != null)
                m_sErrorMessage += " " + CurrentException.Message;

            m_sErrorMessage += Environment.NewLine + sSource;

            if (oSubError != null)
            {
                if (oSubError.ErrorMessage != string.Empty)
                    m_sErrorMessage += Environment.NewLine + Environment.NewLine + (oSubError.ErrorMessage);
            }
        }

        /// <summary>
        /// Hebt den letzten gemeldeten Fehler wieder auf.
        /// </summary>
        public void ClearError()
        {
            m_sErrorMessage = string.Empty;
        }
        #endregion
    }
}
