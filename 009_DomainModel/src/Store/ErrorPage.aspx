<%@ Page Language="C#" AutoEventWireup="false" Inherits="Store_ErrorPage" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Error</title></head>
<body>
<form id="form1" runat="server">
  <p>The page could not be shown. <a href="Default.aspx?setdefaults=1">Back to the store</a></p>
</form>
</body>
</html>
