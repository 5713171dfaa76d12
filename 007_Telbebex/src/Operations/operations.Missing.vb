Namespace Operations
Partial Public MustInherit Class operations

    ' The names of OperationTable's columns, as the forms name them through the operation.
    Public ReadOnly Property RowNumberDisplay As String = "RowNumberDisplay"
    Public ReadOnly Property RowNumber As String = "RowNumber"
    Public ReadOnly Property Measure As String = "Measure"
    Public ReadOnly Property Currency As String = "Currency"
    Public ReadOnly Property Code As String = "Code"
    Public ReadOnly Property Barcode1 As String = "Barcode1"
    Public ReadOnly Property Catalog1 As String = "Catalog1"
    Public ReadOnly Property LotName As String = "LotName"
    Public ReadOnly Property Note As String = "Note"
    Public ReadOnly Property Name As String = "Name"
    Public ReadOnly Property PriceOut As String = "PriceOut"
    Public ReadOnly Property DisplaySum As String = "DisplaySum"
    Public ReadOnly Property StoreQuantity As String = "StoreQuantity"

    ''' <summary>
    ''' Handles ColumnChanged of OperationTable (attached in InitBaseTable): a changed line ends its
    ''' edit and the document totals are recalculated. Nothing is done while a row is being added or
    ''' modified (skipCalculateTotal) or while a batch is suspended (suspendFlag), since those paths
    ''' calculate the totals themselves; updateFlag keeps a nested change from recalculating twice.
    ''' Derived operations override it to keep dependent columns in step.
    ''' </summary>
    Protected Overridable Sub OperationTable_OnColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        If updateFlag OrElse skipCalculateTotal OrElse suspendFlag Then Return
        If e.Row.RowState = DataRowState.Detached Then Return
        updateFlag = True
        Try
            e.Row.EndEdit()
            CalculateTotal()
        Finally
            updateFlag = False
        End Try
    End Sub

End Class
End Namespace
