<%@ Control Language="C#" AutoEventWireup="false" Inherits="Controls_Recaptcha" %>
