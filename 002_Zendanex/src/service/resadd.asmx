<%@ WebService Language="VB" Class="Zendanex.resadd" %>
