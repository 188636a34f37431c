<%@ Page Language="C#" AutoEventWireup="true" Inherits="Torvodex.onVision.WebServices.PickListManager" %>
<html><head><title>onVision</title></head><body>
<form id="FormPickListManager" runat="server">
<asp:Button ID="B_Select" runat="server" />
<asp:DropDownList ID="LV_AttributeSelect" runat="server" />
<asp:TextBox ID="T_SearchText" runat="server" />
<asp:Button ID="B_SelectAll" runat="server" />
<asp:Button ID="B_UnselectAll" runat="server" />
<asp:Button ID="B_SortAsc" runat="server" />
<asp:Button ID="B_SortDesc" runat="server" />
<asp:DropDownList ID="LV_Attributes" runat="server" />
<asp:Panel ID="pnlDetails" runat="server"></asp:Panel>
<div id="scroll1" runat="server"></div>
<asp:Table ID="TableDetail" runat="server"></asp:Table>
<asp:Button ID="B_OK" runat="server" />
<asp:Button ID="B_Cancel" runat="server" />
<input type="hidden" id="T_Dummy" runat="server" />
<input type="hidden" id="T_ButtonName" runat="server" />
<input type="hidden" id="T_ListDefinition" runat="server" />
<input type="hidden" id="scrollPos" runat="server" />
<input type="hidden" id="T_InstanceId" runat="server" />
<input type="hidden" id="T_Title" runat="server" />
<div id="myTitle" runat="server"></div>
</form></body></html>
