<%@ Control Language="C#" AutoEventWireup="false" Inherits="Controls_Banner" %>
<asp:Repeater ID="StandartBannerPanel" runat="server" Visible="false">
  <ItemTemplate>
    <div class="banner">
      <asp:AdRotator ID="StandartBannerRotator" runat="server" Target="_blank" />
    </div>
  </ItemTemplate>
</asp:Repeater>
<asp:Panel ID="LargeBannerPanel" runat="server" Visible="false" CssClass="largeBanner">
  <asp:AdRotator ID="LargeBannerRotator" runat="server" Target="_blank" />
</asp:Panel>
