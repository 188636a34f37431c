<%@ WebService Class="Agora.WS.Alrivik" %>
