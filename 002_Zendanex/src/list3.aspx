<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex.list3" %>
