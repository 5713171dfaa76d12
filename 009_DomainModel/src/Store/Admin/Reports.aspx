<%@ Page Language="C#" AutoEventWireup="false" MasterPageFile="~/Store/Admin/Site.Master" Inherits="Store_Admin_Reports" %>
<%@ Register TagPrefix="uc" TagName="MessageBox" Src="~/Controls/MessageBox.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<asp:UpdatePanel ID="UpdatePanelOrders" runat="server" UpdateMode="Conditional">
  <ContentTemplate>
    <h3><asp:Label ID="lblOrdersCaption" runat="server" Text="Orders" /></h3>
    <asp:Panel ID="PanelSearchOrder" runat="server" DefaultButton="btnSearchOrder">
      <asp:Label ID="lblSearchOrder" runat="server" />
      <asp:TextBox ID="tbSearchOrder" runat="server" />
      <asp:Button ID="btnSearchOrder" runat="server" Text="Search" />
      <asp:Button ID="btnAllOrders" runat="server" Text="All" />
    </asp:Panel>
    <asp:GridView ID="gvOrders" runat="server" AutoGenerateColumns="false" DataKeyNames="ID,CustomerID" AllowSorting="true"
                  AllowPaging="true" PageSize="20" ShowFooter="true" CssClass="grid" EmptyDataText="No orders.">
      <Columns>
        <asp:CommandField ShowSelectButton="true" ShowEditButton="true" ShowDeleteButton="true" />
        <asp:BoundField DataField="OrderCode" HeaderText="Order" SortExpression="OrderCode" />
        <asp:BoundField DataField="OrderRealTime" HeaderText="Time" SortExpression="OrderRealTime" DataFormatString="{0:dd.MM.yyyy HH:mm}" />
        <asp:BoundField DataField="Names" HeaderText="Customer" SortExpression="Names" />
        <asp:BoundField DataField="Name" HeaderText="Good" SortExpression="Name" />
        <asp:BoundField DataField="Comment" HeaderText="Comment" />
        <asp:BoundField DataField="Qtty" HeaderText="Quantity" SortExpression="Qtty" />
        <asp:BoundField DataField="Measure" HeaderText="Measure" />
        <asp:BoundField DataField="Price" HeaderText="Price" SortExpression="Price" DataFormatString="{0:0.00}" />
        <asp:BoundField DataField="FinalPrice" HeaderText="Amount" SortExpression="FinalPrice" DataFormatString="{0:0.00}" />
      </Columns>
    </asp:GridView>
    <asp:Panel ID="InvoiceDetails" runat="server" Visible="false">
      <table>
        <tr><td><asp:Label ID="lblInvCompany" runat="server" /></td><td><asp:Label ID="lblCompany" runat="server" /></td></tr>
        <tr><td><asp:Label ID="lblInvVatNumber" runat="server" /></td><td><asp:Label ID="lblVatNumber" runat="server" /></td></tr>
        <tr><td><asp:Label ID="lblInvBulstat" runat="server" /></td><td><asp:Label ID="lblBulstat" runat="server" /></td></tr>
        <tr><td><asp:Label ID="lblInvMOL" runat="server" /></td><td><asp:Label ID="lblMOL" runat="server" /></td></tr>
        <tr><td><asp:Label ID="lblInvAddress" runat="server" /></td><td><asp:Label ID="lblAddress" runat="server" /></td></tr>
        <tr><td><asp:Label ID="lblInvDeliveryAddress" runat="server" /></td><td><asp:Label ID="lblDeliveryAddress" runat="server" /></td></tr>
      </table>
    </asp:Panel>
  </ContentTemplate>
</asp:UpdatePanel>
<asp:UpdatePanel ID="UpdatePanelCustomers" runat="server" UpdateMode="Conditional">
  <ContentTemplate>
    <h3><asp:Label ID="lblCustomersCaption" runat="server" Text="Customers" /></h3>
    <uc:MessageBox ID="messageBox" runat="server" Visible="false" />
    <asp:Panel ID="PanelSearchCustomer" runat="server" DefaultButton="btnSearchCustomer">
      <asp:Label ID="lblSearchCustomer" runat="server" Text="Customer:" />
      <asp:TextBox ID="tbSearchCustomer" runat="server" />
      <asp:Button ID="btnSearchCustomer" runat="server" Text="Search" />
      <asp:Button ID="btnAllCustomers" runat="server" Text="All" />
    </asp:Panel>
    <asp:GridView ID="gvCustomers" runat="server" AutoGenerateColumns="false" DataKeyNames="ID" AllowPaging="true" PageSize="20"
                  CssClass="grid" EmptyDataText="No customers.">
      <Columns>
        <asp:CommandField ShowDeleteButton="true" DeleteText="Delete" />
        <asp:CommandField ShowSelectButton="true" SelectText="Orders" />
        <asp:BoundField DataField="Names" HeaderText="Names" />
        <asp:BoundField DataField="Address" HeaderText="Address" />
        <asp:BoundField DataField="Phone" HeaderText="Telephone" />
        <asp:BoundField DataField="Email" HeaderText="E-mail" />
        <asp:BoundField DataField="Username" HeaderText="Username" />
        <asp:TemplateField HeaderText="Partner">
          <ItemTemplate>
            <asp:DropDownList ID="cmbPartners" runat="server" OnDataBinding="LoadPartners" />
            <asp:LinkButton ID="btnSavePartner" runat="server" Text="Save" CommandArgument='<%# Eval("ID") %>' OnClick="SavePartnerSettings" />
          </ItemTemplate>
        </asp:TemplateField>
      </Columns>
    </asp:GridView>
  </ContentTemplate>
</asp:UpdatePanel>
</asp:Content>
