<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Store/Store.master" Inherits="Store_ViewPage" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<div id="pageContent" runat="server"></div>
</asp:Content>
