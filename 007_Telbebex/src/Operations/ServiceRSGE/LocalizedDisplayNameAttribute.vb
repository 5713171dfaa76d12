' A DisplayName attribute that treats its constructor argument as a resource key. Each read of
' DisplayName returns Dictionary.GetResource of that key, while the base class keeps the key
' itself as its stored name.
Imports System.ComponentModel
Imports Telbebex.Resources

Namespace Operations.ServiceRSGE
    Namespace Infrastructure.CustomAttributes
        Friend Class LocalizedDisplayNameAttribute
            Inherits DisplayNameAttribute

            Private ReadOnly _resourceName As String = String.Empty

            Public Sub New(resourceName As String)
                MyBase.New(resourceName)
                _resourceName = resourceName
            End Sub

            Public Overrides ReadOnly Property DisplayName() As String
                Get
                    Return Dictionary.GetResource(_resourceName)
                End Get
            End Property
        End Class
    End Namespace
End Namespace
