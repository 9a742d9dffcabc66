<%@ Page Language="C#" AutoEventWireup="true" Inherits="WorkflowExplorerInner" %>
