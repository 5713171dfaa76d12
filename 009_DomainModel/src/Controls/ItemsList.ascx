<%@ Control Language="C#" AutoEventWireup="false" Inherits="Controls_ItemsList" %>
<%-- Columns by position, as the store's Columns setting (config.aspx) shows or hides them:
     0 image, 1 code, 2 name, 3 measure, 4 price, 5 availability, 6 description, 7 add to cart. --%>
<asp:GridView ID="gvItems" runat="server" AutoGenerateColumns="false" AllowPaging="true" AllowSorting="true" CssClass="grid" GridLines="None">
  <Columns>
    <asp:TemplateField>
      <ItemTemplate><a id="lnkImage" runat="server" rel="prettyPhoto"><img id="imgThumbPreview" runat="server" alt="" class="thumbnailImage" /></a></ItemTemplate>
    </asp:TemplateField>
    <asp:BoundField DataField="Code" HeaderText="Code" SortExpression="Code" />
    <asp:TemplateField HeaderText="Name" SortExpression="Name">
      <ItemTemplate><a href='<%# ResolveUrl("~/Store/GoodProfile.aspx?ID=" + Eval("ID")) %>'><%# HttpUtility.HtmlEncode(Convert.ToString(Eval("Name"))) %></a></ItemTemplate>
    </asp:TemplateField>
    <asp:BoundField DataField="Measure1" HeaderText="Measure" />
    <asp:TemplateField HeaderText="Price" SortExpression="Price">
      <ItemTemplate><%# string.Format("{0:0.00} {1}", Eval(PriceGroupColumn), Currency) %></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="Availability">
      <ItemTemplate><img id="imgQttyIcon" runat="server" alt="" /> <asp:Label ID="lblQttyIconDescription" runat="server" /></ItemTemplate>
    </asp:TemplateField>
    <asp:BoundField DataField="Description" HeaderText="Description" />
    <asp:TemplateField>
      <ItemTemplate>
        <asp:TextBox ID="tbQtty" runat="server" Text="1" Columns="3" />
        <asp:ImageButton ID="btnAddToCart" runat="server" OnClick="AddToCart" CommandArgument='<%# Eval("ID") %>' ImageUrl='<%# AddToCartButtonPic %>' AlternateText="Add to cart" CausesValidation="false" />
      </ItemTemplate>
    </asp:TemplateField>
  </Columns>
</asp:GridView>
<asp:DataList ID="gvGoodsList" runat="server" RepeatColumns='<%# RepeatColumns %>' RepeatDirection="Horizontal">
  <ItemTemplate>
    <div class="good">
      <img id="imgThumbPreview" runat="server" alt="" class="thumbnailImage" /><br />
      <a href='<%# ResolveUrl("~/Store/GoodProfile.aspx?ID=" + Eval("ID")) %>'><%# HttpUtility.HtmlEncode(Convert.ToString(Eval("Name"))) %></a><br />
      <%# string.Format("{0:0.00} {1}", Eval(PriceGroupColumn), Currency) %><br />
      <img id="imgQttyIcon" runat="server" alt="" /> <asp:Label ID="lblQttyIconDescription" runat="server" /><br />
      <asp:TextBox ID="tbQtty" runat="server" Text="1" Columns="3" />
      <asp:ImageButton ID="btnAddToCart" runat="server" OnClick="AddToCart" CommandArgument='<%# Eval("ID") %>' ImageUrl='<%# AddToCartButtonPic %>' AlternateText="Add to cart" CausesValidation="false" />
    </div>
  </ItemTemplate>
</asp:DataList>
