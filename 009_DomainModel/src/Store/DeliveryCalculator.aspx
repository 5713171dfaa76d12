<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Store/Store.master" Inherits="DeliveryCalculator" %>
<%@ Register TagPrefix="uc" TagName="Button" Src="~/Controls/Button.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<asp:ScriptManagerProxy ID="ScriptManagerProxy1" runat="server" />
<asp:HyperLink ID="lnkSpeedy" runat="server" NavigateUrl="http://www.speedy.bg" Target="_blank"><asp:Image ID="imgSpeedy" runat="server" AlternateText="Speedy" /></asp:HyperLink>
<p><asp:Label ID="lblYourWeight" runat="server" /><br /><asp:Label ID="lblYourInsPrice" runat="server" /></p>
<table>
  <tr><td><asp:Label ID="lblSNDR" runat="server" /></td><td><asp:DropDownList ID="SNDR" runat="server"><asp:ListItem Value="68134">гр. София</asp:ListItem></asp:DropDownList></td></tr>
  <tr><td><asp:Label ID="lblRCPT" runat="server" /></td><td><asp:DropDownList ID="RCPT" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblSERVICE" runat="server" /></td><td><asp:DropDownList ID="SERVICE" runat="server" AutoPostBack="true" /></td></tr>
  <tr><td><asp:Label ID="lblDOC" runat="server" /></td><td><input type="checkbox" id="chkDOC" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblWEIGHT" runat="server" /></td><td><asp:DropDownList ID="WEIGHT" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblVOLUME" runat="server" /></td><td><input type="text" id="VOLUME" runat="server" /> <asp:Label ID="lblVolumeAlert" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblPAL" runat="server" Visible="false" /></td><td><asp:CheckBox ID="chkPAL" runat="server" AutoPostBack="true" Visible="false" /></td></tr>
  <tr><td><asp:Label ID="lblINS" runat="server" /></td><td><input type="checkbox" id="chkINS" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblFRAG" runat="server" /></td><td><input type="checkbox" id="chkFRAG" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblVAL" runat="server" /></td><td><input type="text" id="VAL" runat="server" /> <asp:Label ID="lblCurrency" runat="server" />
    <asp:RegularExpressionValidator ID="regValue" runat="server" ControlToValidate="VAL" ValidationExpression="^\d+([.,]\d{1,2})?$" ErrorMessage="Give the value." Display="Dynamic" /></td></tr>
</table>
<p><asp:Label ID="lblSpeedyPayment" runat="server" /></p>
<uc:Button ID="Submit" runat="server" />
<uc:Button ID="btnBack" runat="server" CausesValidation="false" />
<p><asp:Label ID="lblAlert" runat="server" /></p>
</asp:Content>
