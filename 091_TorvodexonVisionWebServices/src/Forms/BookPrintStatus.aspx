<%@ Page Language="C#" AutoEventWireup="true" Inherits="Forms_BookPrintStatus" %>
<html><head><title>onVision</title></head><body>
<form id="form1" runat="server">
</form></body></html>
