<%@ Page Language="C#" AutoEventWireup="true" Inherits="PlotLibraryExplorerInner" %>
<html>
<head><title>Plot library</title></head>
<body>
<form id="form1" runat="server">
</form>
</body>
</html>
