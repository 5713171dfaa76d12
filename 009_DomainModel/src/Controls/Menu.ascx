<%@ Control Language="C#" AutoEventWireup="false" Inherits="eCommerceControls.Controls_Menu" %>
<asp:TreeView ID="treeMenu" runat="server" ShowLines="true" />
<asp:Menu ID="dynamicMenu" runat="server" Orientation="Vertical" />
