<%@ Page Language="C#" AutoEventWireup="true" Inherits="DimensioningInner" %>
<html>
<head><title>Dimensioning</title></head>
<body>
<form id="frmDimensioning" runat="server">
<asp:RadioButtonList id="rblLineMarking" runat="server" AutoPostBack="true">
  <asp:ListItem Value="DimensionLine" Selected="True">DimensionLine</asp:ListItem>
  <asp:ListItem Value="Marking">Marking</asp:ListItem>
</asp:RadioButtonList>
<asp:DropDownList id="listDrawlayers" runat="server" AutoPostBack="true" OnSelectedIndexChanged="listDrawlayers_SelectedIndexChange" />
<asp:Button id="btnNew" runat="server" Text="New" OnClientClick="InquireLayerName();" OnClick="btnNew_Click" />
<asp:Button id="btnDelete" runat="server" Text="Delete" OnClick="btnDelete_Click" />
<asp:Label id="lblSnap" runat="server" Text="Snap" />
<asp:CheckBox id="ckbSnap" runat="server" AutoPostBack="true" OnCheckedChanged="ckbSnap_CheckedChanged" />
<asp:Label id="lblSnapRatio" runat="server" Text="Snap radius" />
<asp:TextBox id="tbSnapRatio" runat="server" />
<asp:RequiredFieldValidator id="rfvSnapRatio" runat="server" ControlToValidate="tbSnapRatio" ErrorMessage="*" />
<asp:CompareValidator id="cvSnapRatio" runat="server" ControlToValidate="tbSnapRatio" Type="Double" Operator="DataTypeCheck" ErrorMessage="*" />
<asp:Label id="lblPattern" runat="server" Text="Pattern" />
<asp:DropDownList id="listPattern" runat="server">
  <asp:ListItem Value="Solid">Solid</asp:ListItem>
  <asp:ListItem Value="Dash">Dash</asp:ListItem>
  <asp:ListItem Value="Dot">Dot</asp:ListItem>
</asp:DropDownList>
<asp:Label id="lblColor" runat="server" Text="Color" />
<asp:DropDownList id="listColor" runat="server">
  <asp:ListItem Value="FF000000">Black</asp:ListItem>
  <asp:ListItem Value="FF0000FF">Red</asp:ListItem>
</asp:DropDownList>
<asp:Label id="lblTextColor" runat="server" Text="Text color" />
<asp:DropDownList id="listTextColor" runat="server">
  <asp:ListItem Value="FF000000">Black</asp:ListItem>
  <asp:ListItem Value="FF0000FF">Red</asp:ListItem>
</asp:DropDownList>
<asp:Label id="lblTextSize" runat="server" Text="Text size" />
<asp:TextBox id="tbTextSize" runat="server" />
<asp:RequiredFieldValidator id="rfvTextSize" runat="server" ControlToValidate="tbTextSize" ErrorMessage="*" />
<asp:RangeValidator id="rvTextSize" runat="server" ControlToValidate="tbTextSize" Type="Integer" MinimumValue="1" MaximumValue="100" ErrorMessage="*" />
<asp:Button id="btnSave" runat="server" Text="Save" OnClick="btnSave_Click" />
<asp:Button id="btnClearObjects" runat="server" Text="Clear" OnClick="btnClearObjects_Click" />
<asp:Button id="btnDigitize" runat="server" Text="Digitize" OnClick="btnDigitize_Click" />
<input type="hidden" id="dimensionInfo" runat="server" />
<input type="hidden" id="dimensionMode" runat="server" />
</form>
</body>
</html>
