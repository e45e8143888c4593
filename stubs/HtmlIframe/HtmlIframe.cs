// Stand-in for System.Web.UI.HtmlControls.HtmlIframe, which Mono's System.Web lacks: an <iframe> server
// control with a Src property. Linked as source into 012, so it is preferred over the reference assembly's type;
// the markup registers it as a tag (bt:HtmlIframe) because Mono's page parser maps <iframe> to HtmlGenericControl.
namespace System.Web.UI.HtmlControls
{
    public class HtmlIframe : HtmlContainerControl
    {
        public HtmlIframe() : base("iframe") { }

        public string Src
        {
            get { return Attributes["src"] ?? string.Empty; }
            set { Attributes["src"] = value; }
        }
    }
}
