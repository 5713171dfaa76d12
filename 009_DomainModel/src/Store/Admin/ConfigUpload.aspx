<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Store/Admin/Site.Master" Inherits="Store_Admin_ConfigUpload" %>
<%@ Register TagPrefix="uc" TagName="MessageBox" Src="~/Controls/MessageBox.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<uc:MessageBox ID="msgBox" runat="server" Visible="false" />
<p>A new configuration file (App.config) for the database:</p>
<asp:FileUpload ID="upl" runat="server" />
<asp:Button ID="btnUpload" runat="server" Text="Upload" />
<asp:Button ID="btnBack" runat="server" Text="Back" CausesValidation="false" />
</asp:Content>
