<%@ Page Language="C#" AutoEventWireup="false" Inherits="Store_GoodProfile" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Good</title></head>
<body>
<form id="form1" runat="server">
  <asp:Panel ID="wndPreview" runat="server" CssClass="goodProfile">
    <table>
      <tr><td><asp:Literal ID="lblCodeCaption" runat="server" Text="Code:" /></td><td><asp:Label ID="lblCode" runat="server" /></td></tr>
      <tr><td><asp:Literal ID="lblNameCaption" runat="server" Text="Name:" /></td><td><asp:Label ID="lblName" runat="server" /></td></tr>
      <tr><td><asp:Literal ID="lblDescriptionCaption" runat="server" Text="Description:" /></td><td><asp:Label ID="lblDescription" runat="server" /></td></tr>
      <tr><td><asp:Literal ID="lblMeasureCaption" runat="server" Text="Measure:" /></td><td><asp:Label ID="lblMeasure" runat="server" /></td></tr>
      <tr><td><asp:Literal ID="lblPriceCaption" runat="server" Text="Price:" /></td><td><asp:Label ID="lblPrice" runat="server" /></td></tr>
    </table>
    <div id="pnlGallery" runat="server"></div>
  </asp:Panel>
</form>
</body>
</html>
