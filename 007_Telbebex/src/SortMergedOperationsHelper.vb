Public Class SortMergedOperationsHelper

    Implements IComparer

    Public Function Compare(ByVal a As Object, ByVal b As Object) As Integer Implements System.Collections.IComparer.Compare
        ' Ignores both arguments: every a is reported as greater than b.
        Return 1
    End Function

End Class
