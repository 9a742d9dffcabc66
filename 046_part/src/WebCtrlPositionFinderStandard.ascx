<%@ Control Language="C#" AutoEventWireup="true" Inherits="WebCtrlPositionFinderStandard" %>
<%@ Register TagPrefix="rw" Namespace="Renritor.Web.App.Servercontrols" Assembly="Renritor.Web.App" %>
<asp:Panel ID="Panel1" runat="server" Visible="false">
    <asp:Label ID="LblTitle1" runat="server" />
    <asp:Panel ID="PanelInput1" runat="server"><asp:TextBox ID="Input1" runat="server" /></asp:Panel>
    <asp:Panel ID="PanelInput1Go" runat="server"><asp:Button ID="InputGo1" runat="server" Text="Go" /></asp:Panel>
    <asp:Panel ID="ACPanelInput1" runat="server"><rw:AutoCompleteTextBox ID="ACInput1" runat="server" /></asp:Panel>
    <asp:Panel ID="PanelList1" runat="server"><asp:DropDownList ID="Dropdownlist1" runat="server" AutoPostBack="true" /></asp:Panel>
</asp:Panel>
<asp:Panel ID="Panel2" runat="server" Visible="false">
    <asp:Label ID="LblTitle2" runat="server" />
    <asp:Panel ID="PanelInput2" runat="server"><asp:TextBox ID="Input2" runat="server" /></asp:Panel>
    <asp:Panel ID="PanelInput2Go" runat="server"><asp:Button ID="InputGo2" runat="server" Text="Go" /></asp:Panel>
    <asp:Panel ID="ACPanelInput2" runat="server"><rw:AutoCompleteTextBox ID="ACInput2" runat="server" /></asp:Panel>
    <asp:Panel ID="PanelList2" runat="server"><asp:DropDownList ID="Dropdownlist2" runat="server" AutoPostBack="true" /></asp:Panel>
</asp:Panel>
<asp:Panel ID="Panel3" runat="server" Visible="false">
    <asp:Label ID="LblTitle3" runat="server" />
    <asp:Panel ID="PanelInput3" runat="server"><asp:TextBox ID="Input3" runat="server" /></asp:Panel>
    <asp:Panel ID="PanelInput3Go" runat="server"><asp:Button ID="InputGo3" runat="server" Text="Go" /></asp:Panel>
    <asp:Panel ID="ACPanelInput3" runat="server"><rw:AutoCompleteTextBox ID="ACInput3" runat="server" /></asp:Panel>
    <asp:Panel ID="PanelList3" runat="server"><asp:DropDownList ID="Dropdownlist3" runat="server" AutoPostBack="true" /></asp:Panel>
</asp:Panel>
<asp:Panel ID="Panel4" runat="server" Visible="false">
    <asp:Label ID="LblTitle4" runat="server" />
    <asp:Panel ID="PanelInput4" runat="server"><asp:TextBox ID="Input4" runat="server" /></asp:Panel>
    <asp:Panel ID="PanelInput4Go" runat="server"><asp:Button ID="InputGo4" runat="server" Text="Go" /></asp:Panel>
    <asp:Panel ID="ACPanelInput4" runat="server"><rw:AutoCompleteTextBox ID="ACInput4" runat="server" /></asp:Panel>
    <asp:Panel ID="PanelList4" runat="server"><asp:DropDownList ID="Dropdownlist4" runat="server" AutoPostBack="true" /></asp:Panel>
</asp:Panel>
<asp:ListBox ID="ListBoxChoice" runat="server" AutoPostBack="true" />
<asp:Button ID="butOk" runat="server" Text="OK" />
<asp:Button ID="butClear" runat="server" Text="Clear" />
<asp:PlaceHolder ID="PlaceHolderMessage" runat="server" />
