Namespace ECommerceProExceptions
''' <summary>
''' Thrown when the configuration cache is missing, with a default or a custom message.
''' </summary>
Public Class WebConfigKeyMissing
    Inherits ApplicationException

    Public Sub New()
        MyBase.New("EcommercePro Configuration Cache is missing!")
    End Sub

    Public Sub New(ByVal new_message As String)
        MyBase.New(new_message)
    End Sub

End Class

End Namespace
