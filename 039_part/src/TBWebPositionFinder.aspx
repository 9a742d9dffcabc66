<%@ Page Language="C#" AutoEventWireup="false" Inherits="TBWebPositionFinder" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Position finder</title>
</head>
<body>
    <form id="PositionFinderForm" runat="server">
        <asp:PlaceHolder ID="phWebCtrlContent" runat="server" Visible="false" />
    </form>
</body>
</html>
