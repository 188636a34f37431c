<%@ WebHandler Language="C#" Class="Torvodex.onVision.WebServices.Handlers.QueryMetaDataHandler" %>
