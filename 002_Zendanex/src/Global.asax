<%@ Application Language="VB" Inherits="Zendanex.Global" %>
