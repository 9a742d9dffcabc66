<%@ Page Language="C#" AutoEventWireup="true" Inherits="WaitDocument" %>
<!DOCTYPE html>
<html>
<head><title></title></head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="LoadingLabel" runat="server" />
    </form>
</body>
</html>
