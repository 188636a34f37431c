<%@ Page Language="C#" Inherits="Dorveren.ZALVOTIA.Web.ActionHandler" %>
