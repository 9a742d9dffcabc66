<%@ Page Language="C#" AutoEventWireup="true" Inherits="SwitchMap" %>
