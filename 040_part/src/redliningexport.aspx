<%@ Page Language="C#" AutoEventWireup="true" Inherits="RedliningExport" %>
<html>
<head id="Head1" runat="server">
<title>Redlining Export</title>
</head>
<body>
<form id="Form1" runat="server">
<input type="hidden" id="webLayoutType" runat="server" />
</form>
</body>
</html>
