' Drives the dialog for credit and debit notes. The operation is passed to the base form. On load
' it sets the receipt and VAT menu items from the country, the configuration and the user's
' permissions. SetPrintReceiptFlag copies the receipt item's check state into mustPrintReceipt,
' which RequestPrintCashReceipt later reads. IssueInvoice fills a TaxDocument, shows it in a
' TaxDocumentForm and stores the result back on the operation.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Resources

Namespace Operations
Public Class DebitCreditNoteForm
    ''' <summary>
    ''' Creates a new form with appearance depending on the specified operation.
    ''' </summary>
    ''' <param name="opNote">DebitCreditNote operation</param>
    Public Sub New(ByVal opNote As operations)
        MyBase.new(opNote)

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Sets the default value of printing action for the form buttons. 
    ''' </summary>
    Protected Overrides Sub SetPrintAction()
        printAction = PrintAction.Print
    End Sub

    Protected Overrides Sub OnOperationsFormLoad()
        MyBase.OnOperationsFormLoad()

        ' Menu setup is skipped when there is no operation or it is only being viewed, so
        ' read-only documents keep the designer defaults.
        If m_operation IsNot Nothing AndAlso m_operation.OperState <> TOperationState.View Then
            btnOptions.Visible = True
            ' The permission key is "mnuOperSales" plus the control name, so these items follow
            ' the same permission settings as in sales.
            mnuPrintReceipt.Enabled = m_operation.Config.PrintToFP AndAlso Security.UserSecurity.Security.GetControlSetting("mnuOperSales" & mnuPrintReceipt.Name) = PermisionType.Available
            mnuSendDocByEMail.Visible = False

            ' In Bulgaria a credit note offers the receipt item unchecked. A debit note under
            ' regulation 18 forces it checked and locks it. All other countries hide and disable
            ' the item.
            If (m_operation.Config.Country = TCountry.Bulgaria) Then
                If (m_operation.OperType = TOperType.CreditNote) Then
                    mnuPrintReceipt.Visible = True
                    mnuPrintReceipt.Text = "Издаване на Сторно бон"
                    mnuPrintReceipt.Checked = False
                End If

                If m_operation.Config.isRegulation18 AndAlso m_operation.OperType = TOperType.DebitNote Then
                    mnuPrintReceipt.Checked = True
                    mnuPrintReceipt.Enabled = False
                End If
            Else
                mnuPrintReceipt.Enabled = False
                mnuPrintReceipt.Visible = False
            End If

            mnuIncludeVAT.Enabled = m_operation.Config.VATRegistration AndAlso Security.UserSecurity.Security.GetControlSetting("mnuOperSales" & mnuIncludeVAT.Name) = PermisionType.Available
            ' A disabled VAT item is also unchecked, so a user without VAT registration or
            ' permission can't keep VAT included.
            If Not mnuIncludeVAT.Enabled Then
                mnuIncludeVAT.Checked = False
            End If

            If (m_operation.Config.Country = TCountry.Romania AndAlso mnuPrintReceipt.Enabled) Then
                mnuPrintReceipt.Enabled = False
                mnuPrintReceipt.Visible = False
            End If
        End If
    End Sub

    Protected Overrides Sub IssueInvoice()
        Using fiscal As New TaxDocument(m_operation.DatabaseApplication, m_operation.DatabaseReplication, m_operation.Config, m_operation.OperType)
            Dim details As TaxDocument.DocumentDetails = Nothing
            details.Acct = m_operation.DocNumber
            details.OperType = m_operation.OperType
            details.PartnerID = m_operation.PartnerID
            ' Uses the type of the first payment row with Mode = 1. If there is no such row,
            ' indexing with (0) throws.
            details.PaymentTypeID = CType(m_operation.Payment.PaymentTable.Select("Mode = 1")(0)("Type"), Integer)
            details.DealPlace = String.Empty
            details.Description = String.Empty
            details.EGN = String.Empty
            details.ExternalInvoiceNo = String.Empty
            details.Number = String.Empty
            details.Provider = String.Empty
            details.Reason = String.Empty
            details.Recipient = String.Empty
            details.PaymentTypeName = String.Empty
            fiscal.Details = details

            Using frmFiscalInvoice As New TaxDocumentForm(fiscal)
                ' For credit and debit notes under regulation 18, the tax document form is told
                ' not to commit its transaction.
                frmFiscalInvoice.IsCommitTransaction = Not (m_operation.Config.isRegulation18 AndAlso (m_operation.OperType = TOperType.CreditNote OrElse m_operation.OperType = TOperType.DebitNote))
                frmFiscalInvoice.ShowDialog()
            End Using

            ' Read after the dialog closes, so BONCreated reflects whatever the tax form produced.
            m_operation.BONCreated = fiscal.PrintBonFile
        End Using
    End Sub

    Protected Overrides Sub RequestPrintCashReceipt()
        ' Printing needs both Bulgaria and a flag set earlier by SetPrintReceiptFlag.
        If m_operation.Config.Country = TCountry.Bulgaria AndAlso mustPrintReceipt = True Then
            PrintCashReceipt()
        End If
    End Sub

    Protected Overrides Sub SetPrintReceiptFlag()
        If m_operation.Config.Country = TCountry.Bulgaria Then
            ' In Bulgaria, other operation types leave mustPrintReceipt unchanged.
            If m_operation.OperType = TOperType.CreditNote Or m_operation.OperType = TOperType.DebitNote Then
                mustPrintReceipt = mnuPrintReceipt.Checked
            End If
        Else
            mustPrintReceipt = Nothing
        End If
    End Sub


End Class
End Namespace
