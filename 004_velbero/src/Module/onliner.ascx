<%@ Control Language="C#" AutoEventWireup="false" Inherits="velbero.Module.Onliner" %>
