Namespace Common

    Partial Public Module CommonModule

        ''' <summary>
        ''' The kind of a cash book movement written outside CashBook (GetTipsByOperatorForm: tips
        ''' paid out to the operator), stored as cashbook.OperType.
        ''' </summary>
        Public Enum TCashBookMovType
            cbmExpense = TExpenceType.Expense
        End Enum

        ''' <summary>
        ''' Whether the developers' internal features (debug dumps, test tabs) are on. They are not
        ''' part of the product as shipped.
        ''' </summary>
        Public Function FeatureIsAvailableInternal() As Boolean
            Return False
        End Function

    End Module

End Namespace
