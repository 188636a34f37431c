<%@ Page Language="C#" Inherits="Dorveren.ZALVOTIA.Web.IceRecalculationOption" %>
<%@ Register TagPrefix="z" Namespace="Dorveren.ZALVOTIA.Web.Controls" Assembly="Dorveren.ZALVOTIA.Web" %>
<html><head runat="server"><title></title></head>
<body><form runat="server">
<z:LoadingPopUp ID="LoadingPopUp" runat="server" />
<z:ValidationPopUp ID="ValidationPopUp" runat="server" />
<z:ConfirmPopUp ID="DownloadPopUp" runat="server" />
<z:ConfirmPopUp ID="ConfirmPopUp" runat="server" />
<h3><asp:Label ID="iTitlePanel" runat="server" /></h3> <asp:Label ID="iLabelHelp" runat="server" />
<h4><asp:Label ID="iTitleOutputFormat" runat="server" /></h4>
<p><asp:Label ID="iLabelFormat" runat="server" />
<input type="checkbox" id="formatPDF" /><asp:Label ID="iLabelPDF" runat="server" />
<input type="checkbox" id="formatHTML" /><asp:Label ID="iLabelHTML" runat="server" />
<input type="checkbox" id="formatOffice" /><asp:Label ID="iLabelOffice" runat="server" />
<input type="checkbox" id="contentTable" /><asp:Label ID="iLabelContentTable" runat="server" /></p>
<h4><asp:Label ID="iTitlePromptValue" runat="server" /></h4>
<table id="prompts"><tr><th><asp:Label ID="iLabelCode" runat="server" /></th><th><asp:Label ID="iLabelDescription" runat="server" /></th>
<th><asp:Label ID="iLabelFilterFrom" runat="server" /></th><th><asp:Label ID="iLabelFilterTo" runat="server" /></th></tr></table>
<h4><asp:Label ID="iTitleExtractType" runat="server" /></h4>
<p><input type="radio" name="extractType" value="primary" checked="checked" /><asp:Label ID="iLabelPrimarySheet" runat="server" />
<input type="radio" name="extractType" value="drill" /><asp:Label ID="iLabelDrillPath" runat="server" /></p>
<h4><asp:Label ID="iTitlePrimarySheet" runat="server" /></h4>
<table id="primarySheets"><tr><th></th><th><asp:Label ID="iLabelWorksheet" runat="server" /></th><th><asp:Label ID="iLabelDocument" runat="server" /></th>
<th><asp:Label ID="iLabelCube" runat="server" /></th><th><asp:Label ID="iLabelGraphic" runat="server" /></th></tr></table>
<h4><asp:Label ID="iTitleDrillPath" runat="server" /></h4>
<table id="drillPaths"><tr><th><asp:Label ID="iLabelCode2" runat="server" /></th><th><asp:Label ID="iLabelDescription2" runat="server" /></th>
<th><asp:Label ID="iLabelTimeTaken" runat="server" /></th><th><asp:Label ID="iLabelModifiedBy" runat="server" /></th></tr></table>
<h4><asp:Label ID="iTitleTreeNode" runat="server" /></h4>
<table id="treeNodes"><tr><th></th><th><asp:Label ID="iLabelWorksheet2" runat="server" /></th><th><asp:Label ID="iLabelDocument2" runat="server" /></th>
<th><asp:Label ID="iLabelCube2" runat="server" /></th><th><asp:Label ID="iLabelGraphic2" runat="server" /></th></tr></table>
<input type="button" value="<%= _labelSubmitButton %>" />
</form></body></html>
