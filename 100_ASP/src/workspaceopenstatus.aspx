<%@ Page Language="C#" AutoEventWireup="true" Inherits="ASP.WorkspaceOpenStatus" %>
