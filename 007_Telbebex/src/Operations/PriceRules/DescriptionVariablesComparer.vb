' Orders strings by descending length, and breaks ties with ascending Visual Basic string
' comparison.
Namespace Operations.PriceRules
Public Class DescriptionVariablesComparer
    Implements System.Collections.Generic.IComparer(Of String)
    Public Function Compare(ByVal x As String, ByVal y As String) As Integer _
        Implements IComparer(Of String).Compare
        ' A shorter x ranks after y, so "abcd" sorts ahead of "xyz".
        If x.Length < y.Length Then
            Return 1
        ElseIf x.Length > y.Length Then
            Return -1
        ElseIf x > y Then
            Return 1
        ElseIf x < y Then
            Return -1
        End If

        Return 0
    End Function
End Class
End Namespace
