<%@ Page Language="C#" AutoEventWireup="true" Inherits="Torvodex.onVision.WebServices.onvision" %>
<html><head><title>onVision</title></head><body>
<form id="form1" runat="server">
<asp:Label ID="lbl_Loading" runat="server" />
</form></body></html>
