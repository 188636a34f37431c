<%@ WebService Language="C#" Class="SharePointServices.Lists" %>
