<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Store/Admin/Site.Master" Inherits="Store_Admin_Banners" %>
<%@ Register TagPrefix="uc" TagName="MessageBox" Src="~/Controls/MessageBox.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<uc:MessageBox ID="messageBox" runat="server" Visible="false" />
<asp:FormView ID="bannersFormView" runat="server" DataKeyNames="ID" AllowPaging="true">
  <ItemTemplate>
    <table>
      <tr><td>Image:</td><td><img src='<%# ResolveUrl(Convert.ToString(Eval("ImageUrl"))) %>' alt="" /></td></tr>
      <tr><td>Url:</td><td><%# Eval("ClientUrl") %></td></tr>
      <tr><td>Text:</td><td><%# Eval("AlternateText") %></td></tr>
      <tr><td>Impressions:</td><td><%# Eval("Impressions") %></td></tr>
      <tr><td>Clicks:</td><td><%# Eval("ClicksCount") %></td></tr>
      <tr><td>Company:</td><td><%# Eval("Company") %></td></tr>
      <tr><td>Contact person:</td><td><%# Eval("ContactPerson") %></td></tr>
      <tr><td>Telephone:</td><td><%# Eval("Telephone") %></td></tr>
      <tr><td>Address:</td><td><%# Eval("Address") %></td></tr>
      <tr><td>E-mail:</td><td><%# Eval("Email") %></td></tr>
      <tr><td>Published:</td><td><asp:Label ID="lblPublishDateValue" runat="server" Text='<%# Eval("PublishDate", "{0:dd.MM.yyyy HH:mm:ss}") %>' /></td></tr>
      <tr><td>Expires:</td><td><asp:Label ID="lblExpiredDateValue" runat="server" Text='<%# Eval("ExpiredDate", "{0:dd.MM.yyyy HH:mm:ss}") %>' /></td></tr>
      <tr><td>Position:</td><td><%# Eval("Position") %></td></tr>
      <tr><td>Kind:</td><td><asp:Label ID="lblKeywordValue" runat="server" /></td></tr>
    </table>
    <asp:LinkButton ID="btnEdit" runat="server" CommandName="Edit" Text="Edit" CausesValidation="false" />
    <asp:LinkButton ID="btnDelete" runat="server" CommandName="Delete" Text="Delete" CausesValidation="false" OnClientClick="return confirm('Delete the banner?');" />
    <asp:LinkButton ID="btnAdd" runat="server" CommandName="Add" Text="New banner" CausesValidation="false" />
  </ItemTemplate>
  <EditItemTemplate>
    <table>
      <tr><td>Image:</td><td><asp:FileUpload ID="tbImage" runat="server" /></td></tr>
      <tr><td>Url:</td><td><asp:TextBox ID="tbUrl" runat="server" Text='<%# Eval("ClientUrl") %>' /></td></tr>
      <tr><td>Text:</td><td><asp:TextBox ID="tbDescription" runat="server" Text='<%# Eval("AlternateText") %>' /></td></tr>
      <tr><td>Impressions:</td><td><asp:TextBox ID="tbImpressions" runat="server" Text='<%# Eval("Impressions") %>' /></td></tr>
      <tr><td>Company:</td><td><asp:TextBox ID="tbCompany" runat="server" Text='<%# Eval("Company") %>' /></td></tr>
      <tr><td>Contact person:</td><td><asp:TextBox ID="tbContactPerson" runat="server" Text='<%# Eval("ContactPerson") %>' /></td></tr>
      <tr><td>Telephone:</td><td><asp:TextBox ID="tbTelephone" runat="server" Text='<%# Eval("Telephone") %>' /></td></tr>
      <tr><td>Address:</td><td><asp:TextBox ID="tbAddress" runat="server" Text='<%# Eval("Address") %>' /></td></tr>
      <tr><td>E-mail:</td><td><asp:TextBox ID="tbEmail" runat="server" Text='<%# Eval("Email") %>' /></td></tr>
      <tr><td>Published:</td><td><asp:Label ID="lblPublishDateValue" runat="server" Text='<%# Eval("PublishDate", "{0:dd.MM.yyyy HH:mm:ss}") %>' /></td></tr>
      <tr><td>Expires (dd.mm.yyyy):</td><td><asp:TextBox ID="tbExpiredDate" runat="server" Text='<%# Eval("ExpiredDate", "{0:dd.MM.yyyy HH:mm:ss}") %>' /></td></tr>
      <tr><td>Position:</td><td><asp:TextBox ID="tbPosition" runat="server" Text='<%# Eval("Position") %>' /></td></tr>
      <tr><td>Kind:</td><td><asp:DropDownList ID="cmbKeyword" runat="server"><asp:ListItem Value="0" Text="Standart" /><asp:ListItem Value="1" Text="Large" /></asp:DropDownList></td></tr>
    </table>
    <asp:LinkButton ID="btnUpdate" runat="server" CommandName="Update" Text="Save" />
    <asp:LinkButton ID="btnCancel" runat="server" CommandName="Cancel" Text="Cancel" CausesValidation="false" />
  </EditItemTemplate>
  <InsertItemTemplate>
    <table>
      <tr><td>Image:</td><td><asp:FileUpload ID="tbImage" runat="server" /></td></tr>
      <tr><td>Url:</td><td><asp:TextBox ID="tbUrl" runat="server" /></td></tr>
      <tr><td>Text:</td><td><asp:TextBox ID="tbDescription" runat="server" /></td></tr>
      <tr><td>Impressions:</td><td><asp:TextBox ID="tbImpressions" runat="server" Text="1" /></td></tr>
      <tr><td>Company:</td><td><asp:TextBox ID="tbCompany" runat="server" /></td></tr>
      <tr><td>Contact person:</td><td><asp:TextBox ID="tbContactPerson" runat="server" /></td></tr>
      <tr><td>Telephone:</td><td><asp:TextBox ID="tbTelephone" runat="server" /></td></tr>
      <tr><td>Address:</td><td><asp:TextBox ID="tbAddress" runat="server" /></td></tr>
      <tr><td>E-mail:</td><td><asp:TextBox ID="tbEmail" runat="server" /></td></tr>
      <tr><td>Expires (dd.mm.yyyy):</td><td><asp:TextBox ID="tbExpiredDate" runat="server" /></td></tr>
      <tr><td>Position:</td><td><asp:TextBox ID="tbPosition" runat="server" Text="1" /></td></tr>
      <tr><td>Kind:</td><td><asp:DropDownList ID="cmbKeyword" runat="server"><asp:ListItem Value="0" Text="Standart" /><asp:ListItem Value="1" Text="Large" /></asp:DropDownList></td></tr>
    </table>
    <asp:LinkButton ID="btnInsert" runat="server" CommandName="Insert" Text="Save" />
    <asp:LinkButton ID="btnCancel" runat="server" CommandName="Cancel" Text="Cancel" CausesValidation="false" />
  </InsertItemTemplate>
</asp:FormView>
</asp:Content>
