<%@ Page Language="C#" AutoEventWireup="true" Inherits="DalraRel.BrowserTab.Web.Pages.ErrorPage" %>
<!DOCTYPE html>
<html>
<head><title>Error</title></head>
<body>
<form id="ErrorPage_form" runat="server">
    <h2><asp:Label ID="ErrorPage_Title" runat="server" /></h2>
    <p><asp:Label ID="ErrorPage_exMessage" runat="server" /></p>
    <pre><asp:Label ID="ErrorPage_exTrace" runat="server" Visible="false" /></pre>
    <asp:Panel ID="ErrorPage_InnerErrorPanel" runat="server" Visible="false">
        <p><asp:Label ID="ErrorPage_innerMessage" runat="server" /></p>
        <pre><asp:Label ID="ErrorPage_innerTraceLabel" runat="server" /></pre>
    </asp:Panel>
</form>
</body>
</html>
