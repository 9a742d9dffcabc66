<%@ Page Language="C#" AutoEventWireup="true" Inherits="LoadTBWebJS" %>
<!DOCTYPE html>
<html>
<head><title>LoadTBWebJS</title></head>
<body>
    <form id="form1" runat="server">
        <input id="IsAJAXViewer" type="hidden" runat="server" />
    </form>
</body>
</html>
