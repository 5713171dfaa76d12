Namespace ECommerceProExceptions
''' <summary>
''' Thrown for invalid licence data, with a default message or a caller-supplied one.
''' </summary>
Public Class LicenceDataException
    Inherits ApplicationException

    Public Sub New()
        MyBase.New("Licence code is invalid!")
    End Sub

    Public Sub New(ByVal new_message As String)
        MyBase.New(new_message)
    End Sub
End Class

End Namespace
