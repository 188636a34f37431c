<%@ WebService Language="C#" Class="SharePointServices.Copy" %>
