' Wraps a TGood so that every property reads and writes straight through to the wrapped value, and
' the wrapper holds no other state. ShoppingCart keeps lists of these objects and reads their Good
' values. Its AddItem grows an existing entry's quantity through the Qtty setter here. A few
' properties expose fields under other names: Measure, Barcode and Catalog map to Measure1,
' BarCode1 and Catalog1.
Imports Telbebex.Common.CommonModule

Namespace DomainModel
Public Class Product
    Public Sub New(ByVal good As TGood)
        _good = good
    End Sub

    ''' <summary>
    ''' The only state in the class: every property below reads or writes this one value, so
    ''' replacing it through Good changes what all of them return.
    ''' </summary>
    Private _good As TGood
    Public Property Good() As Telbebex.Common.CommonModule.TGood
        Get
            Return _good
        End Get
        Set(ByVal value As Telbebex.Common.CommonModule.TGood)
            _good = value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return _good.ID
        End Get
        Set(ByVal value As Integer)
            _good.ID = value
        End Set
    End Property

    Public Property Code() As String
        Get
            Return _good.Code
        End Get
        Set(ByVal value As String)
            _good.Code = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _good.Name
        End Get
        Set(ByVal value As String)
            _good.Name = value
        End Set
    End Property

    Public Property Qtty() As Double
        Get
            Return _good.Qtty
        End Get
        Set(ByVal value As Double)
            _good.Qtty = value
        End Set
    End Property

    Public Property PriceOut() As Double
        Get
            Return _good.PriceOut
        End Get
        Set(ByVal value As Double)
            _good.PriceOut = value
        End Set
    End Property

    Public Property PriceIn() As Double
        Get
            Return _good.PriceIn
        End Get
        Set(ByVal value As Double)
            _good.PriceIn = value
        End Set
    End Property

    ''' <summary>
    ''' Maps to Measure1, the field name that ProductsDataView.Find fills and
    ''' ShoppingCart.ProductsTable reads for the unit column.
    ''' </summary>
    Public Property Measure() As String
        Get
            Return _good.Measure1
        End Get
        Set(ByVal value As String)
            _good.Measure1 = value
        End Set
    End Property

    Public Property Ratio() As Double
        Get
            Return _good.Ratio
        End Get
        Set(ByVal value As Double)
            _good.Ratio = value
        End Set
    End Property

    Public Property Barcode() As String
        Get
            Return _good.BarCode1
        End Get
        Set(ByVal value As String)
            _good.BarCode1 = value
        End Set
    End Property

    Public Property Catalog() As String
        Get
            Return _good.Catalog1
        End Get
        Set(ByVal value As String)
            _good.Catalog1 = value
        End Set
    End Property

    ''' <summary>
    ''' ProductsDataView.Find stores this as a fraction (a stored 20 becomes 0.2), and
    ''' ShoppingCart.ComputeTotalValue multiplies it by price times quantity.
    ''' </summary>
    Public Property VATValue() As Double
        Get
            Return _good.VATValue
        End Get
        Set(ByVal Value As Double)
            _good.VATValue = Value
        End Set
    End Property

    Public Property VATGroupID() As Integer
        Get
            Return _good.VATGroupID
        End Get
        Set(ByVal Value As Integer)
            _good.VATGroupID = Value
        End Set
    End Property


End Class
End Namespace
