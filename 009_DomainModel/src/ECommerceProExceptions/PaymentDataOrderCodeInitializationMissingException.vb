Namespace ECommerceProExceptions
''' <summary>
''' Thrown when a payment's order code is not set, with a default or a custom message.
''' </summary>
Public Class PaymentDataOrderCodeInitializationMissingException
    Inherits ApplicationException

    Public Sub New()
        MyBase.New("Order code is not set!")
    End Sub

    Public Sub New(ByVal new_message As String)
        MyBase.New(new_message)
    End Sub

End Class

End Namespace
