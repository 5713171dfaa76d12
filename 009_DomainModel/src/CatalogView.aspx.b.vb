' Sets up the catalog page's product view at page init. The session-caching switch comes from the
' CacheGoodsInSession app setting, and prices use the customer's price group when its ID is
' positive, otherwise the configuration's group.
Imports Telbebex.Common.CommonModule
Imports DomainModel
Imports System.Configuration

Partial Public Class PageProductsNomenclature
    Inherits PageBase

#Region "Protected variables"
    Protected m_currency As String
    Protected m_dvGoods As ProductsDataView
#End Region

    Public Sub New()
    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        Dim objCustomer As New ECommerceCustomer(True, m_usrData.userDatabase)

        m_currency = m_configuration.Currency

        ' The switch is set through the type name, so it is shared by all views, and every page
        ' init sets it again for the whole application.
        ProductsDataView.CacheItemsListInSession = CBool(ConfigurationManager.AppSettings("CacheGoodsInSession"))

        m_dvGoods = New ProductsDataView(m_usrData.userDatabase, m_configuration.ObjectID)
        If objCustomer.CustomerID > 0 Then
            m_dvGoods.PriceGroup = objCustomer.PriceGroup
        Else
            m_dvGoods.PriceGroup = m_configuration.PriceGroup
        End If
    End Sub
End Class
