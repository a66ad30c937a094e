<%@ Page Language="C#" AutoEventWireup="false" Inherits="velbero.loadchildbbs" %>
