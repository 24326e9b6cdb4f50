<%@ WebService Language="VB" Class="ExTAgent" %>
