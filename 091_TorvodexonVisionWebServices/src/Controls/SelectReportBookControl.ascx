<%@ Control Language="C#" AutoEventWireup="true" Inherits="Controls_SelectReportBookControl" %>
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
<asp:Label ID="lblSelectReportBook" runat="server" />
<asp:Label ID="lblDescription" runat="server" />
<div id="lblCurrentReportRadioButton" runat="server"></div>
<div id="lblReportBookRadioButton" runat="server"></div>
<div id="yuiTreeContainerDiv" runat="server"></div>
<input type="hidden" id="hiddenRadioButton" runat="server" />
<input type="hidden" id="hiddenSelectedReportBook" runat="server" />
<input type="hidden" id="hiddenInitialized" runat="server" />
<input type="hidden" id="hiddenHasCurrentReport" runat="server" />
