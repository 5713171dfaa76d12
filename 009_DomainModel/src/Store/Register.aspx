<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Store/Store.master" Inherits="Store_Register" %>
<%@ Register TagPrefix="uc" TagName="MessageBox" Src="~/Controls/MessageBox.ascx" %>
<%@ Register TagPrefix="uc" TagName="Button" Src="~/Controls/Button.ascx" %>
<%@ Register TagPrefix="uc" TagName="Captcha" Src="~/Controls/Captcha.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<div id="registerPanelContainer" runat="server">
  <h2><asp:Label ID="lblRegisterFormTitle" runat="server" /></h2>
  <uc:MessageBox ID="myMsgDlg" runat="server" />
  <asp:RadioButtonList ID="rblUserType" runat="server" AutoPostBack="true" RepeatDirection="Horizontal" />
  <table id="pnlCompanyForm" runat="server">
    <tr><td>Company:</td><td><asp:TextBox ID="tbCompanyName" runat="server" /><asp:RequiredFieldValidator runat="server" ControlToValidate="tbCompanyName" ErrorMessage="Fill in the company." Display="Dynamic" /></td></tr>
    <tr><td>Address:</td><td><asp:TextBox ID="tbCompanyAdress" runat="server" /><asp:RequiredFieldValidator runat="server" ControlToValidate="tbCompanyAdress" ErrorMessage="Fill in the address." Display="Dynamic" /></td></tr>
    <tr><td>Post code:</td><td><asp:TextBox ID="tbCompanyPostCode" runat="server" /><asp:RequiredFieldValidator runat="server" ControlToValidate="tbCompanyPostCode" ErrorMessage="Fill in the post code." Display="Dynamic" /></td></tr>
    <tr><td>Manager:</td><td><asp:TextBox ID="tbMOL" runat="server" /></td></tr>
    <tr><td>Company ID:</td><td><asp:TextBox ID="tbBulstat" runat="server" /></td></tr>
    <tr><td>VAT number:</td><td><asp:TextBox ID="tbVatNumber" runat="server" /></td></tr>
    <tr><td>Telephone:</td><td><asp:TextBox ID="tbCompanyPhone" runat="server" /></td></tr>
    <tr id="trCompanyEmail" runat="server"><td>E-mail:</td><td><asp:TextBox ID="tbCompanyEmail" runat="server" /><asp:RequiredFieldValidator runat="server" ControlToValidate="tbCompanyEmail" ErrorMessage="Fill in the e-mail." Display="Dynamic" /></td></tr>
    <tr id="trCompanyUsername" runat="server"><td>Username:</td><td><asp:TextBox ID="tbCompanyUsername" runat="server" />
      <asp:RequiredFieldValidator runat="server" ControlToValidate="tbCompanyUsername" ErrorMessage="Fill in the username." Display="Dynamic" />
      <asp:RegularExpressionValidator ID="RegularExpressionValidator4" runat="server" ControlToValidate="tbCompanyUsername" ValidationExpression="^[A-Za-z0-9_.@-]{3,30}$" ErrorMessage="3 to 30 letters, digits or _ . @ -" Display="Dynamic" /></td></tr>
    <tr><td>Password:</td><td><asp:TextBox ID="tbCompanyPassword" runat="server" TextMode="Password" />
      <asp:RegularExpressionValidator ID="RegularExpressionValidator3" runat="server" ControlToValidate="tbCompanyPassword" ValidationExpression="^.{4,30}$" ErrorMessage="4 to 30 characters." Display="Dynamic" />
      <asp:RequiredFieldValidator ID="rfvCompanyPassword" runat="server" ControlToValidate="tbCompanyPassword" ErrorMessage="Fill in the password." Display="Dynamic" /></td></tr>
    <tr><td>Password again:</td><td><asp:TextBox ID="tbCompanyConfirmPassword" runat="server" TextMode="Password" />
      <asp:CompareValidator runat="server" ControlToValidate="tbCompanyConfirmPassword" ControlToCompare="tbCompanyPassword" ErrorMessage="The passwords differ." Display="Dynamic" /></td></tr>
  </table>
  <table id="pnlPersonForm" runat="server" visible="false">
    <tr><td>Names:</td><td><asp:TextBox ID="tbNames" runat="server" /><asp:RequiredFieldValidator runat="server" ControlToValidate="tbNames" ErrorMessage="Fill in your names." Display="Dynamic" /></td></tr>
    <tr><td>Address:</td><td><asp:TextBox ID="tbAddress" runat="server" /><asp:RequiredFieldValidator runat="server" ControlToValidate="tbAddress" ErrorMessage="Fill in the address." Display="Dynamic" /></td></tr>
    <tr><td>Post code:</td><td><asp:TextBox ID="tbPostCode" runat="server" /><asp:RequiredFieldValidator runat="server" ControlToValidate="tbPostCode" ErrorMessage="Fill in the post code." Display="Dynamic" /></td></tr>
    <tr><td>Telephone:</td><td><asp:TextBox ID="tbPhone" runat="server" /></td></tr>
    <tr id="trEmail" runat="server"><td>E-mail:</td><td><asp:TextBox ID="tbEmail" runat="server" /><asp:RequiredFieldValidator runat="server" ControlToValidate="tbEmail" ErrorMessage="Fill in the e-mail." Display="Dynamic" /></td></tr>
    <tr id="trUsername" runat="server"><td>Username:</td><td><asp:TextBox ID="tbUsername" runat="server" />
      <asp:RequiredFieldValidator runat="server" ControlToValidate="tbUsername" ErrorMessage="Fill in the username." Display="Dynamic" />
      <asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="tbUsername" ValidationExpression="^[A-Za-z0-9_.@-]{3,30}$" ErrorMessage="3 to 30 letters, digits or _ . @ -" Display="Dynamic" /></td></tr>
    <tr><td>Password:</td><td><asp:TextBox ID="tbPassword" runat="server" TextMode="Password" />
      <asp:RegularExpressionValidator ID="RegularExpressionValidator2" runat="server" ControlToValidate="tbPassword" ValidationExpression="^.{4,30}$" ErrorMessage="4 to 30 characters." Display="Dynamic" />
      <asp:RequiredFieldValidator ID="rfvPassword" runat="server" ControlToValidate="tbPassword" ErrorMessage="Fill in the password." Display="Dynamic" /></td></tr>
    <tr><td>Password again:</td><td><asp:TextBox ID="tbConfirmPassword" runat="server" TextMode="Password" />
      <asp:CompareValidator runat="server" ControlToValidate="tbConfirmPassword" ControlToCompare="tbPassword" ErrorMessage="The passwords differ." Display="Dynamic" /></td></tr>
  </table>
  <uc:Captcha ID="ctrlCaptcha" runat="server" />
  <uc:MessageBox ID="ctrlCaptchaMessageBox" runat="server" />
  <uc:Button ID="btnRegister" runat="server" Text="Register" />
  <uc:Button ID="btnSave" runat="server" Text="Save" Visible="false" />
  <uc:Button ID="btnCancel" runat="server" Text="Cancel" CausesValidation="false" />
</div>
</asp:Content>
