<%@ Page Language="C#" AutoEventWireup="true" Inherits="OpenProject" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title></title>
    <script type="text/javascript">
        function setSelectedId(id) {
            document.getElementById('selectedWorkspace').value = document.getElementById(id).innerText;
        }
    </script>
</head>
<body>
    <form id="OpenProjectForm" runat="server">
        <asp:PlaceHolder ID="WorkspaceTableHolder" runat="server" />
        <asp:Button ID="ButtonOpen" runat="server" Text="Open" OnClick="ButtonOpen_Click" />
        <asp:Button ID="ButtonCancel" runat="server" Text="Cancel" OnClick="ButtonCancel_Click" />
        <asp:Button ID="ButtonHelp" runat="server" Text="?" OnClick="ButtonHelp_Click" />
    </form>
</body>
</html>
