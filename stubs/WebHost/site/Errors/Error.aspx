<%@ Page Language="C#" Inherits="WebHost.ErrorView" %>
