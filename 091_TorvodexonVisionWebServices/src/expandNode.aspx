<%@ Page Language="C#" AutoEventWireup="true" Inherits="Torvodex.onVision.WebServices.expandNode" %>
<html><head><title>onVision</title></head><body>
<form id="form1" runat="server">
</form></body></html>
