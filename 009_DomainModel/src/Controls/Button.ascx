<%@ Control Language="C#" AutoEventWireup="false" Inherits="Controls_Button" %>
<asp:LinkButton ID="mainButton" runat="server" CssClass="button"><span id="mainButtonText" runat="server"></span></asp:LinkButton>
