<%@ Page Language="C#" AutoEventWireup="true" Inherits="Forms_ReportPane" %>
<%@ Register TagPrefix="sf" Namespace="Syncfusion.Web.UI.WebControls.Tools" Assembly="Syncfusion.Tools.Web" %>
<html><head><title>onVision</title></head><body>
<form id="ReportPane" runat="server">
<asp:Label ID="ReportTreeHeaderText" runat="server" />
<asp:ScriptManager ID="ScriptManager1" runat="server" />
<sf:TreeView ID="ReportTree" runat="server" />
</form></body></html>
