<%@ Page Language="C#" Inherits="Dorveren.ZALVOTIA.Web.FileUploadDispatcher" %>
<html><body><span id="success"><%= _success %></span><span id="guid"><%= _guid %></span></body></html>
