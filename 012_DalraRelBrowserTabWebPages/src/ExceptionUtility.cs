/*
 * Appends one entry per call to App_Data/ErrorLog.txt: a timestamped line with the source and raw
 * URL, then the type, message and stack trace of each exception down the InnerException chain.
 */
using System;
using System.IO;
using System.Web;

namespace DalraRel.BrowserTab.Web.Pages
{
    /// <summary>
    /// Protokolliert Fehler der Seiten in App_Data/ErrorLog.txt der Anwendung.
    /// </summary>
    public static class ExceptionUtility
    {
        /// <summary>
        /// Serializes writers in this application domain so that concurrent requests do not
        /// interleave their entries.
        /// </summary>
        private static readonly object s_oLock = new object();

        public static void LogException(Exception exc, string source)
        {
            // HttpContext.Current is null outside a request, so this method can only be called
            // while a request is being handled.
            string sFile = HttpContext.Current.Server.MapPath("~/App_Data/ErrorLog.txt");
            lock (s_oLock)
            {
                // Creates App_Data if it is absent and does nothing if it exists.
                Directory.CreateDirectory(Path.GetDirectoryName(sFile));
                using (StreamWriter sw = File.AppendText(sFile))
                {
                    sw.WriteLine("{0:yyyy-MM-dd HH:mm:ss} {1} {2}", DateTime.Now, source, HttpContext.Current.Request.RawUrl);
                    for (; exc != null; exc = exc.InnerException)
                        sw.WriteLine("  {0}: {1}{2}  {3}", exc.GetType().FullName, exc.Message, Environment.NewLine, exc.StackTrace);
                }
            }
        }
    }
}
