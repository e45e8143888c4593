namespace DalraRel.KundenInfo.Web.Pages {
    
    
    /// <summary>
    /// KundenInfo class.
    /// </summary>
    /// <remarks>
    /// Auto-generated class.
    /// </remarks>
    public partial class KundenInfo {
        
        /// <summary>
        /// KI_form control.
        /// </summary>
        /// <remarks>
        /// Auto-generated field.
        /// To modify move field declaration from designer file to code-behind file.
        /// </remarks>
        protected global::System.Web.UI.HtmlControls.HtmlForm KI_form;
    }
}
