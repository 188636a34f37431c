<%@ Application Inherits="Agora.WS.Global_asax" %>
