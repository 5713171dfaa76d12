<%@ Page Language="C#" AutoEventWireup="false" Inherits="GetRequestUrl" %><form id="form1" runat="server" visible="false"></form>
