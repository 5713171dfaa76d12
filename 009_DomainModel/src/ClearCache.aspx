<%@ Page Language="C#" AutoEventWireup="false" Inherits="ClearCache" %>
<!DOCTYPE html>
<html>
<head><title>Clear cache</title></head>
<body>
<form id="form1" runat="server">
  <asp:Label ID="lblAlert" runat="server" />
</form>
</body>
</html>
