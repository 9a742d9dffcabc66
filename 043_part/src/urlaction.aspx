<%@ Page Language="C#" AutoEventWireup="true" Inherits="UrlAction" %>
