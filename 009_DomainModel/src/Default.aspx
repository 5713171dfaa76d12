<%@ Page Language="C#" AutoEventWireup="false" Inherits="_Default" %>
<!DOCTYPE html>
<html>
<head><title>Telbebex eCommerce Pro - install</title></head>
<body>
<form id="form1" runat="server">
  <h1>Telbebex eCommerce Pro</h1>
  <asp:Label ID="lblAlert" runat="server" Visible="false" CssClass="alert" />
  <asp:Panel ID="uploadPanel" runat="server" Visible="false">
    <p>Upload the configuration file (App.config) that names the warehouse database.</p>
    <asp:FileUpload ID="upl" runat="server" />
    <asp:Button ID="btnUpload" runat="server" Text="Upload" />
    <asp:Label ID="lblOperationAlert" runat="server" />
  </asp:Panel>
</form>
</body>
</html>
