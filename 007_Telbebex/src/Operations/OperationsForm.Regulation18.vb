Imports Telbebex.Common.CommonModule

Namespace Operations
Partial Public Class OperationsForm

    ''' <summary>
    ''' Whether the document is a sale that Regulation 18 (the sales management software, SUPTO) covers: a sale, a
    ''' refund, an advance payment or a consignation sale, each closed by a fiscal receipt. The callers pass False for
    ''' forRegulationOnly; with True the answer also needs the configuration's Regulation 18 setting.
    ''' </summary>
    Public Function IsSUPTOOperation(ByVal forRegulationOnly As Boolean) As Boolean
        If forRegulationOnly AndAlso Not m_operation.Config.isRegulation18 Then Return False
        Select Case m_operation.OperType
            Case TOperType.Sale, TOperType.Refund, TOperType.AdvancedSale, TOperType.AdvancedRefund, TOperType.TradeShop,
                 TOperType.AdvancePayment, TOperType.ConsignationAccounting
                Return True
            Case Else
                Return False
        End Select
    End Function

End Class
End Namespace
