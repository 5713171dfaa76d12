' Adds one quantity value, StoreQuantityTo, to the inherited operation data.
Namespace Operations
Public Class TransferOperationData
    Inherits OperationData
    Private m_StoreQttyTo As Double = 0
    Public Property StoreQuantityTo() As Double
        Get
            Return m_StoreQttyTo
        End Get
        Set(ByVal value As Double)
            ' Stored unchecked; the field starts at zero, and negative values are kept as given.
            m_StoreQttyTo = value
        End Set
    End Property
End Class
End Namespace
