<%@ Page Language="C#" AutoEventWireup="false" Inherits="velbero.bbs_list" %>
