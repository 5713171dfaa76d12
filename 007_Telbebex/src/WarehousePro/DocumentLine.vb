' Holds one document line's row number, quantity and price as plain read-write values whose
' setters store whatever they are given, negatives included.
Namespace WarehousePro
Public Class DocumentLine

    Private _rowID As Integer
    Private _qtty As Decimal
    Private _price As Decimal

    ''' <summary>
    ''' Sets nothing, so RowID, Quantity and Price all start at zero until assigned.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Property RowID As Integer
        Get
            Return _rowID
        End Get
        Set(ByVal value As Integer)
            _rowID = value
        End Set
    End Property

    Public Property Quantity As Decimal
        Get
            Return _qtty
        End Get
        Set(ByVal value As Decimal)
            _qtty = value
        End Set
    End Property

    Public Property Price As Decimal
        Get
            Return _price
        End Get
        Set(ByVal value As Decimal)
            _price = value
        End Set
    End Property

End Class
End Namespace
