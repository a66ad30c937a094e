<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zendanex._Default" %>
