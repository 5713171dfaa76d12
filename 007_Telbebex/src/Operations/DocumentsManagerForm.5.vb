' Shows the goods lines of the operations picked in the operations grid, sorts both grids when a
' header is clicked, and prints the picked documents. A selection change fills
' m_SelectedOperations and m_Accts, joins the distinct account numbers into one list and passes
' them, with the first pick's type, to ShowSelectedOperationDetails. That method builds its SQL
' through GetOperationDetailsSqlRequestString, which uses GetVATColumnName, then binds the rows
' through Invoke. The print handler reads the same m_SelectedOperations list, so it only acts on
' what the last selection change stored.
Imports Telbebex.Common
Imports Telbebex.Common.Delegates
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Resources
Imports Telbebex.Setup
Imports System.ComponentModel
Imports System.Drawing
Imports System.Linq
Imports System.Reflection

Namespace Operations

Partial Public Class DocumentsManagerForm
	Inherits Telbebex.Controls.MIForm

	''' <summary>
	''' Maps an operation type to the VAT column used in the details query. Sale, order, offer,
	''' invoice, revision and received notes use VATOut; delivery, waste, write-out and request use
	''' VATIn. A nullable type compared with "=" gives Nothing when empty, which If treats as false,
	''' so Nothing lands on the fallback.
	''' </summary>
	Private Function GetVATColumnName(operType As Common.CommonModule.TOperType?) As String

		If operType = Common.CommonModule.TOperType.Sale _
		OrElse operType = Common.CommonModule.TOperType.Order _
		OrElse operType = Common.CommonModule.TOperType.Offer _
		OrElse operType = Common.CommonModule.TOperType.Invoice _
		OrElse operType = Common.CommonModule.TOperType.Revision _
		OrElse operType = Common.CommonModule.TOperType.ReceivedDebitNote _
		OrElse operType = Common.CommonModule.TOperType.ReceivedCreditNote Then
			Return "VATOut"
		ElseIf operType = Common.CommonModule.TOperType.Delivery _
		 OrElse operType = Common.CommonModule.TOperType.Waste _
		 OrElse operType = Common.CommonModule.TOperType.WriteOut _
		 OrElse operType = Common.CommonModule.TOperType.Request Then
			Return "VATIn"
		End If

		' Any type not named above, and a missing type, falls back to VATOut.
		Return "VATOut"

	End Function

	''' <summary>
	''' Runs the details query, turns each row into an OperationItemInfo and hands the list to the
	''' items grid. The binding runs inside Invoke so it happens on the form's thread.
	''' </summary>
	Private Sub ShowSelectedOperationDetails(accts As String, operType As Common.CommonModule.TOperType?)

		Dim ls As New List(Of OperationItemInfo)

		Dim resultTable = dbApplication.ExecuteDataset(GetOperationDetailsSqlRequestString(accts, operType)).Tables(0)

		For Each dr As DataRow In resultTable.Rows
			Dim item As New OperationItemInfo

			' IIf evaluates both branches, but reading a DBNull field does not throw, so a NULL
			' becomes the default. For example, a NULL Qtty gives 0 and a NULL Name gives an empty
			' string, while a Qtty of 2.5 stays 2.5.
			item.GoodID = CType(IIf(IsDBNull(dr("GoodID")), 0, dr("GoodID")), Integer)
			item.GoodName = CType(IIf(IsDBNull(dr("Name")), String.Empty, dr("Name")), String)
			item.Measure = CType(IIf(IsDBNull(dr("Measure1")), String.Empty, dr("Measure1")), String)
			item.Quantity = CType(IIf(IsDBNull(dr("Qtty")), 0, dr("Qtty")), Double)
			item.Price = CType(IIf(IsDBNull(dr("Price")), 0, dr("Price")), Double)
			item.Amount = CType(IIf(IsDBNull(dr("Amount")), 0, dr("Amount")), Double)

			ls.Add(item)
		Next dr

		Invoke(New MethodInvoker(Sub()

									 ' Detaching the old list first makes the grid drop its
									 ' previous rows before UpdateItemsDataSource supplies the new
									 ' ones.
									 bsItems.DataSource = Nothing
									 UpdateItemsDataSource(ls)

								 End Sub))

	End Sub

	''' <summary>
	''' Rebuilds the selection state each time the grid selection changes. The m_DataLoading guard
	''' skips the work while the grid is being filled.
	''' </summary>
	Private Sub dgvOperations_SelectionChanged(sender As Object, e As EventArgs) Handles dgvOperations.SelectionChanged
		If m_DataLoading Then
			Exit Sub
		End If

		' Both lists are cleared and the buttons refreshed before the empty-selection exit, so
		' with nothing selected the buttons reflect an empty selection.
		m_SelectedOperations.Clear()
		m_Accts.Clear()
		ChangeButtonsState()

		If dgvOperations.SelectedRows.Count = 0 Then
			Exit Sub
		End If

		Try
			Dim operationInfo As OperationResultInfo

			For Each selectedRow As DataGridViewRow In dgvOperations.SelectedRows
				' Each selected row must be bound to an OperationResultInfo; any other bound item
				' makes the cast throw, and the Catch reports it.
				operationInfo = CType(selectedRow.DataBoundItem, OperationResultInfo)
				m_SelectedOperations.Add(operationInfo)
				m_Accts.Add(operationInfo.Acct.ToString())
			Next

			ChangeButtonsState()

			' Distinct drops repeated account numbers, so picks with Acct 15, 15 and 22 give
			' "15,22" for the SQL IN list.
			Dim accts As String = String.Join(",", m_Accts.Distinct().ToList())

			' Only the first selected row's type is passed on. The query filters on that type and
			' picks its price and VAT columns from it.
			operationInfo = m_SelectedOperations.Item(0)
			ShowSelectedOperationDetails(accts, operationInfo.OperType)

		Catch ex As Exception
			ErrorReport.ShowError(ex, "DocumentManager.dgvOperations_SelectionChanged", String.Empty)
		End Try

	End Sub

	Private Sub dgvOperations_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvOperations.CellFormatting

		' Row index -1 is the header row, which has no bound item.
		If e.RowIndex > -1 Then

			Dim operationInfo = CType(dgvOperations.Rows(e.RowIndex).DataBoundItem, OperationResultInfo)

			Dim op = CType(dgvOperations.Rows(e.RowIndex).DataBoundItem, OperationResultInfo)

			' Any operation with a non-empty invoice number is drawn in red in every cell of its
			' row.
			Dim invoiceNumber = op.InvoiceNumber

			If Not String.IsNullOrEmpty(invoiceNumber) Then
				e.CellStyle.ForeColor = Color.Red
			End If

		End If

	End Sub

	''' <summary>
	''' Handling DataError at all keeps the grid from showing its default error dialog for bad cell
	''' values.
	''' </summary>
	Private Sub dgvOperations_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvOperations.DataError
		e.Cancel = False
	End Sub

	Private Sub dgvItems_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvItems.DataError
		e.Cancel = False
	End Sub

	''' <summary>
	''' Builds the items query for the given comma-separated account list and operation type.
	''' </summary>
	Private Function GetOperationDetailsSqlRequestString(accts As String, operType As Common.CommonModule.TOperType?) As String

		' If GetPriceColumnName returns P and VATPrice is off, the price expression becomes "(op.P
		' + op.VATOut)" for a sale. The same expression is used for both Price and Amount.
		Dim priceColumn = String.Format("op.{0}", GetPriceColumnName(operType))
		' When VATPrice is off, the VAT column is added to the price, so both the shown price and
		' the amount include it.
		If Not m_config.VATPrice Then
			priceColumn = String.Format("({0} + op.{1})", priceColumn, GetVATColumnName(operType))
		End If

		' Goods are joined by ID, and the rows are limited to the listed accounts and the single
		' numeric operation type. An account list that was never filled would make the IN clause
		' empty.
		Dim request = String.Format("SELECT 
                    op.GoodID, 
                    g.Name, 
                    g.Measure1, 
                    op.Qtty, 
                    {0} AS [Price], 
                    op.Qtty * {1} AS Amount
                FROM 
                    Operations op, Goods g
                WHERE 1=1
                    AND op.GoodID = g.ID 
                    AND op.Acct IN ({2}) 
                    AND op.OperType = {3}", priceColumn, priceColumn, accts, CType(operType, Integer))

		Return request

	End Function

	''' <summary>
	''' Sorts the operations list in memory on a header click and rebinds the sorted copy. The
	''' direction is read from the header's sort glyph: Ascending gives a descending sort, while
	''' None or Descending gives an ascending one.
	''' </summary>
	Private Sub dgvOperations_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvOperations.ColumnHeaderMouseClick

		Dim newColumn = dgvOperations.Columns(e.ColumnIndex)
		Dim sortDirection = If(dgvOperations.Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection = SortOrder.Ascending, ListSortDirection.Descending, ListSortDirection.Ascending)

		' Only a List(Of OperationResultInfo) data source can be sorted here; anything else leaves
		' the grid as it is.
		Dim data As List(Of OperationResultInfo) = TryCast(bsOperations.DataSource, List(Of OperationResultInfo))

		If data Is Nothing Then
			Exit Sub
		End If

		' Acct is tie-broken by InvoiceNumber, and every other column by Acct. The tie-break
		' follows the same direction, so ascending rows (5,"B"), (5,"A"), (3,"") come out as 3,
		' 5A, 5B. Columns not named here are ignored.
		If newColumn.Name = "Acct" Then
			Invoke(New MethodInvoker(Sub()
										 If sortDirection = ListSortDirection.Ascending Then
											 bsOperations.DataSource = data.OrderBy(Function(x) x.Acct).ThenBy(Function(y) y.InvoiceNumber).ToList()
										 Else
											 bsOperations.DataSource = data.OrderByDescending(Function(x) x.Acct).ThenByDescending(Function(y) y.InvoiceNumber).ToList()
										 End If
									 End Sub))
		ElseIf newColumn.Name = "InvoiceNumber" Then
			Invoke(New MethodInvoker(Sub()
										 If sortDirection = ListSortDirection.Ascending Then
											 bsOperations.DataSource = data.OrderBy(Function(x) x.InvoiceNumber).ThenBy(Function(y) y.Acct).ToList()
										 Else
											 bsOperations.DataSource = data.OrderByDescending(Function(x) x.InvoiceNumber).ThenByDescending(Function(y) y.Acct).ToList()
										 End If
									 End Sub))
		ElseIf newColumn.Name = "OperationDate" Then
			Invoke(New MethodInvoker(Sub()
										 If sortDirection = ListSortDirection.Ascending Then
											 bsOperations.DataSource = data.OrderBy(Function(x) x.OperationDate).ThenBy(Function(y) y.Acct).ToList()
										 Else
											 bsOperations.DataSource = data.OrderByDescending(Function(x) x.OperationDate).ThenByDescending(Function(y) y.Acct).ToList()
										 End If
									 End Sub))
		ElseIf newColumn.Name = "PartnerName" Then
			Invoke(New MethodInvoker(Sub()
										 If sortDirection = ListSortDirection.Ascending Then
											 bsOperations.DataSource = data.OrderBy(Function(x) x.PartnerName).ThenBy(Function(y) y.Acct).ToList()
										 Else
											 bsOperations.DataSource = data.OrderByDescending(Function(x) x.PartnerName).ThenByDescending(Function(y) y.Acct).ToList()
										 End If
									 End Sub))
		ElseIf newColumn.Name = "ObjectName" Then
			Invoke(New MethodInvoker(Sub()
										 If sortDirection = ListSortDirection.Ascending Then
											 bsOperations.DataSource = data.OrderBy(Function(x) x.ObjectName).ThenBy(Function(y) y.Acct).ToList()
										 Else
											 bsOperations.DataSource = data.OrderByDescending(Function(x) x.ObjectName).ThenByDescending(Function(y) y.Acct).ToList()
										 End If
									 End Sub))
		ElseIf newColumn.Name = "UserName" Then
			Invoke(New MethodInvoker(Sub()
										 If sortDirection = ListSortDirection.Ascending Then
											 bsOperations.DataSource = data.OrderBy(Function(x) x.UserName).ThenBy(Function(y) y.Acct).ToList()
										 Else
											 bsOperations.DataSource = data.OrderByDescending(Function(x) x.UserName).ThenByDescending(Function(y) y.Acct).ToList()
										 End If
									 End Sub))
		ElseIf newColumn.Name = "TotalAmount" Then
			Invoke(New MethodInvoker(Sub()
										 If sortDirection = ListSortDirection.Ascending Then
											 bsOperations.DataSource = data.OrderBy(Function(x) x.TotalAmount).ThenBy(Function(y) y.Acct).ToList()
										 Else
											 bsOperations.DataSource = data.OrderByDescending(Function(x) x.TotalAmount).ThenByDescending(Function(y) y.Acct).ToList()
										 End If
									 End Sub))
		End If

	End Sub

	''' <summary>
	''' Same in-memory header sort for the items grid, using one key and no tie-break.
	''' </summary>
	Private Sub dgvItems_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvItems.ColumnHeaderMouseClick

		Dim newColumn = dgvItems.Columns(e.ColumnIndex)
		Dim sortDirection = If(dgvItems.Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection = SortOrder.Ascending, ListSortDirection.Descending, ListSortDirection.Ascending)

		Dim data As List(Of OperationItemInfo) = TryCast(bsItems.DataSource, List(Of OperationItemInfo))

		If data Is Nothing Then
			Exit Sub
		End If

		If newColumn.Name = "GoodName" Then
			Invoke(New MethodInvoker(Sub()
										 If sortDirection = ListSortDirection.Ascending Then
											 bsItems.DataSource = data.OrderBy(Function(x) x.GoodName).ToList()
										 Else
											 bsItems.DataSource = data.OrderByDescending(Function(x) x.GoodName).ToList()
										 End If
									 End Sub))
		ElseIf newColumn.Name = "Measure" Then
			Invoke(New MethodInvoker(Sub()
										 If sortDirection = ListSortDirection.Ascending Then
											 bsItems.DataSource = data.OrderBy(Function(x) x.Measure).ToList()
										 Else
											 bsItems.DataSource = data.OrderByDescending(Function(x) x.Measure).ToList()
										 End If
									 End Sub))
		ElseIf newColumn.Name = "Quantity" Then
			Invoke(New MethodInvoker(Sub()
										 If sortDirection = ListSortDirection.Ascending Then
											 bsItems.DataSource = data.OrderBy(Function(x) x.Quantity).ToList()
										 Else
											 bsItems.DataSource = data.OrderByDescending(Function(x) x.Quantity).ToList()
										 End If
									 End Sub))
		ElseIf newColumn.Name = "Price" Then
			Invoke(New MethodInvoker(Sub()
										 If sortDirection = ListSortDirection.Ascending Then
											 bsItems.DataSource = data.OrderBy(Function(x) x.Price).ToList()
										 Else
											 bsItems.DataSource = data.OrderByDescending(Function(x) x.Price).ToList()
										 End If
									 End Sub))
		ElseIf newColumn.Name = "Amount" Then
			Invoke(New MethodInvoker(Sub()
										 If sortDirection = ListSortDirection.Ascending Then
											 bsItems.DataSource = data.OrderBy(Function(x) x.Amount).ToList()
										 Else
											 bsItems.DataSource = data.OrderByDescending(Function(x) x.Amount).ToList()
										 End If
									 End Sub))
		End If
	End Sub

	''' <summary>
	''' Emptying the text resets the matching selected id to 0, so a cleared box does not keep the
	''' old id; typing leaves the id unchanged.
	''' </summary>
	Private Sub tbItem_TextChanged(sender As Object, e As EventArgs) Handles tbItem.TextChanged
		If tbItem.Text.Length = 0 Then
			m_SelectedGoodID = 0
		End If
	End Sub

	''' <summary>
	''' Same rule for the partner id.
	''' </summary>
	Private Sub tbPartner_TextChanged(sender As Object, e As EventArgs) Handles tbPartner.TextChanged
		If tbPartner.Text.Length = 0 Then
			m_SelectedPartnerID = 0
		End If
	End Sub

	''' <summary>
	''' Same rule for the object id.
	''' </summary>
	Private Sub tbObject_TextChanged(sender As Object, e As EventArgs) Handles tbObject.TextChanged
		If tbObject.Text.Length = 0 Then
			m_SelectedObjectID = 0
		End If
	End Sub

	''' <summary>
	''' Same rule for the user id.
	''' </summary>
	Private Sub tbUser_TextChanged(sender As Object, e As EventArgs) Handles tbUser.TextChanged
		If tbUser.Text.Length = 0 Then
			m_SelectedUserID = 0
		End If
	End Sub

	''' <summary>
	''' Prints every selected operation with the report that matches its type.
	''' </summary>
	Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click

		If m_SelectedOperations.Count = 0 Then
			Exit Sub
		End If

		'
		' Check if still exists in database
		'

		For Each operationInfo In m_SelectedOperations
			' If any selected operation has vanished from the database, nothing is printed at all,
			' because the check runs over all picks before the first print.
			If Not OperationExists(operationInfo.OperType, operationInfo.Acct) Then
				Exit Sub
			End If
		Next

		' These are declared outside the Try so the Finally block can dispose whatever a failed
		' pass left behind.
		Dim op As operations = Nothing
		Dim op_acct As Integer
		Dim op_type As Common.CommonModule.TOperType
		Dim report_string As String = String.Empty
		Dim ds_print As DataSet
		Dim printer As PrintCenter = Nothing

		Try

			For Each operationInfo In m_SelectedOperations

				op_acct = operationInfo.Acct
				op_type = operationInfo.OperType

				' Busy is switched on for each pass but only switched off in Finally, after the
				' whole loop.
				Busy(True)

				' Each supported type gets its own operation object and report name. Any other
				' type throws NotImplementedException; the general Catch reports it, and the
				' remaining picks are not printed.
				Select Case op_type

					Case Common.CommonModule.TOperType.Sale
						op = New Sale(dbApplication, dbReplication, m_config, Common.CommonModule.TOperType.Sale)
						report_string = "Sale"
					Case Common.CommonModule.TOperType.Delivery
						op = New Delivery(dbApplication, dbReplication, m_config)
						report_string = "Delivery"
					Case Common.CommonModule.TOperType.Waste
						op = New Waste(dbApplication, dbReplication, m_config)
						report_string = "Waste"
					Case Common.CommonModule.TOperType.WriteOut
						op = New WriteOff(dbApplication, dbReplication, m_config)
						report_string = "WriteOff"
					Case Common.CommonModule.TOperType.Order
						op = New Order(dbApplication, dbReplication, m_config)
						report_string = "Order"
					Case Common.CommonModule.TOperType.Offer
						op = New Offer(dbApplication, dbReplication, m_config)
						report_string = "Offer"
					Case Common.CommonModule.TOperType.Invoice
						' For these three countries, invoices are reprinted as the original
						' through the tax document dialog. Exit Sub then leaves the loop, so later
						' picks are skipped, though Finally still clears Busy.
						If m_config.Country = TCountry.Greece Or m_config.Country = TCountry.France Or m_config.Country = TCountry.Moldova Then
							Dim documentOperation As New TaxDocument(dbApplication, dbReplication, m_config, Common.CommonModule.TOperType.Invoice)
							Dim documentForm As New TaxDocumentForm(documentOperation)
							documentOperation.FillPrintDetails(op_acct.ToString(), Common.CommonModule.TDocumentType.Original)
							documentForm.PrintAgain = True
							documentForm.ShowDialog()
							documentForm.Dispose()
							documentOperation.Dispose()
							documentOperation = Nothing
							Exit Sub
						Else
							op = New ProformInvoice(dbApplication, dbReplication, m_config)
							report_string = "Proform"
						End If
					Case Common.CommonModule.TOperType.Request
						op = New Request(dbApplication, dbReplication, m_config)
						report_string = "Request"
					Case Common.CommonModule.TOperType.Revision
						op = New Revision(dbApplication, dbReplication, m_config)
						report_string = "Revision"
					Case Common.CommonModule.TOperType.ReceivedDebitNote
						op = New DebitNote(dbApplication, dbReplication, m_config, True)
						report_string = "ReceivedDebitNote"
					Case Common.CommonModule.TOperType.ReceivedCreditNote
						op = New CreditNote(dbApplication, dbReplication, m_config, True)
						report_string = "ReceivedCreditNote"
					Case Else
						Throw New NotImplementedException()
				End Select

				' The account number serves as the document number when the receipt data is
				' fetched for printing.
				op.DocNumber = op_acct
				SetMDIStatus(op.GetResourceString("strGenerateDoc"))

				ds_print = (New DocumentsSource(op.DatabaseApplication, op.Config)).GetReceiptData(op.OperType, op.DocNumber)
				printer = New PrintCenter(ds_print, op.DatabaseApplication, op.Config)
				printer.Print(report_string, Common.CommonModule.PrintAndSendEmail.None)
				' A lot list is printed as a second report only when lots are enabled, lot
				' printing is on and the operation's options do not ignore lots.
				If op.Config.Lot AndAlso op.Config.PrintLot AndAlso (Not op.Options.IgnoreLots) Then
					printer.Print("LotList", Common.CommonModule.PrintAndSendEmail.None)
				End If
				' Setting printer and op to Nothing after disposing them keeps the Finally block
				' from disposing them a second time.
				printer.Dispose()
				printer = Nothing
				If TypeOf op Is IDisposable Then DirectCast(op, IDisposable).Dispose()
				op = Nothing
			Next

		Catch dbConnEx As DatabaseConnectionException
			MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
			ErrorReport.ShowError(dbConnEx, "DocumentManager.btnPrint_Click", String.Empty)
		Catch dbSpaceEx As DatabaseNoSpaceException
			MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
			ErrorReport.ShowError(dbSpaceEx, "DocumentManager.btnPrint_Click", String.Empty)
		Catch dbCorEx As DatabaseCorruptedException
			MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
			ErrorReport.ShowError(dbCorEx, "DocumentManager.btnPrint_Click", String.Empty)
		Catch ex As Exception
			ErrorReport.ShowError(ex, "DocumentManager.btnPrint_Click", String.Empty)
		Finally
			If printer IsNot Nothing Then printer.Dispose()
			If TypeOf op Is IDisposable Then DirectCast(op, IDisposable).Dispose()
			Busy(False)
		End Try
	End Sub
End Class
End Namespace
