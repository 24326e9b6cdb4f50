<%@ WebService Language="VB" Class="TalriRelService" %>
