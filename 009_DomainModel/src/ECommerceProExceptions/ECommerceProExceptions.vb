' Defines three exception types derived from ApplicationException. Each has a parameterless
' constructor with a fixed message and one that takes a custom message. InitOrder in
' ECommerceOrder throws CurrencyInitializationException when the currency ID is zero.
Namespace ECommerceProExceptions
Public Class EcommerceProCacheMissingException
    Inherits ApplicationException

    Public Sub New()
        MyBase.New("EcommercePro Configuration Cache is missing!")
    End Sub
    Public Sub New(ByVal new_message As String)
        MyBase.New(new_message)
    End Sub

End Class

Public Class CurrencyInitializationException
    Inherits ApplicationException

    Public Sub New()
        MyBase.New("Currency information is not initialized!")
    End Sub
    Public Sub New(ByVal new_message As String)
        MyBase.New(new_message)
    End Sub

End Class

Public Class PaymentDataInitializationExceptionException
    Inherits ApplicationException

    Public Sub New()
        MyBase.New("Payment data is not initialized!")
    End Sub
    Public Sub New(ByVal new_message As String)
        MyBase.New(new_message)
    End Sub
End Class
End Namespace
