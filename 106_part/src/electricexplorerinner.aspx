<%@ Page Language="C#" AutoEventWireup="true" Inherits="ElectricExplorerInner" %>
<html>
<body>
<form id="form1" runat="server">
</form>
</body>
</html>
