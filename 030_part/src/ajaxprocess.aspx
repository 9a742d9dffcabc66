<%@ Page Language="C#" AutoEventWireup="true" Inherits="AjaxProcess" ValidateRequest="false" %>
