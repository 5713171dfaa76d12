<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Store/Admin/Site.Master" Inherits="Store_Admin_License" %>
<%@ Register TagPrefix="uc" TagName="MessageBox" Src="~/Controls/MessageBox.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<uc:MessageBox ID="msgBox" runat="server" Visible="false" />
<asp:Label ID="Label1" runat="server" Text="Licensed domains:" />
<asp:Panel ID="pnlDomains" runat="server" />
<asp:Button ID="btnDeleteLicences" runat="server" Text="Remove the checked domains" CausesValidation="false" />
<p><asp:Label ID="lblManual" runat="server" Text="Send the serial number of your domain to get a licence code." /></p>
<p><asp:Label ID="lblDomain" runat="server" Text="Domain:" /> <asp:TextBox ID="tbDomain" runat="server" ValidationGroup="serial" />
  <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="tbDomain" ErrorMessage="*" ValidationGroup="serial" Display="Dynamic" />
  <asp:Button ID="btnSerialNumber" runat="server" Text="Serial number" ValidationGroup="serial" /></p>
<p><asp:Label ID="lblSerialNumber" runat="server" Text="Serial number:" /> <input type="text" id="tbSerialNumber" runat="server" readonly="readonly" size="60" /></p>
<p><asp:Label ID="lblCode" runat="server" Text="Licence code:" /> <asp:TextBox ID="tbLicence" runat="server" Columns="60" ValidationGroup="licence" />
  <asp:RequiredFieldValidator ID="licenceValidator" runat="server" ControlToValidate="tbLicence" ErrorMessage="*" ValidationGroup="licence" Display="Dynamic" />
  <asp:Button ID="btnSetLicence" runat="server" Text="Add" ValidationGroup="licence" /></p>
</asp:Content>
