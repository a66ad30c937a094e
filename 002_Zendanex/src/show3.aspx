<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.show3" %>
