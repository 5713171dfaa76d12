<%@ Page Language="C#" AutoEventWireup="false" Inherits="Store_Demo" %>
<!DOCTYPE html>
<html>
<head><title>Demo</title></head>
<body>
<form id="form1" runat="server">
  <p>This is not available in the demo.</p>
  <asp:HyperLink ID="lnkBack" runat="server" Text="Back" NavigateUrl="~/Store/Admin/Reports.aspx" />
</form>
</body>
</html>
