<%@ WebService Language="VB" Class="ADSync.ADSyncSvc" %>
