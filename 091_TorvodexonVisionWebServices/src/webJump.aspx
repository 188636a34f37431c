<%@ Page Language="C#" AutoEventWireup="true" Inherits="webJump" %>
<html><head><title>onVision</title></head><body>
<form id="form1" runat="server">
</form></body></html>
