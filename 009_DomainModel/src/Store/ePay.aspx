<%@ Page Language="C#" AutoEventWireup="false" Inherits="Store_ePay" %>
<head runat="server" />
