<%@ WebService Language="VB" Class="O365Svc" %>
