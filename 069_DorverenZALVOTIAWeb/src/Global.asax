<%@ Application Language="C#" Inherits="Dorveren.ZALVOTIA.Web.Global" %>
