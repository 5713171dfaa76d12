Namespace Operations.PriceRules
Public Class TRowDataQttyComparer
    Implements System.Collections.IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements _
      System.Collections.IComparer.Compare
        Dim Qty1 As TRowData = CType(x, TRowData)
        Dim Qty2 As TRowData = CType(y, TRowData)
        ' Orders TRowData by ascending Price. Equal prices return 0, so their relative order after
        ' a sort is not guaranteed.
        If Qty1.Price > Qty2.Price Then
            Return 1
        ElseIf Qty1.Price < Qty2.Price Then
            Return -1
        Else
            Return 0
        End If
    End Function
End Class
End Namespace
