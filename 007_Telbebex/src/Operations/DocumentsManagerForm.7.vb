' Drives the action buttons and the invoice and quick-transformation commands of the documents
' manager form, working from the operations currently held in m_SelectedOperations.
' ChangeButtonsState enables each button from the user's permission settings, the type of the
' first selected operation and how many are selected. The invoice handler first checks that every
' selected operation still exists. It then opens one tax-document dialog per distinct invoice
' number: either a new invoice covering all selected operations that have no invoice yet, or a
' reprint of an existing one. The transform handler passes the first selected operation to a quick
' transformation form.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.CommonModule.TOperType
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Reports
Imports Telbebex.Security
Imports Telbebex.Setup
Imports System.ComponentModel

Namespace Operations
Partial Class DocumentsManagerForm
    Inherits MIForm

#Region "Private variables"

#End Region

#Region "Controls"
#End Region

#Region "UI Routines"

    ''' <summary>
    ''' Copies stored fill weights onto the item grid columns by column name; columns without a
    ''' stored entry keep their current FillWeight.
    ''' </summary>
    Private Sub SetItemsColumnsWeights()
        For Each col As DataGridViewColumn In dgvItems.Columns
            If (itemsColumnsWidthCollection.ContainsKey(col.Name)) Then _
                col.FillWeight = CSng(itemsColumnsWidthCollection(col.Name))
        Next
    End Sub

    ''' <summary>
    ''' On an empty grid nothing happens; otherwise the selection is reduced to row 0 and the grid
    ''' scrolls back to the top so that row is visible.
    ''' </summary>
    Private Sub SelectFirstOperationRow()
        If dgvOperations.Rows.Count > 0 Then
            dgvOperations.ClearSelection()
            dgvOperations.Rows(0).Selected = True
            dgvOperations.FirstDisplayedScrollingRowIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Recomputes every action button from the current selection. Edit, delete and transform need
    ''' exactly one selected operation, while print depends only on the permission for the operation
    ''' type. Invoice and payment need one partner for sales and deliveries, and a single selection
    ''' for notes and revisions.
    ''' </summary>
    Private Sub ChangeButtonsState()
        Dim enableEditPrint As Boolean = m_SelectedOperations.Count = 1
        ' The invoice, payment and transform permissions are read once and cached as Booleans in
        ' the button Tags; later calls reuse the cached value through CBool.
        If btnInvoice.Tag Is Nothing Then btnInvoice.Tag = UserSecurity.Security.GetControlSetting("mnuOperInvoicePublish") = PermisionType.Available
        If btnPayment.Tag Is Nothing Then btnPayment.Tag = UserSecurity.Security.GetControlSetting("mnuEditPaysbtnPay") = PermisionType.Available
        If btnTransform.Tag Is Nothing Then btnTransform.Tag = UserSecurity.Security.GetControlSetting("mnuOpenDocQuickTransformation") = PermisionType.Available
        ' Layout of the button panel is suspended so the many Enabled changes cause a single
        ' relayout at ResumeLayout.
        flpButtons.SuspendLayout()
        If m_SelectedOperations.Count = 0 Then
            btnInvoice.Enabled = False
            btnPayment.Enabled = False
            btnEdit.Enabled = False
            btnDelete.Enabled = False
            btnPrint.Enabled = False
            btnTransform.Enabled = False
        End If
        If m_SelectedOperations.Count >= 1 Then
            Dim isPartnerSame As Boolean = CheckSinglePartner()
            ' Only the first selected operation's type decides which rules apply, even when
            ' several operations are selected.
            Select Case m_SelectedOperations(0).OperType
                Case TOperType.Delivery
                    btnInvoice.Enabled = False
                    ' For deliveries and sales a multi-selection is allowed for payment, but only
                    ' when every selected operation has the same partner.
                    btnPayment.Enabled = CBool(btnPayment.Tag) AndAlso isPartnerSame
                    btnEdit.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsDelivery") = PermisionType.Available AndAlso enableEditPrint
                    btnDelete.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsDelivery") = PermisionType.Available AndAlso enableEditPrint
                    btnPrint.Enabled = UserSecurity.Security.GetControlSetting("mnuEditPrintAgainDelivery") = PermisionType.Available
                Case TOperType.Sale
                    btnInvoice.Enabled = CBool(btnInvoice.Tag) AndAlso isPartnerSame
                    btnPayment.Enabled = CBool(btnPayment.Tag) AndAlso isPartnerSame
                    btnEdit.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsSale") = PermisionType.Available AndAlso enableEditPrint
                    btnDelete.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsSale") = PermisionType.Available AndAlso enableEditPrint
                    btnPrint.Enabled = UserSecurity.Security.GetControlSetting("mnuEditPrintAgainSale") = PermisionType.Available
                Case TOperType.DebitNote
                    ' Debit and credit notes allow invoice and payment for a single selected
                    ' operation only, and cannot be reprinted from here.
                    btnInvoice.Enabled = CBool(btnInvoice.Tag) AndAlso enableEditPrint
                    btnPayment.Enabled = CBool(btnPayment.Tag) AndAlso enableEditPrint
                    btnEdit.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsDebitNotes") = PermisionType.Available AndAlso enableEditPrint
                    btnDelete.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsDebitNotes") = PermisionType.Available AndAlso enableEditPrint
                    btnPrint.Enabled = False
                Case TOperType.CreditNote
                    btnInvoice.Enabled = CBool(btnInvoice.Tag) AndAlso enableEditPrint
                    btnPayment.Enabled = CBool(btnPayment.Tag) AndAlso enableEditPrint
                    btnEdit.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsCreditNotes") = PermisionType.Available AndAlso enableEditPrint
                    btnDelete.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsCreditNotes") = PermisionType.Available AndAlso enableEditPrint
                    btnPrint.Enabled = False
                Case TOperType.Revision
                    btnInvoice.Enabled = False
                    btnPayment.Enabled = CBool(btnPayment.Tag) AndAlso enableEditPrint
                    btnEdit.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsRevision") = PermisionType.Available AndAlso enableEditPrint
                    btnDelete.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsRevision") = PermisionType.Available AndAlso enableEditPrint
                    btnPrint.Enabled = UserSecurity.Security.GetControlSetting("mnuEditPrintAgainInspection") = PermisionType.Available
                Case TOperType.Waste
                    btnInvoice.Enabled = False
                    btnPayment.Enabled = False
                    btnEdit.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsWaste") = PermisionType.Available AndAlso enableEditPrint
                    btnDelete.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsWaste") = PermisionType.Available AndAlso enableEditPrint
                    btnPrint.Enabled = UserSecurity.Security.GetControlSetting("mnuEditPrintAgainWaste") = PermisionType.Available
                Case TOperType.WriteOut
                    btnInvoice.Enabled = False
                    btnPayment.Enabled = False
                    btnEdit.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsWriteOut") = PermisionType.Available AndAlso enableEditPrint
                    btnDelete.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsWriteOut") = PermisionType.Available AndAlso enableEditPrint
                    btnPrint.Enabled = UserSecurity.Security.GetControlSetting("mnuEditPrintAgainWriteOut") = PermisionType.Available
                Case TOperType.Order
                    btnInvoice.Enabled = False
                    btnPayment.Enabled = False
                    btnEdit.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsOrders") = PermisionType.Available AndAlso enableEditPrint
                    btnDelete.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsOrders") = PermisionType.Available AndAlso enableEditPrint
                    btnPrint.Enabled = UserSecurity.Security.GetControlSetting("mnuEditPrintAgainOrders") = PermisionType.Available
                Case TOperType.Offer
                    btnInvoice.Enabled = False
                    btnPayment.Enabled = False
                    btnEdit.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsOffers") = PermisionType.Available AndAlso enableEditPrint
                    btnDelete.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsOffers") = PermisionType.Available AndAlso enableEditPrint
                    btnPrint.Enabled = UserSecurity.Security.GetControlSetting("mnuEditPrintAgainOffers") = PermisionType.Available
                Case TOperType.ProformaInvoice
                    btnInvoice.Enabled = False
                    btnPayment.Enabled = False
                    btnEdit.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsProforms") = PermisionType.Available AndAlso enableEditPrint
                    btnDelete.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsProforms") = PermisionType.Available AndAlso enableEditPrint
                    btnPrint.Enabled = UserSecurity.Security.GetControlSetting("mnuEditPrintAgainProforms") = PermisionType.Available
                Case TOperType.Request
                    btnInvoice.Enabled = False
                    btnPayment.Enabled = False
                    btnEdit.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsRequests") = PermisionType.Available AndAlso enableEditPrint
                    btnDelete.Enabled = UserSecurity.Security.GetControlSetting("mnuEditDocsRequests") = PermisionType.Available AndAlso enableEditPrint
                    btnPrint.Enabled = UserSecurity.Security.GetControlSetting("mnuEditPrintAgainRequests") = PermisionType.Available
                Case Else
                    ' Disable operation specific actions
                    btnInvoice.Enabled = False
                    btnPayment.Enabled = False
                    btnEdit.Enabled = False
                    btnDelete.Enabled = False
                    btnPrint.Enabled = False
            End Select
            ' Transform is evaluated outside the Select Case, so it follows only the cached
            ' permission and the single-selection rule for every operation type.
            btnTransform.Enabled = CBool(btnTransform.Tag) AndAlso enableEditPrint
        End If
        flpButtons.ResumeLayout()
    End Sub

    'Checks if the partner is same for all seceted operations
    Private Function CheckSinglePartner() As Boolean
        ' Compares every selected operation with the partner of the first one and returns False at
        ' the first difference. The caller only invokes it when at least one operation is
        ' selected, because element 0 is read unconditionally.
        Dim result As Boolean = True
        Dim partnerID As Integer = m_SelectedOperations(0).PartnerID
        For Each obj As OperationResultInfo In m_SelectedOperations
            If obj.PartnerID <> partnerID Then Return False
        Next
        Return result
    End Function

#End Region

#Region "Invoice"
    ''' <summary>
    ''' Opens an invoice dialog for the selection. The handler stops without showing anything if any
    ''' selected operation no longer exists.
    ''' </summary>
    Private Sub btnInvoice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInvoice.Click
        If m_SelectedOperations.Count = 0 Then Return

        For Each operationInfo As OperationResultInfo In m_SelectedOperations
            If Not OperationExists(operationInfo.OperType, operationInfo.Acct) Then Return
        Next operationInfo

        ' Sort operations by invoice number
        m_SelectedOperations.Sort(Function(x, y)
                                      Dim xInvoice As Long
                                      Dim yInvoice As Long
                                      If Long.TryParse(x.InvoiceNumber, xInvoice) AndAlso
                                         Long.TryParse(y.InvoiceNumber, yInvoice) Then
                                          Return xInvoice.CompareTo(yInvoice)
                                      Else
                                          Return String.Compare(x.InvoiceNumber, y.InvoiceNumber)
                                      End If
                                  End Function)

        ' The "-1" start value makes the first operation always differ. After that, only the first
        ' operation of each run of equal invoice numbers opens a dialog, so operations sharing a
        ' number are handled once.
        Dim invoiceNumber As String = "-1"
        For Each operationInfo As OperationResultInfo In m_SelectedOperations
            Dim docs As TaxDocument
            Dim docDetails As New TaxDocument.DocumentDetails
            Dim invoiceForm As TaxDocumentForm
            Dim index As Integer = 0

            ' Example: sorted numbers "", "", "12", "12" produce two dialogs. The first "" builds
            ' a new invoice that already includes both uninvoiced operations. The first "12"
            ' reprints invoice 12.
            If invoiceNumber <> operationInfo.InvoiceNumber Then
                invoiceNumber = operationInfo.InvoiceNumber

                docs = New TaxDocument(dbApplication, dbReplication, m_config, operationInfo.OperType)
                invoiceForm = New TaxDocumentForm(docs)

                ' Set existing invoice  
                docDetails.Number = GetExistingInvoice(operationInfo.Acct, operationInfo.OperType)
                If String.IsNullOrEmpty(docDetails.Number) Then
                    ' New invoice
                    docs.Accounts = New SelectedAccountDetails(0) {}
                    docDetails.Acct = operationInfo.Acct
                    docDetails.Accts = New List(Of Long)

                    ' Collects every selected operation still lacking an invoice number, not just
                    ' the current one. Their accounts go into docs.Accounts and docDetails.Accts,
                    ' so one invoice covers all of them.
                    For Each _operationInfo In m_SelectedOperations
                        If Not String.IsNullOrEmpty(_operationInfo.InvoiceNumber) Then Continue For

                        ReDim Preserve docs.Accounts(index)
                        docDetails.Accts.Add(_operationInfo.Acct)
                        docs.Accounts(index) = New SelectedAccountDetails With
                            {
                                .Acct = _operationInfo.Acct,
                                .OperType = _operationInfo.OperType,
                                .PartnerID = _operationInfo.PartnerID
                            }
                        index += 1
                    Next
                    docDetails.OperType = operationInfo.OperType
                    docDetails.PartnerID = operationInfo.PartnerID
                    ' The payment type defaults from the latest outgoing payment recorded for the
                    ' current operation's account.
                    docDetails.PaymentTypeID = GetPaymentTypeID(docDetails)
                    docs.Details = docDetails

                    ' The form built before the accounts and details were filled is discarded and
                    ' rebuilt from the completed document, marked as a new print.
                    invoiceForm.Dispose()
                    invoiceForm = New TaxDocumentForm(docs) With {.PrintAgain = False}
                Else
                    ' Invoice reprint
                    Select Case operationInfo.OperType
                        Case TOperType.DebitNote
                            docs.FillPrintDetails(docDetails.Number, TDocumentType.DebitNote)
                        Case TOperType.CreditNote
                            docs.FillPrintDetails(docDetails.Number, TDocumentType.CreditNote)
                        Case TOperType.Invoice
                            docs.FillPrintDetails(docDetails.Number, TDocumentType.Invoice)
                        Case Else
                            docs.FillPrintDetails(docDetails.Number, TDocumentType.Invoice)
                    End Select
                    invoiceForm.PrintAgain = True
                End If

                ' The dialog is modal, so the next invoice group is not processed until this one
                ' closes. The form and document are disposed after each group.
                invoiceForm.ShowDialog()
                invoiceForm.Dispose()
                invoiceForm = Nothing

                docs.Dispose()
                docs = Nothing
            End If
        Next
    End Sub

    ''' <summary>
    ''' Looks up the invoice number stored for an operation type and account using positional
    ''' parameters, and returns an empty string when the query yields Nothing.
    ''' </summary>
    Private Function GetExistingInvoice(ByVal acct As Integer, ByVal opertype As TOperType) As String
        Dim invoiceNumber As Object = dbReplication.ExecuteScalar(
            "SELECT InvoiceNumber FROM documents WHERE OperType = ? AND Acct = ?", CInt(opertype), acct)
        If invoiceNumber Is Nothing Then invoiceNumber = String.Empty
        Return invoiceNumber.ToString()
    End Function

    ''' <summary>
    ''' Reads the payment type of the most recent outgoing payment for the document's account and
    ''' operation type.
    ''' </summary>
    Private Function GetPaymentTypeID(docDetails As TaxDocument.DocumentDetails) As Integer
        Try
            Dim sqlClause As String = String.Empty
            Dim mysqlClause As String = String.Empty
            ' The row limit is written per dialect. MySQL gets a trailing LIMIT 1, other databases
            ' get TOP 1 after SELECT, and the unused placeholder stays empty.
            If dbApplication.DatabaseType = Data.Database.DatabaseTypes.MySql Then
                mysqlClause = " LIMIT 1"
            Else
                sqlClause = " TOP 1"
            End If
            Dim sql As String =
                String.Format("SELECT{0} Type FROM payments WHERE Acct = ? AND OperType = ? AND Mode = ? " &
                              "ORDER BY UserRealTime DESC{1}",
                              sqlClause, mysqlClause)
            ' Any exception from the query or from the integer conversion falls through to the
            ' Catch block below.
            Return CInt(dbApplication.ExecuteScalar(sql, docDetails.Acct, CInt(docDetails.OperType), CInt(Nomenclatures.PaymentMode.pmOut)))
        Catch ex As Exception
            ' The error is logged and a fixed fallback is returned, so the invoice dialog still
            ' opens.
            WriteError(ex, "mdiShell.GetPaymentTypeID")
            ' The cash payment type (paymenttypes ID 1, as the imports of ImportExportOperations take it).
            Return 1
        End Try
    End Function
#End Region

#Region "QuickTransformation"

    ''' <summary>
    ''' Starts a quick transformation from the first selected operation, after confirming every
    ''' selected operation still exists.
    ''' </summary>
    Private Sub btnTransform_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTransform.Click
        If m_SelectedOperations.Count = 0 Then Return

        For Each operationInfo As OperationResultInfo In m_SelectedOperations
            If Not OperationExists(operationInfo.OperType, operationInfo.Acct) Then Return
        Next operationInfo

        Dim transformationForm As New QuickTransformationForm(dbApplication, m_config)
        ' Only the first operation's type and account are passed to the form, even when several
        ' operations are selected.
        transformationForm.SourceOperType = CInt(m_SelectedOperations(0).OperType)
        transformationForm.SetDocNumber = m_SelectedOperations(0).Acct.ToString
        ' The configured form is handed to TransformDocument, which takes over showing it.
        TransformDocument(CType(transformationForm, MIForm))
    End Sub

#End Region

End Class
End Namespace
