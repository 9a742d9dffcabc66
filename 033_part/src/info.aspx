<%@ Page Language="C#" AutoEventWireup="true" Inherits="Info" %>
<form id="form1" runat="server"></form>
