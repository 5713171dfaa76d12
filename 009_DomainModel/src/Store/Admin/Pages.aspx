<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Store/Admin/Site.Master" Inherits="Store_Admin_Pages" ValidateRequest="false" %>
<%@ Register TagPrefix="uc" TagName="MessageBox" Src="~/Controls/MessageBox.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<uc:MessageBox ID="messageBox" runat="server" Visible="false" />
<table><tr><td valign="top">
  <h3><asp:Label ID="lblEditContent" runat="server" /></h3>
  <asp:Menu ID="menuStaticPages" runat="server" Orientation="Horizontal" />
  <div id="editArea" runat="server">
    <wse:HtmlEditor ID="StaticPagesEditor" runat="server" />
    <br />
    <asp:Button ID="btnSubmit" runat="server" CausesValidation="false" />
    <asp:Button ID="btnClear" runat="server" CausesValidation="false" />
  </div>
  <fieldset id="fSetUpload" runat="server">
    <asp:Label ID="lblUpload" runat="server" />
    <asp:FileUpload ID="flupd" runat="server" />
    <asp:RegularExpressionValidator ID="ValidateImageType" runat="server" ControlToValidate="flupd" ValidationExpression="(?i)^.*\.(jpg|jpeg|gif|png|bmp)$" ErrorMessage="jpg, gif, png or bmp" ValidationGroup="upload" Display="Dynamic" />
    <asp:Button ID="btnUpload" runat="server" ValidationGroup="upload" />
    <asp:Label ID="lblAlert" runat="server" Visible="false" CssClass="alert" /><br />
    <asp:Label ID="lblGallery" runat="server" Text="Images:" />
    <asp:TreeView ID="treeImages" runat="server" />
    <asp:Button ID="btnDelImages" runat="server" Text="Delete the checked images" CausesValidation="false" />
  </fieldset>
</td><td valign="top">
  <h3><asp:Label ID="lblEditItem" runat="server" /></h3>
  <asp:TreeView ID="TreeView1" runat="server" />
  <p><asp:Label ID="lblItemCreate" runat="server" />
    <asp:TextBox ID="tbMenuItemCreate" runat="server" ValidationGroup="create" />
    <asp:RequiredFieldValidator ID="reqItemCreate" runat="server" ControlToValidate="tbMenuItemCreate" ErrorMessage="*" ValidationGroup="create" Display="Dynamic" />
    <asp:Label ID="lblPositionCreate" runat="server" />
    <asp:TextBox ID="tbMenuItemCreatePosition" runat="server" Columns="3" ValidationGroup="create" />
    <ajaxToolkit:FilteredTextBoxExtender ID="filtCreatePosition" runat="server" TargetControlID="tbMenuItemCreatePosition" FilterType="Numbers" />
    <asp:RequiredFieldValidator ID="reqItemPosition" runat="server" ControlToValidate="tbMenuItemCreatePosition" ErrorMessage="*" ValidationGroup="create" Display="Dynamic" />
    <asp:Button ID="btnMenuItemCreate" runat="server" ValidationGroup="create" /></p>
  <h3><asp:Label ID="lblEditItem2" runat="server" /></h3>
  <p><asp:Label ID="lblItemEdit" runat="server" />
    <asp:TextBox ID="tbMenuItemEdit" runat="server" ValidationGroup="edit" />
    <asp:RequiredFieldValidator ID="reqItemEdit" runat="server" ControlToValidate="tbMenuItemEdit" ErrorMessage="*" ValidationGroup="edit" Display="Dynamic" />
    <asp:Label ID="lblPositionEdit" runat="server" />
    <asp:TextBox ID="tbMenuItemEditPosition" runat="server" Columns="3" ValidationGroup="edit" />
    <ajaxToolkit:FilteredTextBoxExtender ID="filtEditPosition" runat="server" TargetControlID="tbMenuItemEditPosition" FilterType="Numbers" />
    <asp:RequiredFieldValidator ID="reqItemEditPosition" runat="server" ControlToValidate="tbMenuItemEditPosition" ErrorMessage="*" ValidationGroup="edit" Display="Dynamic" />
    <asp:Button ID="btnMenuItemEdit" runat="server" ValidationGroup="edit" />
    <asp:Button ID="btnMenuItemDelete" runat="server" CausesValidation="false" />
    <ajaxToolkit:ConfirmButtonExtender ID="cfmDelete" runat="server" TargetControlID="btnMenuItemDelete" /></p>
</td></tr></table>
</asp:Content>
