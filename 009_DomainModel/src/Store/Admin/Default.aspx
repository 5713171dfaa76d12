<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Store/Admin/Site.Master" Inherits="Store_Admin_Galleries" %>
<%@ Register TagPrefix="uc" TagName="MessageBox" Src="~/Controls/MessageBox.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<h2>Galleries</h2>
<p><asp:Label ID="lblSearch" runat="server" /> <asp:TextBox ID="tbSearch" runat="server" /> <asp:Button ID="btnSearch" runat="server" Text="Search" CausesValidation="false" /></p>
<asp:GridView ID="gvGoods" runat="server" AutoGenerateColumns="false" DataKeyNames="ID" AllowPaging="true" PageSize="20" CssClass="grid" GridLines="None" />
<uc:MessageBox ID="messageBox" runat="server" Visible="false" />
<table>
  <tr id="uploadRow" runat="server" visible="false"><td>
    <asp:Label ID="lblRestrictions" runat="server" /><br />
    <asp:FileUpload ID="imageUpload" runat="server" />
    <asp:RegularExpressionValidator ID="ValidateImageType" runat="server" ControlToValidate="imageUpload" ValidationExpression="(?i)^.*\.(jpg|jpeg|gif|png|bmp)$" ErrorMessage="jpg, gif, png or bmp" Display="Dynamic" />
    <asp:Button ID="btnUploadImage" runat="server" Text="Upload" />
    <asp:Button ID="btnReorder" runat="server" Text="Save order" Visible="false" CausesValidation="false" />
  </td></tr>
</table>
<asp:DataList ID="dlPreview" runat="server" RepeatColumns="5" RepeatDirection="Horizontal" Visible="false">
  <ItemTemplate>
    <a href='<%# Eval("ImageFilePath") %>' target="_blank"><img src='<%# Eval("ImageFilePath") %>' width='<%# Eval("ImageWidth") %>' height='<%# Eval("ImageHeight") %>' alt="" /></a><br />
    <asp:DropDownList ID="cmbPosition" runat="server" OnDataBinding="GetAllPositions" />
    <asp:HiddenField ID="hidImageFilePath" runat="server" Value='<%# Eval("ImageFilePath") %>' />
    <asp:LinkButton ID="btnDelete" runat="server" CommandName="Delete" CommandArgument='<%# Eval("ImageFilePath") %>' Text="Delete" CausesValidation="false" />
  </ItemTemplate>
</asp:DataList>
</asp:Content>
