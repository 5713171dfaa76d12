<%@ Page Language="C#" AutoEventWireup="false" Inherits="Store_ePay" %>
