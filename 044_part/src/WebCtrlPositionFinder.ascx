<%@ Control Language="C#" AutoEventWireup="true" Inherits="WebCtrlPositionFinder" %>
<asp:Label ID="lblDocument" runat="server" />
<asp:DropDownList ID="ListDocument" runat="server" AutoPostBack="true" />
<asp:Panel ID="PanelQuery" runat="server" Visible="false">
    <asp:Label ID="lblQuery" runat="server" />
    <asp:DropDownList ID="ListQuery" runat="server" AutoPostBack="true" />
</asp:Panel>
<asp:PlaceHolder ID="PlaceHolderCtrlEntry" runat="server" />
<div id="wait1" style="visibility:hidden"><asp:Label ID="lblWait" runat="server" /></div>
