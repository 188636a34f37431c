<%@ Page Language="C#" AutoEventWireup="true" Inherits="Torvodex.onVision.WebServices.empty" %>
<%@ Register TagPrefix="ov" Namespace="Torvodex.onVision.WebServices.Controls" Assembly="Torvodex.onVision.WebServices" %>
<html><head><title>onVision</title></head><body>
<form id="L2" runat="server">
<asp:Label ID="lbl_Loading" runat="server" />
<ov:LoginControl ID="LoginControl1" runat="server" Visible="false" />
<ov:ChangePasswordControl ID="ChangePasswordControl1" runat="server" Visible="false" />
<ov:ChangeAliasPasswordsControl ID="ChangeAliasPasswordsControl1" runat="server" Visible="false" />
<ov:SetPasswordControl ID="SetPasswordControl1" runat="server" Visible="false" />
<div id="errorContainer" runat="server"></div>
<asp:Panel ID="pnlErrorMessage" runat="server"></asp:Panel>
<asp:Panel ID="pnlErrorMessageContent" runat="server"></asp:Panel>
<asp:Label ID="LabelCaption" runat="server" />
<div id="messageDIV" runat="server"></div>
<asp:Label ID="LabelErrorMessage" runat="server" />
</form></body></html>
