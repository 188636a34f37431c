<%@ Page Language="C#" AutoEventWireup="true" Inherits="Torvodex.onVision.WebServices.titlebar" %>
<html><head><title>onVision</title></head><body>
<form id="form1" runat="server">
<asp:Label ID="L_Welcome" runat="server" />
<asp:Label ID="L_UserName" runat="server" />
<asp:Label ID="L_Seperator" runat="server" />
<asp:HyperLink ID="H_SignOut" runat="server" />
<asp:Panel ID="P_Lower" runat="server"></asp:Panel>
<asp:Panel ID="divLowerLeft" runat="server"></asp:Panel>
<asp:Panel ID="divLowerRight" runat="server"></asp:Panel>
<asp:Panel ID="divLowerCenter" runat="server"></asp:Panel>
<asp:Panel ID="P_Buttons" runat="server"></asp:Panel>
</form></body></html>
