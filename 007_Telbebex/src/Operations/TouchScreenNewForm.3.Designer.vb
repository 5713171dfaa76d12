Namespace Operations
Partial Class TouchScreenNewForm
    Inherits OperationsForm

End Class
End Namespace
