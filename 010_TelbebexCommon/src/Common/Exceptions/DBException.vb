Namespace Common.Exceptions

    ''' <summary>An error of the database work of the program (TouchScreenNewForm imports it by name).</summary>
    <Serializable()>
    Public Class DBException
        Inherits Exception

        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

    End Class

End Namespace
