<%@ WebService Language="C#" Class="SharePointServices.Versions" %>
