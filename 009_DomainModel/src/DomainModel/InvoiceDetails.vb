Namespace DomainModel
    ''' <summary>
    ''' Plain holder for the buyer and address fields of an invoice. Nothing is validated, and each
    ''' string starts as Nothing until it is set.
    ''' </summary>
    Public Class InvoiceDetails
        Private _customerName As String
        Private _vatNumber As String
        Private _bulstat As String
        Private _MOL As String
        Private _address As String
        ''' <summary>
        ''' Kept apart from _address, so the delivery address may differ from the billing address.
        ''' </summary>
        Private _deliveryAddress As String

#Region "Properties"

        Public Property CustomerName() As String
            Get
                Return _customerName
            End Get
            Set(ByVal value As String)
                _customerName = value
            End Set
        End Property
        Public Property VatNumber() As String
            Get
                Return _vatNumber
            End Get
            Set(ByVal value As String)
                _vatNumber = value
            End Set
        End Property
        Public Property Bulstat() As String
            Get
                Return _bulstat
            End Get
            Set(ByVal value As String)
                _bulstat = value
            End Set
        End Property
        Public Property MOL() As String
            Get
                Return _MOL
            End Get
            Set(ByVal value As String)
                _MOL = value
            End Set
        End Property
        Public Property Address() As String
            Get
                Return _address
            End Get
            Set(ByVal value As String)
                _address = value
            End Set
        End Property
        ''' <summary>
        ''' Not filled from Address: a caller has to set it on its own.
        ''' </summary>
        Public Property DeliveryAddress() As String
            Get
                Return _deliveryAddress
            End Get
            Set(ByVal value As String)
                _deliveryAddress = value
            End Set
        End Property

#End Region

    End Class
End Namespace
