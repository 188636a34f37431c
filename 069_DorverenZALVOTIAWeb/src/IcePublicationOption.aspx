<%@ Page Language="C#" Inherits="Dorveren.ZALVOTIA.Web.IcePublicationOption" %>
<%@ Register TagPrefix="z" Namespace="Dorveren.ZALVOTIA.Web.Controls" Assembly="Dorveren.ZALVOTIA.Web" %>
<html><head runat="server"><title></title></head>
<body><form runat="server">
<z:LoadingPopUp ID="LoadingPopUp" runat="server" />
<z:ConfirmPopUp ID="ConfirmPopUp" runat="server" />
<h3><asp:Label ID="iTitlePanel" runat="server" /></h3> <asp:Label ID="iLabelHelp" runat="server" />
<h4><asp:Label ID="iTitleResultCopy" runat="server" /></h4>
<p><asp:Label ID="iLabelFileLocation" runat="server" /> <input type="text" id="fileLocation" /></p>
<p><asp:Label ID="iLabelFileName" runat="server" /> <input type="text" id="fileName" /></p>
<p><asp:Label ID="iLabelVersion" runat="server" />
<input type="radio" name="versionType" value="MAJOR_VERSION" checked="checked" /><%= _labelMajorVersion %>
<input type="radio" name="versionType" value="MINOR_VERSION" /><%= _labelMinorVersion %></p>
<input type="button" value="<%= _labelRecalculateButton %>" />
</form></body></html>
