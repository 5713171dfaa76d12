<%@ Control Language="C#" AutoEventWireup="false" Inherits="Controls_MessageBox" %>
<table id="ControlWindowBorder" runat="server" class="messageBoxBorder">
  <tr><td>
    <table id="ControlWindow" runat="server" class="messageBox">
      <tr>
        <td id="iconCell" runat="server"><img id="icon" runat="server" src="~/App_Themes/eCommerceTheme/warning.png" alt="" /></td>
        <td><asp:Label ID="lblAlert" runat="server" /></td>
      </tr>
    </table>
  </td></tr>
</table>
