' Adds no members; sale rows use OperationData's inherited behavior unchanged.
Namespace Operations
Public Class SaleOperationData : Inherits OperationData


End Class
End Namespace
