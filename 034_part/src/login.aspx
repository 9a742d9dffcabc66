<%@ Page Language="C#" AutoEventWireup="true" Inherits="TBLogin" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title></title>
    <script type="text/javascript">
        // A sign-in given by the address (or a login plug-in) is posted back at once.
        window.onload = function () {
            if (document.getElementById('IsButtonLoginClicked').value == 'true') {
                document.getElementById('pleaseWait').style.display = 'block';
                document.getElementById('LoginForm').submit();
            }
        };
    </script>
</head>
<body>
    <form id="LoginForm" runat="server">
        <h2><asp:Localize ID="ConnectToTB" runat="server" Text="Connect to Renritor" /></h2>
        <fieldset>
            <legend><asp:Localize ID="Lbl_RenritorUser" runat="server" Text="Renritor user" /></legend>
            <p><asp:Localize ID="Lbl_UserName" runat="server" Text="User name" />
               <asp:TextBox ID="Txt_Username" runat="server" /></p>
            <p><asp:Localize ID="PasswordText" runat="server" Text="Password" />
               <asp:TextBox ID="Txt_Password" runat="server" TextMode="Password" /></p>
        </fieldset>
        <input id="ButtonOptions" type="button" runat="server" onclick="showOptions();" />
        <div id="gbSystemUser" style="display: none">
            <fieldset>
                <legend><asp:Localize ID="Lcl_OptionsGroupCaption" runat="server" Text="System database" /></legend>
                <p><asp:Localize ID="Lcl_SystemUserName" runat="server" Text="System user" />
                   <asp:TextBox ID="Txt_SystemUser" runat="server" /></p>
                <p><asp:Localize ID="Lcl_SystemUserPassword" runat="server" Text="System password" />
                   <asp:TextBox ID="Txt_SystemPassword" runat="server" TextMode="Password" /></p>
                <p><asp:Localize ID="Lcl_ServiceName" runat="server" Text="Service name" />
                   <asp:TextBox ID="Txt_ServiceName" runat="server" /></p>
            </fieldset>
        </div>
        <asp:Button ID="ButtonLogin" runat="server" Text="OK" OnClick="ButtonLogin_Click" />
        <asp:Button ID="ButtonHelp" runat="server" Text="?" OnClick="ButtonHelp_Click" />
        <input id="IsButtonHelpClicked" type="hidden" runat="server" value="false" />
        <input id="IsButtonLoginClicked" type="hidden" runat="server" value="false" />
        <p style="display: none" id="pleaseWait"><asp:Localize ID="PleaseWait" runat="server" Text="Please wait..." /></p>
        <asp:Label ID="LabelError" runat="server" ForeColor="Red" />
    </form>
</body>
</html>
