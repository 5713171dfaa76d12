<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Store/Store.master" Inherits="Store" %>
<%@ Register TagPrefix="uc" TagName="MessageBox" Src="~/Controls/MessageBox.ascx" %>
<%@ Register TagPrefix="uc" TagName="ItemsList" Src="~/Controls/ItemsList.ascx" %>
<%@ Register TagPrefix="uc" TagName="ShoppingCart" Src="~/Controls/ShoppingCart.ascx" %>
<%@ Register TagPrefix="uc" TagName="Banner" Src="~/Controls/Banner.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<asp:ScriptManagerProxy ID="ScriptManagerProxy1" runat="server" />
<uc:Banner ID="BigBanner" runat="server" Mode="Large" />
<div class="storeLeft">
  <asp:UpdatePanel ID="UpdatePanelMenuGroups" runat="server">
    <ContentTemplate><asp:Literal ID="panelVerticalMenu" runat="server" /></ContentTemplate>
  </asp:UpdatePanel>
  <uc:Banner ID="StandartBanner" runat="server" Mode="Standart" />
</div>
<div class="storeRight">
  <asp:UpdatePanel ID="filterUpdatePanel" runat="server">
    <ContentTemplate>
      <asp:Panel ID="PanelSearch" runat="server" DefaultButton="btnSearch">
        <asp:TextBox ID="tbSearchGood" runat="server" ValidationGroup="search" />
        <ajaxToolkit:TextBoxWatermarkExtender ID="tbSearchGoodEx" runat="server" TargetControlID="tbSearchGood" WatermarkText="Name or code" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="tbSearchGood" ValidationGroup="search" ErrorMessage="*" Display="Dynamic" />
        <asp:ImageButton ID="btnSearch" runat="server" ValidationGroup="search" AlternateText="Search" ImageUrl="~/App_Themes/eCommerceTheme/search.png" />
      </asp:Panel>
      <uc:MessageBox ID="myMsgDlg" runat="server" Visible="false" />
      <asp:Panel ID="PanelLogin" runat="server" DefaultButton="btnLogin">
        <table id="loginPanel" runat="server">
          <tr><td>
            <asp:TextBox ID="tbUsername" runat="server" ValidationGroup="login" />
            <ajaxToolkit:TextBoxWatermarkExtender ID="tbUsernameEx" runat="server" TargetControlID="tbUsername" WatermarkText="Username" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="tbUsername" ValidationGroup="login" ErrorMessage="*" Display="Dynamic" />
          </td></tr>
          <tr><td>
            <asp:TextBox ID="tbPassword" runat="server" TextMode="Password" ValidationGroup="login" />
            <ajaxToolkit:TextBoxWatermarkExtender ID="tbPasswordEx" runat="server" TargetControlID="tbPassword" WatermarkText="Password" />
            <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="tbPassword" ValidationGroup="login" ErrorMessage="*" Display="Dynamic" />
          </td></tr>
          <tr><td>
            <asp:LinkButton ID="btnLogin" runat="server" Text="Log in" ValidationGroup="login" />
            <asp:LinkButton ID="btnRegister" runat="server" Text="Register" CausesValidation="false" PostBackUrl="~/Store/Register.aspx" />
            <asp:LinkButton ID="btnForgottenPassword" runat="server" Text="Forgotten password" CausesValidation="false" />
          </td></tr>
        </table>
        <table id="loggedInPanel" runat="server">
          <tr><td>
            <asp:Label ID="lblLoginUserName" runat="server" Text="Customer:" />
            <asp:Label ID="lblLoginName" runat="server" />
          </td></tr>
          <tr><td>
            <asp:LinkButton ID="btnProfile" runat="server" Text="Profile" CausesValidation="false" PostBackUrl="~/Store/Register.aspx" />
            <asp:LinkButton ID="btnLogout" runat="server" Text="Log out" CausesValidation="false" />
          </td></tr>
        </table>
      </asp:Panel>
      <asp:Panel ID="PanelForgottenPassword" runat="server" DefaultButton="btnSend">
        <table id="tabForgottenPassword" runat="server" visible="false">
          <tr><td><uc:MessageBox ID="myMsgDlgForgottenPassword" runat="server" Visible="false" /></td></tr>
          <tr><td>
            <asp:TextBox ID="tbEmail" runat="server" ValidationGroup="password" />
            <ajaxToolkit:TextBoxWatermarkExtender ID="TextBoxWatermarkExtender1" runat="server" TargetControlID="tbEmail" WatermarkText="E-mail" />
          </td></tr>
          <tr><td>
            <asp:LinkButton ID="btnSend" runat="server" Text="Send" ValidationGroup="password" />
            <asp:LinkButton ID="btnForgottenPasswordCancel" runat="server" Text="Cancel" CausesValidation="false" />
          </td></tr>
        </table>
      </asp:Panel>
    </ContentTemplate>
  </asp:UpdatePanel>
  <asp:UpdatePanel ID="UpdatePanelShoppingCart" runat="server" UpdateMode="Conditional">
    <ContentTemplate><uc:ShoppingCart ID="ShoppingCartCtrl" runat="server" /></ContentTemplate>
  </asp:UpdatePanel>
</div>
<div class="storeMain">
  <asp:UpdatePanel ID="UpdatePanelGoods" runat="server" UpdateMode="Conditional">
    <ContentTemplate>
      <h2 id="lblCategory" runat="server"></h2>
      <uc:MessageBox ID="messageBox" runat="server" Visible="false" />
      <asp:Literal ID="PanelChildGoodGroups" runat="server" Visible="false" />
      <uc:ItemsList ID="ctrlItemsList" runat="server" />
    </ContentTemplate>
  </asp:UpdatePanel>
</div>
</asp:Content>
