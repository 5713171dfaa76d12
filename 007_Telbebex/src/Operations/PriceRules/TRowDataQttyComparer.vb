' Orders TRowData items in ascending Price through the non-generic IComparer, so a sort puts the
' cheapest row first.
Namespace Operations.PriceRules
Public Class TRowDataQttyComparer
    Implements System.Collections.IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements _
      System.Collections.IComparer.Compare
        Dim firstRow As TRowData = CType(x, TRowData)
        Dim secondRow As TRowData = CType(y, TRowData)
        ' Equal prices return 0, so two rows priced 5 have no fixed order after an unstable sort.
        If firstRow.Price > secondRow.Price Then
            Return 1
        ElseIf firstRow.Price < secondRow.Price Then
            Return -1
        Else
            Return 0
        End If
    End Function
End Class
End Namespace
