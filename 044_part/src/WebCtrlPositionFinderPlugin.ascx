<%@ Control Language="C#" AutoEventWireup="true" Inherits="WebCtrlPositionFinderPlugin" %>
<asp:Panel ID="Panel1" runat="server" Visible="false">
    <asp:Label ID="LblTitle1" runat="server" />
    <asp:TextBox ID="Input1" runat="server" />
</asp:Panel>
<asp:Panel ID="Panel2" runat="server" Visible="false">
    <asp:Label ID="LblTitle2" runat="server" />
    <asp:TextBox ID="Input2" runat="server" />
</asp:Panel>
<asp:Panel ID="Panel3" runat="server" Visible="false">
    <asp:Label ID="LblTitle3" runat="server" />
    <asp:TextBox ID="Input3" runat="server" />
</asp:Panel>
<asp:Panel ID="Panel4" runat="server" Visible="false">
    <asp:Label ID="LblTitle4" runat="server" />
    <asp:TextBox ID="Input4" runat="server" />
</asp:Panel>
<asp:Panel ID="Panel5" runat="server" Visible="false">
    <asp:Label ID="LblTitle5" runat="server" />
    <asp:TextBox ID="Input5" runat="server" />
</asp:Panel>
<asp:Button ID="butFind" runat="server" />
<asp:Label ID="lblMessage" runat="server" />
