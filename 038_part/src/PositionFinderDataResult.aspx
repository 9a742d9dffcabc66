<%@ Page Language="C#" AutoEventWireup="true" Inherits="_Default" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Position finder results</title>
</head>
<body>
    <form id="DataResultForm" runat="server">
        <asp:Label ID="LabelCount" runat="server" />
        <asp:GridView ID="GridViewResults" runat="server" AllowPaging="true" AutoGenerateSelectButton="true" OnPageIndexChanging="GridViewResults_PageIndexChanging" />
        <asp:Button ID="ButtonOK" runat="server" Text="OK" OnClick="ButtonOK_Click" />
        <asp:Button ID="ButtonHelp" runat="server" Text="?" OnClick="ButtonHelp_Click" />
    </form>
</body>
</html>
