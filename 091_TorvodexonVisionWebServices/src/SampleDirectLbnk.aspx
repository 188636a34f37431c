<%@ Page Language="C#" AutoEventWireup="true" Inherits="Torvodex.onVision.WebServices.SampleDirectLbnk" %>
<html><head><title>onVision</title></head><body>
<form id="form1" runat="server">
<asp:Label ID="Label1" runat="server" />
<asp:Label ID="lblVersion" runat="server" />
<asp:Label ID="Label40" runat="server" />
<input type="button" id="Button7" runat="server" />
<input type="button" id="Button6" runat="server" />
<input type="button" id="Button1" runat="server" />
<asp:TextBox ID="theCommand" runat="server" />
<asp:HiddenField ID="hdn_ScrollPos" runat="server" />
<asp:Label ID="Label41" runat="server" />
<asp:Button ID="doRefresh" runat="server" />
<asp:Label ID="lblStatus" runat="server" />
<asp:Label ID="Label2" runat="server" />
<asp:Label ID="Label3" runat="server" />
<asp:CheckBox ID="showLogin" runat="server" />
<asp:Label ID="Label6" runat="server" />
<asp:DropDownList ID="loginAuthSysGuid" runat="server" />
<asp:TextBox ID="TextBox1" runat="server" />
<asp:Label ID="Label4" runat="server" />
<asp:TextBox ID="loginName" runat="server" />
<asp:TextBox ID="savedLoginName" runat="server" />
<asp:Label ID="Label5" runat="server" />
<asp:TextBox ID="loginPassword" runat="server" />
<asp:TextBox ID="loginPW" runat="server" />
<asp:Label ID="Label7" runat="server" />
<asp:DropDownList ID="loginRepositoryGuid" runat="server" />
<asp:Button ID="btnLoginConnect" runat="server" />
<asp:Label ID="Label8" runat="server" />
<asp:DropDownList ID="loginProjectGuid" runat="server" />
<asp:TextBox ID="txtProjectGuid" runat="server" />
<asp:Label ID="lblError" runat="server" />
<asp:Label ID="Label9" runat="server" />
<asp:DropDownList ID="loginReportCatalogGuid" runat="server" />
<asp:TextBox ID="txtReportCatalogGuid" runat="server" />
<asp:Label ID="Label42" runat="server" />
<asp:TextBox ID="loginParamEx" runat="server" />
<asp:Label ID="Label10" runat="server" />
<asp:Label ID="Label11" runat="server" />
<asp:CheckBox ID="useStartReport" runat="server" />
<asp:Label ID="Label12" runat="server" />
<asp:TextBox ID="reportGuid" runat="server" />
<asp:Label ID="Label14" runat="server" />
<asp:Label ID="Label15" runat="server" />
<asp:CheckBox ID="showTree" runat="server" />
<asp:Label ID="Label16" runat="server" />
<asp:CheckBox ID="showTopFrame" runat="server" />
<asp:Label ID="Label17" runat="server" />
<asp:CheckBox ID="redirectError" runat="server" />
<asp:Label ID="Label18" runat="server" />
<asp:TextBox ID="redirectErrorPage" runat="server" />
<asp:Label ID="Label20" runat="server" />
<asp:TextBox ID="txtRegSettings" runat="server" />
<input type="button" id="Button2" runat="server" />
<asp:Label ID="Label19" runat="server" />
<asp:Label ID="Label22" runat="server" />
<asp:TextBox ID="instanceId" runat="server" />
<asp:Label ID="Label13" runat="server" />
<asp:CheckBox ID="autologout" runat="server" />
<asp:Label ID="Label23" runat="server" />
<asp:CheckBox ID="SingleReportCatalog" runat="server" />
<asp:Label ID="Label21" runat="server" />
<asp:CheckBox ID="keepSession" runat="server" />
<asp:Label ID="Label25" runat="server" />
<asp:CheckBox ID="chkLogoff" runat="server" />
<input type="button" id="btnLogoff" runat="server" />
<asp:Label ID="Label26" runat="server" />
<asp:TextBox ID="txtCloseInstanceId" runat="server" />
<input type="button" id="btnInstanceClose" runat="server" />
<asp:Label ID="Label27" runat="server" />
<asp:Label ID="Label28" runat="server" />
<asp:CheckBox ID="tfLogoff" runat="server" />
<asp:Label ID="Label29" runat="server" />
<asp:CheckBox ID="tfChangePW" runat="server" />
<asp:Label ID="Label30" runat="server" />
<asp:CheckBox ID="tfEditAlias" runat="server" />
<asp:Label ID="Label32" runat="server" />
<asp:CheckBox ID="tfBack" runat="server" />
<asp:Label ID="Label31" runat="server" />
<asp:CheckBox ID="tfPrintFolder" runat="server" />
<asp:Label ID="Label33" runat="server" />
<asp:CheckBox ID="tfExcel" runat="server" />
<asp:Label ID="Label34" runat="server" />
<asp:CheckBox ID="tfPDF" runat="server" />
<asp:Label ID="Label43" runat="server" />
<asp:CheckBox ID="tfWriteback" runat="server" />
<asp:Label ID="Label44" runat="server" />
<asp:CheckBox ID="tfScheduleTasks" runat="server" />
<asp:Label ID="Label45" runat="server" />
<asp:CheckBox ID="tfHelp" runat="server" />
<asp:Label ID="Label35" runat="server" />
<asp:Label ID="Label36" runat="server" />
<input type="button" id="Button3" runat="server" />
<asp:Label ID="Label37" runat="server" />
<input type="button" id="Button4" runat="server" />
<asp:Label ID="Label38" runat="server" />
<input type="button" id="Button9" runat="server" />
<asp:Label ID="Label24" runat="server" />
<input type="button" id="Button8" runat="server" />
<asp:Label ID="Label39" runat="server" />
<input type="button" id="Button5" runat="server" />
</form></body></html>
