<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.logout" %>
