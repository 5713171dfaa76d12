Imports System.Data
Imports Telbebex.Data

Namespace DomainModel
Public Class ECommerceOrdersList

    Public ReadOnly Property DefaultView() As DataView
        Get
            Return _ds.Tables(0).DefaultView
        End Get
    End Property

    Private _ds As DataSet

    ''' <summary>
    ''' The filter text is placed verbatim inside WHERE ({0}). The default " 1=1 " keeps every
    ''' order.
    ''' </summary>
    Public Sub New(ByRef usrData As UserData, Optional ByVal filter As String = " 1=1 ")
        Dim sqlStr As String
        ' VAT is added only when the user is VAT-registered and prices exclude VAT. For example,
        ' Qtty 2 at Price 10 with VATValue 20 gives 20 + 4 = 24. Otherwise FinalPrice is plain
        ' Qtty * Price.
        If (usrData.userConfiguration.VATRegistration) And (Not usrData.userConfiguration.VATPrice) Then
            sqlStr = "SELECT Qtty * Price + (Qtty * Price * (VATGroups.VATValue / 100)) as FinalPrice, OrderCode, Names, g.Name, OrderRealTime,  Comment, Qtty, Measure, Price, CustomerID, so.ID as ID " & _
                    " FROM StoreOrders as so, StoreCustomers as sv, Goods as g , VATGroups" & _
                    " WHERE so.GoodID = g.ID" & _
                    " AND so.CustomerID = sv.ID" & _
                    " AND ({0})" & _
                    " AND g.TaxGroup = VATGroups.ID" & _
                    " ORDER BY OrderRealTime DESC"
        Else
            sqlStr = "SELECT Qtty * Price as FinalPrice, OrderCode, Names, g.Name, OrderRealTime,  Comment, Qtty, Measure, Price, CustomerID, so.ID as ID " & _
                    " FROM StoreOrders as so, StoreCustomers as sv, Goods as g " & _
                    " WHERE so.GoodID = g.ID" & _
                    " AND so.CustomerID = sv.ID" & _
                    " AND ({0})" & _
                    " ORDER BY OrderRealTime DESC"
        End If
        ' String.Format treats braces as placeholders, so a filter containing { or } makes the
        ' format call throw.
        _ds = usrData.userDatabase.ExecuteDataset(String.Format(sqlStr, filter))
    End Sub
End Class
End Namespace
