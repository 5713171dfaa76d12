<%@ Control Language="C#" AutoEventWireup="false" Inherits="Controls_Banner" %>
<%@ Register TagPrefix="pm" Namespace="PageModel" Assembly="App" %>
<asp:Repeater ID="StandartBannerPanel" runat="server" Visible="false">
  <ItemTemplate>
    <div class="banner">
      <pm:BannerRotator ID="StandartBannerRotator" runat="server" Target="_blank" />
    </div>
  </ItemTemplate>
</asp:Repeater>
<asp:Panel ID="LargeBannerPanel" runat="server" Visible="false" CssClass="largeBanner">
  <pm:BannerRotator ID="LargeBannerRotator" runat="server" Target="_blank" />
</asp:Panel>
