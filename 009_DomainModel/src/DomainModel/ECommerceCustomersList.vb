Imports Telbebex.Data

Namespace DomainModel
Public Class ECommerceCustomersList
    Public ReadOnly Property DefaultView() As System.Data.DataView
        Get
            Return ds.Tables(0).DefaultView
        End Get
    End Property

    Private ds As DataSet

    ''' <summary>
    ''' Every customer is loaded once, ordered by Names. ApplyFilter then narrows the DefaultView in
    ''' memory without querying again.
    ''' </summary>
    Public Sub New(ByVal db As Database)
        ds = db.ExecuteDataset("SELECT * FROM StoreCustomers " _
                               & "ORDER BY Names")
    End Sub

    Public Sub ApplyFilter(ByVal filter As String)
        If filter IsNot Nothing Then
            filter = filter.Replace("'", "''")
        End If
        ' Single quotes are doubled before the value goes into the RowFilter literal, so "O'B"
        ' becomes Names like 'O''B%'. A Nothing filter concatenates as empty, giving Names like
        ' '%'.
        ds.Tables(0).DefaultView.RowFilter = " Names like '" & filter & "%'"
    End Sub


End Class
End Namespace
