<%@ Page Language="C#" AutoEventWireup="false" Inherits="Store_Admin_Login" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Telbebex eCommerce Pro - sign in</title></head>
<body>
<form id="form1" runat="server" defaultbutton="btnLogin">
  <h2>Administration</h2>
  <asp:Label ID="lblAlert" runat="server" Visible="false" CssClass="alert" />
  <table>
    <tr><td>User:</td><td><asp:TextBox ID="tbUser" runat="server" /></td></tr>
    <tr><td>Password:</td><td><asp:TextBox ID="tbPassword" runat="server" TextMode="Password" /></td></tr>
  </table>
  <asp:Button ID="btnLogin" runat="server" Text="Sign in" />
</form>
</body>
</html>
