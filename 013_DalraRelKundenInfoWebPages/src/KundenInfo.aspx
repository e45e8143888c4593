<%@ Page Language="C#" AutoEventWireup="true" Inherits="DalraRel.KundenInfo.Web.Pages.KundenInfo" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>KundenInfo</title></head>
<body>
<form id="KI_form" runat="server">
    <asp:ScriptManager ID="KI_ScriptManager" runat="server" EnablePageMethods="true" />
</form>
</body>
</html>
