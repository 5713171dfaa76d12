Public Class SortMergedOperationsHelper

    Implements IComparer

    Public Function Compare(ByVal a As Object, ByVal b As Object) As Integer Implements System.Collections.IComparer.Compare
        ' Ascending, as the merge sorts the selected documents' numbers (ChooseDocumentForm.GetSortedSelectedAccts).
        Return Comparer.Default.Compare(a, b)
    End Function

End Class
