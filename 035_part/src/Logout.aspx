<%@ Page Language="C#" AutoEventWireup="true" Inherits="Logout" %>
<!DOCTYPE html>
<html>
<head><title>Logout</title></head>
<body>
    <form id="LogoutForm" runat="server">
        <p>You are logged out. <a href="Login.aspx">Login</a></p>
    </form>
</body>
</html>
