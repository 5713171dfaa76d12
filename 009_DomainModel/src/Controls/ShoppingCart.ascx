<%@ Control Language="C#" AutoEventWireup="false" Inherits="Controls_ShoppingCart" %>
<%@ Register TagPrefix="uc" TagName="Button" Src="~/Controls/Button.ascx" %>
<%-- The quantity is column 4: its edit box is what RowUpdating reads. --%>
<asp:GridView ID="gvCartItems" runat="server" AutoGenerateColumns="false" DataKeyNames="ProductID" CssClass="grid" GridLines="None" EmptyDataText="The cart is empty.">
  <Columns>
    <asp:CommandField ShowEditButton="true" EditText="Change" UpdateText="OK" CancelText="Cancel" />
    <asp:BoundField DataField="ProductName" HeaderText="Good" ReadOnly="true" />
    <asp:BoundField DataField="ProductPrice" HeaderText="Price" ReadOnly="true" DataFormatString="{0:0.00}" />
    <asp:BoundField DataField="ProductMeasure" HeaderText="Measure" ReadOnly="true" />
    <asp:BoundField DataField="ProductQtty" HeaderText="Quantity" />
    <asp:CommandField ShowDeleteButton="true" DeleteText="Remove" />
  </Columns>
</asp:GridView>
<div class="cartTotal">Total: <%# string.Format("{0:0.00} {1}", ShoppingCart.ComputeTotalValue(), Currency) %></div>
<uc:Button ID="btnBuy" runat="server" Text="Order" PostBackUrl="~/Store/order.aspx" CausesValidation="false" Visible='<%# ShowBuyButton %>' />
