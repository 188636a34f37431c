<%@ WebService Language="C#" Class="SharePointServices.SiteData" %>
