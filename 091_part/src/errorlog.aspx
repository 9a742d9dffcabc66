<%@ Page Language="C#" AutoEventWireup="true" Inherits="ErrorLog" %>
