' Orders TRuleStructure items in ascending Priority through the non-generic IComparer, for sorts
' such as ArrayList.Sort.
Namespace Operations.PriceRules
Public Class RulePriorityComparer
    Implements IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements _
        IComparer.Compare
        Dim firstPriority As Integer = CType(x, TRuleStructure).Priority
        Dim secondPriority As Integer = CType(y, TRuleStructure).Priority
        ' Explicit branches avoid the Integer overflow that subtracting extreme priorities could
        ' cause; equal priorities return 0.
        If firstPriority > secondPriority Then
            Return 1
        ElseIf firstPriority < secondPriority Then
            Return -1
        Else
            Return 0
        End If
    End Function
End Class
End Namespace
