<%@ WebService Language="C#" Class="BirtFileServer.FileServer" %>
