<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Store/Store.master" Inherits="Store_order" %>
<%@ Register TagPrefix="uc" TagName="MessageBox" Src="~/Controls/MessageBox.ascx" %>
<%@ Register TagPrefix="uc" TagName="Button" Src="~/Controls/Button.ascx" %>
<%@ Register TagPrefix="uc" TagName="Captcha" Src="~/Controls/Captcha.ascx" %>
<%@ Register TagPrefix="uc" TagName="ShoppingCart" Src="~/Controls/ShoppingCart.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<asp:Image ID="imgHeader" runat="server" AlternateText="" />
<h2>Order</h2>
<uc:MessageBox ID="myMsgDlg" runat="server" />
<asp:Image ID="imgOrderTop" runat="server" AlternateText="" />
<uc:ShoppingCart ID="ShoppingCartCtrl" runat="server" />
<p>
  <asp:Label ID="lblDeliveryNote" runat="server" /><br />
  <asp:HyperLink ID="lnkDeliveryCalculator" runat="server" NavigateUrl="~/Store/DeliveryCalculator.aspx" Text="Delivery price" /><br />
  <asp:Label ID="lblDeliveryPrice" runat="server" /><br />
  <asp:Label ID="lblTotalPrice" runat="server" />
</p>
<asp:Image ID="imgOrderBottom" runat="server" AlternateText="" />
<table id="tabForm" runat="server">
  <tr><td><asp:Label ID="lblNamesTitle" runat="server" Text="Names:" /></td><td><asp:Label ID="lblNames" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblAddressTitle" runat="server" Text="Address:" /></td><td><asp:Label ID="lblAddress" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblPostcodeTitle" runat="server" Text="Post code:" /></td><td><asp:Label ID="lblPostcode" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblPhoneTitle" runat="server" Text="Telephone:" /></td><td><asp:Label ID="lblPhone" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblEmailTitle" runat="server" Text="E-mail:" /></td><td><asp:Label ID="lblEmail" runat="server" /></td></tr>
  <tr id="trVatNumber" runat="server"><td><asp:Label ID="lblVatNumberTitle" runat="server" Text="VAT number:" /></td><td><asp:Label ID="lblVatNumber" runat="server" /></td></tr>
  <tr id="trBulstat" runat="server"><td><asp:Label ID="lblBulstatTitle" runat="server" Text="Company ID:" /></td><td><asp:Label ID="lblBulstat" runat="server" /></td></tr>
  <tr id="trMOL" runat="server"><td><asp:Label ID="lblMOLTitle" runat="server" Text="Manager:" /></td><td><asp:Label ID="lblMOL" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblDeliveryAddress" runat="server" Text="Delivery address:" /></td><td><asp:TextBox ID="tbDeliveryAddress" runat="server" /></td></tr>
  <tr><td><asp:Label ID="lblComment" runat="server" Text="Comment:" /></td><td><asp:TextBox ID="tbComment" runat="server" TextMode="MultiLine" /></td></tr>
  <tr><td colspan="2">
    <uc:Captcha ID="ctrlCaptcha" runat="server" Visible="false" />
    <uc:MessageBox ID="ctrlCaptchaMessageBox" runat="server" Visible="false" />
  </td></tr>
</table>
<ajaxToolkit:NoBot ID="OrderNoBot" runat="server" />
<table runat="server">
  <tr id="trOrderStep" runat="server"><td>
    <uc:Button ID="btnOrder" runat="server" Text="Place the order" />
    <uc:Button ID="btnCancel" runat="server" Text="Cancel" CausesValidation="false" />
  </td></tr>
  <tr id="trPaymentStepFinalized" runat="server" visible="false"><td>
    <uc:Button ID="btnePay" runat="server" Text="Pay with ePay" CausesValidation="false" Visible="false" />
    <uc:Button ID="btnPaymentTypes" runat="server" Text="Ways of payment" CausesValidation="false" />
    <uc:Button ID="btnHomePage" runat="server" Text="Back to the store" CausesValidation="false" />
  </td></tr>
</table>
<asp:Image ID="imgFooter" runat="server" AlternateText="" />
</asp:Content>
