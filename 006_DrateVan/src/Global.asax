<%@ Application Codebehind="Global.asax.cs" Inherits="DrateVan.MvcApplication" Language="C#" %>
