Namespace Operations
Partial Class TouchScreenNewForm
    Inherits Telbebex.Operations.OperationsForm

End Class
End Namespace
