<%@ Application Language="C#" Inherits="WebHost.Global" %>
