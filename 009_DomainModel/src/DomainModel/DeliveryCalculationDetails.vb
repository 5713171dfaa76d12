' Holds the result of a delivery calculation as three plain values: the computed weight, the price
' as a Decimal and a currency string. Nothing here computes them, and a new instance reports zero
' weight, zero price and an empty currency.
Namespace DomainModel
Public Class DeliveryCalculationDetails

    Private _calculatedWeight As Double = 0
    Private _calculatedPrice As Decimal = 0
    Private _currency As String = String.Empty

    Public Property CalculatedWeight() As Double
        Get
            Return _calculatedWeight
        End Get
        Set(ByVal value As Double)
            _calculatedWeight = value
        End Set
    End Property

    Public Property CalculatedPrice() As Decimal
        Get
            Return _calculatedPrice
        End Get
        Set(ByVal value As Decimal)
            _calculatedPrice = value
        End Set
    End Property

    Public Property Currency() As String
        Get
            Return _currency
        End Get
        Set(ByVal value As String)
            _currency = value
        End Set
    End Property

End Class
End Namespace
