<%@ Page Language="C#" AutoEventWireup="false" Inherits="velbero.loadonline" %>
