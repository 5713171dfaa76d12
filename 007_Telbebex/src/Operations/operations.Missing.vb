Namespace Operations
Partial Public MustInherit Class operations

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
