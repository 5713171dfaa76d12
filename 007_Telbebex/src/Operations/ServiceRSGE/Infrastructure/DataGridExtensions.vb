' Extension methods that bind data to a DataGridView in two ways. The DataTable overload binds the
' table directly and then renames known column headers to localized text. The List(Of T) overload
' binds through a BindingSource over a SortableBindingList. It then runs IDTOAdapter instances
' over the generated columns, and column sizing is the only adapter passed. Header renaming
' happens only in the DataTable path.
Option Explicit On
Option Strict On

Imports Telbebex.Resources
Imports Telbebex.Operations.ServiceRSGE.Infrastructure.DTOAdapters
Imports Telbebex.Operations.ServiceRSGE.Infrastructure.DTOAdapters.Interfaces

Namespace Operations.ServiceRSGE.Infrastructure
#Region "DataGridView extensions"

    Module DataGridExtensions

        ''' <summary>
        ''' Extension for displaying data in DataGridView.
        ''' </summary>
        ''' <param name="dataGridView">DataGridView - this</param>
        ''' <param name="source">Data which should be displayed.</param>
        ''' <remarks></remarks>
        <Runtime.CompilerServices.Extension> _
        Public Sub Display(ByVal dataGridView As DataGridView, ByRef source As DataTable)

            dataGridView.AutoGenerateColumns = True
            dataGridView.DataSource = source

            ' Must follow binding, because there are no columns to rename before it.
            LocalizeDataGridViewColumns(dataGridView.Columns)

        End Sub

        ''' <summary>
        ''' Localize specified DataGridViewColumnColletion.
        ''' </summary>
        ''' <param name="columns">WaybillDTO header which should be localized. They don't must be private.</param>
        ''' <remarks></remarks>
        Private Sub LocalizeDataGridViewColumns(ByRef columns As DataGridViewColumnCollection)
            For Each waybillDTOTitle As DataGridViewColumn In columns
                ' Matches the current header text exactly. Example: a header "TotalSum" becomes
                ' the "strAmount" resource, and so does "Total". Unlisted headers keep their text.
                Select Case waybillDTOTitle.HeaderText
                    Case "WaybillNumber"
                        waybillDTOTitle.HeaderText = Dictionary.GetResource("lblWaybillNumber.Text")
                    Case "BuyerName"
                        waybillDTOTitle.HeaderText = Dictionary.GetResource("lblBuyerName.Text")
                    Case "BuyerTIN"
                        waybillDTOTitle.HeaderText = Dictionary.GetResource("lblBuyerTIN.Text")
                    Case "TotalSum"
                        waybillDTOTitle.HeaderText = Dictionary.GetResource("strAmount")
                    Case "Date"
                        waybillDTOTitle.HeaderText = Dictionary.GetResource("strDate")
                    Case "ProductName"
                        waybillDTOTitle.HeaderText = Dictionary.GetResource("strHeaderGoodName")
                    Case "Barcode"
                        waybillDTOTitle.HeaderText = Dictionary.GetResource("strBarcode")
                    Case "Measure"
                        waybillDTOTitle.HeaderText = Dictionary.GetResource("strMeasure")
                    Case "Quantity"
                        waybillDTOTitle.HeaderText = Dictionary.GetResource("strQtty")
                    Case "Price"
                        waybillDTOTitle.HeaderText = Dictionary.GetResource("strPrice")
                    Case "Total"
                        waybillDTOTitle.HeaderText = Dictionary.GetResource("strAmount")
                    Case Else
                        ' do nothing
                End Select
            Next
        End Sub


        ''' <summary>
        ''' Extension for displaying data in DataGridView.
        ''' </summary>
        ''' <param name="dataGridView">DataGridView - this</param>
        ''' <param name="source">Data which should be displayed.</param>
        ''' <remarks></remarks>
        <Runtime.CompilerServices.Extension> _
        Public Sub Display(Of T As Class)(ByVal dataGridView As DataGridView, ByRef source As List(Of T))
            dataGridView.AutoGenerateColumns = True
            ' Binds to a BindingSource wrapping a SortableBindingList built from source, rather
            ' than to the list itself.
            dataGridView.DataSource = New Windows.Forms.BindingSource() With {.DataSource = New SortableBindingList(Of T)(source)}

            ' Adapters run after binding because they work on the generated columns. Any more
            ' adapters added to this array run in array order.
            ApplyCustomAttributes(dataGridView, New IDTOAdapter() {New ColumnSizeDTOAdapter(Of T)()})
        End Sub

        Private Sub ApplyCustomAttributes(ByRef dataGridView As DataGridView, dtoAdapters As IDTOAdapter())
            For Each dtoAdapter As IDTOAdapter In dtoAdapters
                dtoAdapter.ApplyCustomAttribute(dataGridView.Columns)
            Next
        End Sub

    End Module

#End Region
End Namespace
