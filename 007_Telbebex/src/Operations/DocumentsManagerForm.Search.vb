Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Resources

Namespace Operations

Partial Public Class DocumentsManagerForm
    Inherits MIForm

#Region "Search"

    ''' <summary>
    ''' Lists the documents the filter panel asks for (btnFilterOk runs it on a worker thread). The
    ''' filter is read and the panel locked on the UI thread; the query runs here, and the list is
    ''' bound and the panel unlocked on the UI thread again.
    ''' </summary>
    Private Sub ShowOperationListByFilters()
        Dim filter As RequestFilter
        Invoke(New MethodInvoker(Sub()
                                     LockFilterPanel()
                                     filter = GetRequestFilter()
                                 End Sub))
        Try
            Dim result As List(Of OperationResultInfo) = GetOperationsByFilters(filter)
            Invoke(New MethodInvoker(Sub() UpdateOperationsDataSource(result)))
        Catch ex As Exception
            Invoke(New MethodInvoker(Sub() ErrorReport.ShowError(ex, "DocumentsManagerForm.ShowOperationListByFilters", Dictionary.GetResource("strOperLoadError"))))
        Finally
            Invoke(New MethodInvoker(Sub()
                                         filterPanel.Enabled = True
                                         Me.Cursor = Cursors.Default
                                     End Sub))
        End Try
    End Sub

    ''' <summary>
    ''' The filter as the panel holds it. A picked partner, location, user or item counts by its ID,
    ''' else by the typed name; empty number boxes set no bound; the period "All" sets no dates.
    ''' </summary>
    Private Function GetRequestFilter() As RequestFilter
        Dim filter As New RequestFilter
        filter.OperType = CType(CType(cmbOperType.SelectedItem, ComboItem).Value, TOperType)
        filter.MinAcct = CInt(NumberOf(tbDocNumberFrom.Text).GetValueOrDefault())
        Dim maxAcct As Double? = NumberOf(tbDocNumberTo.Text)
        If maxAcct.HasValue Then filter.MaxAcct = CInt(maxAcct.Value)
        filter.StartDate = If(dateFilter.FormattedDateFrom Is Nothing, Date.MinValue, dateFilter.DateFrom)
        filter.EndDate = If(dateFilter.FormattedDateTo Is Nothing, Date.MinValue, dateFilter.DateTo)
        filter.GoodID = m_SelectedGoodID
        filter.GoodName = tbItem.Text.Trim()
        filter.PartnerID = m_SelectedPartnerID
        filter.PartnerName = tbPartner.Text.Trim()
        filter.ObjectID = m_SelectedObjectID
        filter.ObjectName = tbObject.Text.Trim()
        filter.OperatorID = m_SelectedUserID
        filter.UserName = tbUser.Text.Trim()
        filter.MinQtty = NumberOf(tbQuantityFrom.Text).GetValueOrDefault()
        filter.MaxQtty = NumberOf(tbQuantityTo.Text)
        filter.MinTotalAmount = NumberOf(tbAmountFrom.Text)
        filter.MaxTotalAmount = NumberOf(tbAmountTo.Text)
        Return filter
    End Function

    Private Shared Function NumberOf(ByVal text As String) As Double?
        Dim value As Double
        If Double.TryParse(If(text, String.Empty).Trim(), value) Then Return value
        Return Nothing
    End Function

    ''' <summary>One row of the list per document GetOperationsByFiltersSQL finds.</summary>
    Private Function GetOperationsByFilters(ByVal filter As RequestFilter) As List(Of OperationResultInfo)
        Dim result As New List(Of OperationResultInfo)
        Dim table As DataTable = dbApplication.ExecuteDataset(GetOperationsByFiltersSQL(filter)).Tables(0)
        Dim hasInvoice As Boolean = table.Columns.Contains("InvoiceNumber")
        For Each row As DataRow In table.Rows
            Dim info As New OperationResultInfo
            info.Acct = CInt(row("Acct"))
            info.InvoiceNumber = If(hasInvoice AndAlso Not IsDBNull(row("InvoiceNumber")), CStr(row("InvoiceNumber")), String.Empty)
            info.OperType = CType(CInt(row("OperType")), TOperType)
            info.OperationDate = If(IsDBNull(row("Date")), Date.MinValue, CDate(row("Date")))
            info.PartnerID = CInt(row("PartnerID"))
            info.PartnerName = If(IsDBNull(row("PartnerName")), String.Empty, CStr(row("PartnerName")))
            info.ObjectID = If(IsDBNull(row("ObjectID")), 0, CInt(row("ObjectID")))
            info.ObjectName = If(IsDBNull(row("ObjectName")), String.Empty, CStr(row("ObjectName")))
            info.UserID = If(IsDBNull(row("UserID")), 0, CInt(row("UserID")))
            info.UserName = If(IsDBNull(row("UserName")), String.Empty, CStr(row("UserName")))
            info.TotalAmount = If(IsDBNull(row("TotalAmount")), 0, CDbl(row("TotalAmount")))
            result.Add(info)
        Next
        Return result
    End Function

#End Region

End Class
End Namespace
