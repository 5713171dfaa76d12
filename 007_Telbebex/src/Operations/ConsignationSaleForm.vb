' Edits a sale from an existing consignation, where only quantities, measures and notes may
' change. Partner and object are fixed. Navigation buttons are hidden for annulment and mobile
' synchronization, and those two types get a reduced options menu with auto-fill and receipt
' printing. Moving to another document loads the chosen consignation into the same operation.
' Issuing an invoice opens a tax document, or a delivery invoice for non-Russian mobile
' synchronization. A BON file produced by that step, together with the print-receipt flag, decides
' whether a cash receipt is printed.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Operations
Imports System.Data
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Operations
Public Class ConsignationSaleForm
    Inherits Telbebex.Operations.OperationsForm

    Private m_consignSale As ConsignationSale

    Public Sub New(ByVal op As ConsignationSale)
        MyBase.New(op)
        InitializeComponent()

        m_consignSale = op
    End Sub

    Private Sub ConsignationSaleForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        InitConsignationSaleControls()
    End Sub

    Private Sub InitConsignationSaleControls()
        tbPartner.Enabled = False
        tbObject.Enabled = False
        ' Document navigation is hidden for annulment and mobile synchronization. The options
        ' button is shown in exactly those two cases.
        btnDocLast.Visible = (m_consignSale.OperType <> TOperType.ConsignationAnnulate) AndAlso (m_consignSale.OperType <> TOperType.MobileSynchronization)
        btnDocNext.Visible = m_consignSale.OperType <> TOperType.ConsignationAnnulate AndAlso (m_consignSale.OperType <> TOperType.MobileSynchronization)
        btnDocFirst.Visible = m_consignSale.OperType <> TOperType.ConsignationAnnulate AndAlso (m_consignSale.OperType <> TOperType.MobileSynchronization)
        btnDocPrevious.Visible = m_consignSale.OperType <> TOperType.ConsignationAnnulate AndAlso (m_consignSale.OperType <> TOperType.MobileSynchronization)

        btnOptions.Visible = (m_consignSale.OperType = TOperType.ConsignationAnnulate) OrElse _
                             (m_consignSale.OperType = TOperType.MobileSynchronization)
        If btnOptions.Visible Then
            ' Every options item is hidden first, so only auto-fill and print receipt remain. Each
            ' is enabled by its own permission, and print receipt also needs PrintToFP. Index 0
            ' moves print receipt to the top.
            For Each mi As MIMenuItem In mnuOptionsContext.MenuItems
                mi.Visible = False
            Next
            mnuAutoFillQuantities.Visible = True
            mnuAutoFillQuantities.Enabled = (Security.UserSecurity.Security.GetControlSetting("mnuOperConsignation" & mnuAutoFillQuantities.Name) = PermisionType.Available)
            mnuPrintReceipt.Visible = True
            mnuPrintReceipt.Enabled = m_operation.Config.PrintToFP AndAlso (Security.UserSecurity.Security.GetControlSetting("mnuOperSales" & mnuPrintReceipt.Name) = PermisionType.Available)
            mnuPrintReceipt.Index = 0
        End If
        dgView.AllowNewRow = False
        dgView.ReadOnly = False
        For Each column As DataGridViewColumn In dgView.Columns
            ' Columns whose DataPropertyName is Nothing are left as they are. Every other column
            ' except Measure, Quantity and Note becomes read-only.
            If column.DataPropertyName IsNot Nothing AndAlso column.DataPropertyName <> "Measure" _
                                                     AndAlso column.DataPropertyName <> "Quantity" _
                                                     AndAlso column.DataPropertyName <> "Note" Then
                column.ReadOnly = True
            End If
        Next
        If isLotActive Then
            dgLots.ReadOnly = m_consignSale.Options.ReadOnlyLots
        End If
    End Sub

    Private Sub mnuAutoFillQuantities_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAutoFillQuantities.Click
        ' Only rows whose quantity is zero are filled from the consigned quantity. A row with 0
        ' and ConsigQuantity 5 becomes 5, while a row already at 2 keeps 2.
        For Each r As DataGridViewRow In dgView.Rows
            If CDbl(r.Cells("Quantity").Value) = 0 Then
                r.Cells("Quantity").Value = r.Cells("ConsigQuantity").Value
            End If
        Next
    End Sub

    Protected Overrides Sub PaintData(ByVal e As DataGridViewCellFormattingEventArgs)
        If TypeOf dgView.Rows(e.RowIndex).DataBoundItem Is DataRowView Then
            Dim item As DataRowView = dgView.Rows(e.RowIndex).DataBoundItem
            ' The tooltip is cleared on each format pass, so a warning disappears once the
            ' quantity is corrected.
            dgView.Rows(e.RowIndex).Cells("Quantity").ToolTipText = String.Empty
            If CBool(item("PaintDuplicate")) Then
                If dgView.Columns.Contains("Name") AndAlso (e.ColumnIndex = dgView.Columns("Name").Index) Then
                    e.CellStyle.ForeColor = Color.Red
                End If
            End If
            ' Outside edit mode, with the PaintQtty option on, a quantity above the consigned one
            ' is painted red and explained in the tooltip. For example, 7 against 5 is flagged,
            ' while 5 against 5 is not.
            If (e.ColumnIndex = dgView.Columns("Quantity").Index) Then
                If m_operation.OperState <> TOperationState.Edit AndAlso m_operation.Options.PaintQtty AndAlso _
                   CDbl(item("Quantity")) > CDbl(item("ConsigQuantity")) Then
                    e.CellStyle.ForeColor = Color.Red
                    dgView.Rows(e.RowIndex).Cells("Quantity").ToolTipText = _
                            String.Format(m_operation.GetResourceString("strInvalidEnoughQtty"), item("Name"))
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub GoToNextDocument(ByVal nextDocNumber As Integer)
        Select Case m_consignSale.OperState
            Case TOperationState.New, TOperationState.Edit, TOperationState.View
                Busy(True)
                ' A number of -1 or lower loads nothing. Otherwise the consignation is loaded, the
                ' header fields are refilled and the caption is rebuilt for the new document.
                If nextDocNumber > -1 Then
                    m_consignSale.ConsignationDocNumber = nextDocNumber
                    m_consignSale.LoadConsignation(m_consignSale.ConsignationDocNumber)
                    FillOperationFields()
                    ' The goods of the consignment's location, as a location chosen in its field loads them.
                    LoadGoods(False)
                    lblCaption.Text = m_operation.GetCaptionText
                End If
            Case Else
                MyBase.GoToNextDocument(nextDocNumber)
        End Select
    End Sub

    Protected Overrides Sub FocusOnDataGridView()
        ' A header field's Leave as an edit in the grid ends (Mono passes the focus through it) keeps the cell the user is on.
        If ActiveControl Is dgView AndAlso dgView.CurrentCell IsNot Nothing Then Return
        ' Outside that case, focus goes to the first row's Quantity cell in edit mode, which needs
        ' at least one row in the grid.
        dgView.Focus()
        dgView.CurrentCell = dgView.Rows(0).Cells("Quantity")
        dgView.CurrentCell.Selected = True
        dgView.BeginEdit(False)
    End Sub

    Protected Overrides Sub IssueInvoice()
        ' Runs only with QuickInvoice on and for an operation that has not been deleted.
        If m_operation.Config.QuickInvoice AndAlso (Not m_operation.IsOperationDeleted) Then
            If m_operation.OperType = TOperType.MobileSynchronization Then
                ' Mobile synchronization outside Russia uses the delivery invoice form. In Russia
                ' it uses a tax document limited to this single account.
                If m_operation.Config.Country <> TCountry.Russia Then
                    Dim query As New InvoiceDeliveryForm(m_operation.DatabaseApplication, m_operation.OperType, CLng(m_operation.DocNumber), m_operation.PartnerID, m_operation.Config, False)
                    query.ShowDialog()
                    query.Dispose()
                Else
                    Dim consignSaleDoc As New TaxDocument(m_operation.DatabaseApplication, m_operation.DatabaseReplication, m_operation.Config, m_operation.OperType)
                    Dim consignSaleDet As New TaxDocument.DocumentDetails
                    consignSaleDet.Acct = m_operation.DocNumber
                    consignSaleDet.OperType = m_operation.OperType
                    consignSaleDet.PartnerID = m_operation.PartnerID

                    consignSaleDoc.Details = consignSaleDet
                    Dim doc As New SelectedAccountDetails
                    doc.OperType = m_operation.OperType
                    doc.PartnerID = m_operation.PartnerID
                    doc.Acct = m_operation.DocNumber
                    consignSaleDoc.Accounts = New SelectedAccountDetails() {doc}

                    Dim invoiceForm As New TaxDocumentForm(consignSaleDoc)
                    invoiceForm.ShowDialog()
                    consignSaleDoc.Dispose()
                    invoiceForm.Dispose()
                End If
            Else
                ' Other types use a ConsignationAccounting tax document, with all text details
                ' blank and PaymentTypeID set to 1.
                Dim consignSaleDoc As New TaxDocument(m_operation.DatabaseApplication, _
                                                      m_operation.DatabaseReplication, m_operation.Config, TOperType.ConsignationAccounting)
                Dim consignSaleDet As New TaxDocument.DocumentDetails
                consignSaleDet.Acct = m_operation.DocNumber
                consignSaleDet.OperType = m_operation.OperType
                consignSaleDet.PartnerID = m_operation.PartnerID
                consignSaleDet.DealPlace = String.Empty
                consignSaleDet.Description = String.Empty
                consignSaleDet.EGN = String.Empty
                consignSaleDet.ExternalInvoiceNo = String.Empty
                consignSaleDet.Number = String.Empty
                consignSaleDet.Provider = String.Empty
                consignSaleDet.Reason = String.Empty
                consignSaleDet.Recipient = String.Empty
                consignSaleDet.PaymentTypeID = 1
                consignSaleDet.PaymentTypeName = String.Empty

                consignSaleDoc.Details = consignSaleDet
                Dim invoiceForm As New TaxDocumentForm(consignSaleDoc)
                invoiceForm.ShowDialog()
                ' Read after the dialog closes. RequestPrintCashReceipt checks this flag to skip
                ' the cash receipt when a BON file was printed.
                m_consignSale.BONCreated = consignSaleDoc.PrintBonFile
                invoiceForm.Dispose()
                consignSaleDoc.Dispose()
            End If


        End If
    End Sub

    ''' <summary>
    ''' Mobile synchronization leaves the nullable flag as Nothing. Other types take the menu's
    ''' check state, or False when there is no menu item.
    ''' </summary>
    Protected Overrides Sub SetPrintReceiptFlag()
        If m_operation.OperType = TOperType.MobileSynchronization Then
            mustPrintReceipt = Nothing
        Else
            mustPrintReceipt = False
            If mnuPrintReceipt IsNot Nothing Then
                mustPrintReceipt = mnuPrintReceipt.Checked
            End If
        End If
    End Sub

    Protected Overrides Sub RequestPrintCashReceipt()
        ' Prints only for types other than mobile synchronization, when no BON file was created
        ' and the flag is True. GetValueOrDefault treats Nothing as False.
        If m_operation.OperType <> TOperType.MobileSynchronization AndAlso _
           (Not m_consignSale.BONCreated AndAlso mustPrintReceipt.GetValueOrDefault) Then
            PrintCashReceipt()
        End If
    End Sub

End Class
End Namespace
