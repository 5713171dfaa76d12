Namespace ECommerceProExceptions
''' <summary>
''' Thrown when the payment KIN identifier is missing, with a default or a custom message.
''' </summary>
Public Class PaymentDataKINInitializationMissingException
    Inherits ApplicationException

    Public Sub New()
        MyBase.New("EPay.BG KIN identifier is not set!")
    End Sub

    Public Sub New(ByVal new_message As String)
        MyBase.New(new_message)
    End Sub

End Class

End Namespace
