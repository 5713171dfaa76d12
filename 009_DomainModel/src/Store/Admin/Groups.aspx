<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Store/Admin/Site.Master" Inherits="Store_Admin_Groups" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="~/Controls/Menu.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<asp:Label ID="lblAlert" runat="server" Visible="false" CssClass="alert" />
<table><tr>
  <td valign="top"><asp:Label ID="lblGroups" runat="server" Text="Groups (click to hide):" /><uc:Menu ID="menuGroups" runat="server" /></td>
  <td valign="top">
    <asp:UpdatePanel ID="groupsUpdatePanel" runat="server" UpdateMode="Conditional">
      <ContentTemplate>
        <asp:Label ID="lblHiddenGroups" runat="server" Text="Hidden groups:" /><br />
        <asp:ListBox ID="lbHiddenGroups" runat="server" Rows="10" /><br />
        <asp:Button ID="btnShow" runat="server" Text="Show" />
      </ContentTemplate>
    </asp:UpdatePanel>
  </td>
</tr></table>
</asp:Content>
