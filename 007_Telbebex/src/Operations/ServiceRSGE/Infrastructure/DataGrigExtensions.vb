Imports Telbebex.Operations.ServiceRSGE.Infrastructure.DTOAdapters
Imports Telbebex.Operations.ServiceRSGE.Infrastructure.DTOAdapters.Interfaces
Namespace Operations.ServiceRSGE.Infrastructure
Module DataGrigExtensions
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Display(ByVal dataGridView As DataGridView, ByRef source As DataTable)
        dataGridView.AutoGenerateColumns = True
        ' Columns are generated when DataSource is set, so localization must come after this line.
        dataGridView.DataSource = source
        LocalizeDataGridViewColumns(dataGridView.Columns)
    End Sub

    ''' <summary>
    ''' Вежда DataGridView към List(Of T) с имя source
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="dataGridView"></param>
    ''' <param name="source"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Display(Of T As Class)(ByVal dataGridView As DataGridView, ByRef source As List(Of T))
        dataGridView.AutoGenerateColumns = True
        ' Unlike the DataTable overload, headers here are not localized; column changes come only
        ' from the adapters.
        dataGridView.DataSource = New BindingSource With {
                                                .DataSource = New SortableBindingList(Of T)(source)
                                         }
        ApplyCustomAttributes(dataGridView, New IDTOAdapter() {
                                                             New ColumnSizeDTOAdapter(Of T)()
                                                            })
    End Sub

    Private Sub ApplyCustomAttributes(ByRef dataGridView As DataGridView, ByVal dtoAdapters As IDTOAdapter())
        ' Each adapter gets the whole column collection, and the adapters run in array order.
        For Each dtoAdapter In dtoAdapters
            dtoAdapter.ApplyCustomAttribute(dataGridView.Columns)
        Next
    End Sub

    <System.Runtime.CompilerServices.Extension()> _
    Private Sub LocalizeDataGridViewColumns(ByRef columns As DataGridViewColumnCollection)
        For Each column As DataGridViewColumn In columns
            Select Case column.HeaderText
                Case "WaybillNumber"
                    column.HeaderText = Telbebex.Resources.Dictionary.GetResource("lblWaybillNumber.Text")
                Case "BuyerName"
                    column.HeaderText = Telbebex.Resources.Dictionary.GetResource("lblBuyerName.Text")
                Case "BuyerTIN"
                    column.HeaderText = Telbebex.Resources.Dictionary.GetResource("lblBuyerTIN.Text")
                Case "TotalSum"
                    column.HeaderText = Telbebex.Resources.Dictionary.GetResource("strAmount")
                Case "Date"
                    column.HeaderText = Telbebex.Resources.Dictionary.GetResource("strDate")
                Case "ProductName"
                    column.HeaderText = Telbebex.Resources.Dictionary.GetResource("strHeaderGoodName")
                Case "Barcode"
                    column.HeaderText = Telbebex.Resources.Dictionary.GetResource("strBarcode")
                Case "Measure"
                    column.HeaderText = Telbebex.Resources.Dictionary.GetResource("strMeasure")
                Case "Quantity"
                    column.HeaderText = Telbebex.Resources.Dictionary.GetResource("strQtty")
                Case "Price"
                    column.HeaderText = Telbebex.Resources.Dictionary.GetResource("strPrice")
                Case "Total"
                    column.HeaderText = Telbebex.Resources.Dictionary.GetResource("strAmount")
            End Select
        Next
    End Sub

End Module
End Namespace
