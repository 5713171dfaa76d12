<%@ Page Language="C#" AutoEventWireup="false" Inherits="Store_Admin_Logout" %>
