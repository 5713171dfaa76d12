<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Store/Admin/Site.Master" Inherits="Store_Admin_Config" %>
<%@ Register TagPrefix="uc" TagName="MessageBox" Src="~/Controls/MessageBox.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<uc:MessageBox ID="msgBox" runat="server" Visible="false" />
<h3><asp:Label ID="lblSMTPSettings" runat="server" Text="E-mail (SMTP)" /></h3>
<table id="tabForm" runat="server">
  <tr><td><asp:Label ID="lblSmtpHost" runat="server" Text="SMTP server:" /></td><td><asp:TextBox ID="tbSmtpHost" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblPort" runat="server" /></td><td><asp:TextBox ID="tbPort" runat="server" Columns="5" /></td></tr>
  <tr><td><asp:Label ID="lblSmtpUser" runat="server" Text="User:" /></td><td><asp:TextBox ID="tbSmtpUser" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblSmtpPassword" runat="server" Text="Password:" /></td><td><asp:TextBox ID="tbSmtpPassword" runat="server" TextMode="Password" /></td></tr>
  <tr><td><asp:Label ID="lblSmtpSender" runat="server" Text="Sender:" /></td><td><asp:TextBox ID="tbSmtpSender" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblSmtpSubject" runat="server" Text="Subject:" /></td><td><asp:TextBox ID="tbSmtpSubject" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblMailsList" runat="server" Text="Recipients:" /></td><td><asp:TextBox ID="tbMailsList" runat="server" Columns="50" />
    <asp:Label ID="lblMailsListExample" runat="server" Text="a@example.com, b@example.com" /></td></tr>
</table>
<asp:Button ID="btnTest" runat="server" Text="Send a test e-mail" CausesValidation="false" />
<table>
  <tr><td><asp:Label ID="lblTheme" runat="server" Text="Theme:" /></td><td><asp:DropDownList ID="cmbTheme" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblPartner" runat="server" /></td><td><asp:DropDownList ID="cmbPartners" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblObject" runat="server" /></td><td><asp:DropDownList ID="cmbObjects" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblOperator" runat="server" /></td><td><asp:DropDownList ID="cmbOperators" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblCurrency" runat="server" Text="Currency" /></td><td><asp:DropDownList ID="cmbCurrency" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblDefaultGroup" runat="server" Text="Default group:" /></td><td><asp:DropDownList ID="cmbDefaultGoodGroup" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblPriceGroup" runat="server" Text="Price group" /></td><td><asp:DropDownList ID="cmbPriceGroup" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblDeliveryNote" runat="server" Text="Delivery note" /></td><td><asp:TextBox ID="tbDeliveryNote" runat="server" Columns="50" /></td></tr>
  <tr><td><asp:Label ID="lblPageSize" runat="server" Text="Goods on a page" /></td><td><asp:TextBox ID="tbPageSize" runat="server" Columns="4" />
    <asp:RequiredFieldValidator ID="PageSizeFieldValidator" runat="server" ControlToValidate="tbPageSize" ErrorMessage="*" Display="Dynamic" />
    <ajaxToolkit:FilteredTextBoxExtender ID="PageSizeFilter" runat="server" TargetControlID="tbPageSize" FilterType="Numbers" /></td></tr>
  <tr><td><asp:Label ID="lblKIN" runat="server" Text="ePay KIN:" /></td><td><asp:TextBox ID="tbKIN" runat="server" /></td></tr>
</table>
<asp:Button ID="btnUpload" runat="server" Text="New configuration file" CausesValidation="false" />
<h3><asp:Label ID="GridViewConfiguration" runat="server" Text="Columns of the goods list" /></h3>
<p><asp:CheckBox ID="CheckBoxField1" runat="server" /> <asp:Label ID="LabelField1" runat="server" Text="Image" />
   <asp:CheckBox ID="CheckBoxField4" runat="server" /> <asp:Label ID="LabelField4" runat="server" Text="Measure" />
   <asp:CheckBox ID="CheckBoxField5" runat="server" /> <asp:Label ID="LabelField5" runat="server" Text="Availability" />
   <asp:CheckBox ID="CheckBoxField6" runat="server" /> <asp:Label ID="LabelField6" runat="server" Text="Description" /></p>
<h3><asp:Label ID="lblSEO" runat="server" Text="Search engines" /></h3>
<table>
  <tr><td><asp:Label ID="lblTitle" runat="server" Text="Title:" /></td><td><asp:TextBox ID="tbTitle" runat="server" Columns="60" MaxLength="255" /> <asp:Label ID="lblMaxTitle" runat="server" Text="(up to 255)" /></td></tr>
  <tr><td><asp:Label ID="lblDescription" runat="server" Text="Description:" /></td><td><asp:TextBox ID="tbDescription" runat="server" Columns="60" MaxLength="255" /> <asp:Label ID="lblMaxDescription" runat="server" Text="(up to 255)" /></td></tr>
  <tr><td><asp:Label ID="lblKeywords" runat="server" Text="Keywords:" /></td><td><asp:TextBox ID="tbKeywords" runat="server" Columns="60" MaxLength="255" /> <asp:Label ID="lblMaxKeywords" runat="server" Text="(up to 255)" /></td></tr>
</table>
<asp:Button ID="btnOK" runat="server" Text="Save" />
</asp:Content>
