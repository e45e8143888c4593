<%@ Page Language="C#" Inherits="WebHost.DetailView" %>
