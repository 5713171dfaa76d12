<%@ Page Language="C#" AutoEventWireup="false" Inherits="Store_feedback" %>
<%@ Register TagPrefix="uc" TagName="MessageBox" Src="~/Controls/MessageBox.ascx" %>
<%@ Register TagPrefix="uc" TagName="Button" Src="~/Controls/Button.ascx" %>
<%@ Register TagPrefix="uc" TagName="Captcha" Src="~/Controls/Captcha.ascx" %>
<!DOCTYPE html>
<html>
<head id="MasterHeadTag" runat="server"><title>Feedback</title></head>
<body>
<form id="form1" runat="server">
  <uc:MessageBox ID="msgBox" runat="server" Visible="false" />
  <table id="maintable" runat="server">
    <tr><td><asp:Label ID="lblName" runat="server" Text="Name:" /></td>
        <td><asp:TextBox ID="tbName" runat="server" /><asp:RequiredFieldValidator ID="reqtbName" runat="server" ControlToValidate="tbName" ErrorMessage="*" Display="Dynamic" /></td></tr>
    <tr><td><asp:Label ID="lblEmail" runat="server" Text="E-mail:" /></td>
        <td><asp:TextBox ID="tbEmail" runat="server" />
            <asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="tbEmail" ValidationExpression="^[^@\s]+@[^@\s]+\.[^@\s]+$" ErrorMessage="Wrong e-mail." Display="Dynamic" />
            <asp:RequiredFieldValidator ID="reqtbEmail" runat="server" ControlToValidate="tbEmail" ErrorMessage="*" Display="Dynamic" /></td></tr>
    <tr><td><asp:Label ID="lblPhone" runat="server" Text="Telephone:" /></td>
        <td><asp:TextBox ID="tbPhone" runat="server" /><asp:RequiredFieldValidator ID="reqPhone" runat="server" ControlToValidate="tbPhone" ErrorMessage="*" Display="Dynamic" /></td></tr>
    <tr><td><asp:Label ID="lblDescription" runat="server" Text="Message:" /></td>
        <td><asp:TextBox ID="tbMessage" runat="server" TextMode="MultiLine" Rows="5" Columns="40" /><asp:RequiredFieldValidator ID="reqtbMessage" runat="server" ControlToValidate="tbMessage" ErrorMessage="*" Display="Dynamic" /></td></tr>
  </table>
  <uc:Captcha ID="ctrlCaptcha" runat="server" />
  <uc:Button ID="btnSend" runat="server" Text="Send" />
</form>
</body>
</html>
