' Exception for a payment total that is negative or zero, with a default message or one the caller
' supplies.
Namespace ECommerceProExceptions
    Public Class PaymentDataTotalIsNegativeException
        Inherits System.ApplicationException

        Public Sub New()
            MyBase.New("Payment total is negative or zero!")
        End Sub
        Public Sub New(ByVal new_message As String)
            MyBase.New(new_message)
        End Sub
    End Class
End Namespace
