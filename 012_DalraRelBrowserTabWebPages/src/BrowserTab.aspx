<%@ Page Language="C#" AutoEventWireup="true" Inherits="DalraRel.BrowserTab.Web.Pages.BrowserTab" %>
<%@ Register TagPrefix="bt" Namespace="System.Web.UI.HtmlControls" Assembly="DalraRelBrowserTabWebPages" %>
<!DOCTYPE html>
<html>
<head><title>BrowserTab</title></head>
<body style="margin:0">
<form id="BT_form" runat="server">
    <asp:ScriptManager ID="BT_ScriptManager" runat="server" EnablePageMethods="true" />
    <div>
        <asp:Button ID="BT_ButtonTabReload" runat="server" OnClientClick="return BT_ReloadTab();" />
        <asp:Button ID="BT_ButtonFrameReload" runat="server" OnClientClick="return BT_ReloadFrame();" />
        <asp:Button ID="BT_ButtonCancel" runat="server" OnClientClick="return BT_Cancel();" />
        <asp:Label ID="BT_Label" runat="server" style="display:none" />
    </div>
    <bt:HtmlIframe id="BT_FrameBrowser" runat="server" style="width:100%;height:90vh;border:0" />
</form>
<script type="text/javascript">
    function BT_Show(text) { var l = document.getElementById('BT_Label'); if (text) l.innerHTML = text; l.style.display = ''; }
    // Reload Tab: the page builds the address from the current record again.
    function BT_ReloadTab() { BT_Show(); window.location.reload(); return false; }
    // Reload Page: only the frame's page is loaded again.
    function BT_ReloadFrame() {
        BT_Show(document.getElementById('BT_ButtonFrameReload').getAttribute('data-message'));
        var f = document.getElementById('BT_FrameBrowser'); f.src = f.src; return false;
    }
    function BT_Cancel() {
        if (confirm(document.getElementById('BT_ButtonCancel').getAttribute('data-message'))) window.stop();
        document.getElementById('BT_Label').style.display = 'none'; return false;
    }
    document.getElementById('BT_FrameBrowser').onload = function () { document.getElementById('BT_Label').style.display = 'none'; };
    // Called by the host when the current record changes: RefreshTyp 1 reloads the frame, else the tab.
    function Refresh() {
        if (!<%= Refresh ? "true" : "false" %>) return;
        if (<%= RefreshTyp %> == 1) BT_ReloadFrame(); else BT_ReloadTab();
    }
</script>
</body>
</html>
