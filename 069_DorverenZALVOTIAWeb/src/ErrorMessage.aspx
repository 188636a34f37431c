<%@ Page Language="C#" Inherits="Dorveren.ZALVOTIA.Web.ErrorMessage" %>
<html><head runat="server"><title></title></head>
<body><form runat="server">
<h3><asp:Label ID="iTitlePanel" runat="server" /></h3>
<p><%= Server.HtmlEncode(Request["message"] ?? string.Empty) %></p>
<asp:Button ID="iCloseButton" runat="server" OnClientClick="window.close(); return false;" />
</form></body></html>
