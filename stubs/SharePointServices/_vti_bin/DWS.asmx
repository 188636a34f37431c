<%@ WebService Language="C#" Class="SharePointServices.Dws" %>
