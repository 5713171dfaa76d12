<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Store/Admin/Site.Master" Inherits="Store_Admin_About" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<h2><asp:Label ID="lblProduct" runat="server" Text="Telbebex eCommerce Pro" /></h2>
<p><asp:Label ID="lblAppVersionTitle" runat="server" Text="Version:" /> <asp:Label ID="lblAppVersion" runat="server" /></p>
<p><asp:Label ID="lblBuildDate" runat="server" Text="Build date:" /> <asp:Label ID="lblBuildDateValue" runat="server" /></p>
<p><asp:Label ID="lblDBProperties" runat="server" /></p>
<p><asp:Label ID="lblAddress" runat="server" /> <asp:Label ID="lblPhones" runat="server" /></p>
<p><asp:HyperLink ID="lnk" runat="server" Text="Store" NavigateUrl="~/Store/Default.aspx" /></p>
</asp:Content>
