<%@ Page Language="C#" AutoEventWireup="true" Inherits="ActivateDocument" %>
