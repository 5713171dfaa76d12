Namespace Operations.PriceRules
Public Class RulePriorityComparer
    Implements IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements _
        IComparer.Compare
        ' Orders rules by ascending Priority. Equal priorities return 0, so .NET's unstable sorts
        ' keep no particular order among them.
        Dim val1 As Integer = CType(x, TRuleStructure).Priority
        Dim val2 As Integer = CType(y, TRuleStructure).Priority
        If val1 > val2 Then
            Return 1
        ElseIf val1 < val2 Then
            Return -1
        Else
            Return 0
        End If
    End Function
End Class
End Namespace
