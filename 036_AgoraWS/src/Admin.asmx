<%@ WebService Class="Agora.WS.Admin" %>
