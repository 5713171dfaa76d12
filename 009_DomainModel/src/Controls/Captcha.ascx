<%@ Control Language="C#" AutoEventWireup="false" Inherits="Controls_Captcha" %>
<div class="captcha">
  <img src="<%= ResolveUrl("~/CaptchaImage.ashx") %>?key=<%= SessionKeyCaptchaCode %>" alt="code" />
  <asp:ImageButton ID="btnRefresh" runat="server" AlternateText="New code" CausesValidation="false" ImageUrl="~/App_Themes/eCommerceTheme/refresh.png" />
  <br />
  Code from the image: <asp:TextBox ID="tbCode" runat="server" MaxLength="5" Columns="6" />
  <asp:RequiredFieldValidator ID="reqtbNoBotText" runat="server" ControlToValidate="tbCode" ErrorMessage="Type the code from the image." Display="Dynamic" />
  <asp:Label ID="lblAlert" runat="server" CssClass="alert" />
</div>
