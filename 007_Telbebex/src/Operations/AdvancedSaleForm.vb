' Shows the advanced sale form, hiding its receipt, barcode and VAT-price menu items and taking
' VAT data from the operation's OSS VAT view. New operation data gets the first row of that view.
' When invoicing is requested for an operation that is not deleted, it opens a tax document dialog
' for the sale and copies back the receipt-file flag.
Imports Telbebex.Common.CommonModule

Namespace Operations
Partial Class AdvancedSaleForm

#Region " Constructors "

    Public Sub New(ByVal opAdvanced As AdvancedSale)
        MyBase.New(opAdvanced)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region " Methods "

    Protected Overrides Sub OnOperationsFormLoad()
        MyBase.OnOperationsFormLoad()

        ' The options button is made visible in every state except Edit.
        If m_operation.OperState <> TOperationState.Edit Then
            btnOptions.Visible = True
        End If

        mnuPrintReceipt.Visible = False
        mnuPrintReceipt.Enabled = False
        mnuPrintReceipt.Checked = False
        mnuPrintBarcodes.Visible = False
        mnuCaluclatePriceByVAT.Visible = False
    End Sub

    Protected Overrides Sub SetSpecificOperationDataValues(ByRef opData As OperationData)
        ' Reads row 0 of the view under whatever filter it has; VATValue is the percent as a
        ' fraction, e.g. 20 becomes 0.2.
        opData.OSSVATName = CType(m_operation.OSSVATGroups.Item(0)("Name"), String)
        opData.OSSVATPercent = CType(m_operation.OSSVATGroups.Item(0)("VATPercent"), Double)
        opData.VATValue = CType(m_operation.OSSVATGroups.Item(0)("VATPercent"), Double) / 100
    End Sub

    Protected Overrides Function OSSVATDataSource() As System.Data.DataView
        ' Returns the operation's own view object, so a row filter set through the form also
        ' applies to the operation.
        Return m_operation.OSSVATGroups
    End Function

    Protected Overrides Sub SetPrintReceiptFlag()
        mustPrintReceipt = Nothing
    End Sub

    Protected Overrides Sub IssueInvoice()

        ' Either the checked menu option or the quick-invoice setting is enough to issue the
        ' invoice.
        If mnuOperInvoicePublish.Checked OrElse m_operation.Config.QuickInvoice Then

            If Not m_operation.IsOperationDeleted() Then

                Dim taxDoc As New TaxDocument(m_operation.DatabaseApplication, m_operation.DatabaseReplication, m_operation.Config, TOperType.AdvancedSale)
                Dim details As New TaxDocument.DocumentDetails
                    With details
                        .Acct = m_operation.DocNumber
                        .OperType = TOperType.AdvancedSale
                        .PartnerID = m_operation.PartnerID
                        ' The payment type comes from the first payment row whose Mode is 1.
                        .PaymentTypeID = CType(m_operation.Payment.PaymentTable.Select("Mode = 1")(0).Item("Type"), Integer)
                        .DealPlace = String.Empty
                        .Description = String.Empty
                        .EGN = String.Empty
                        .ExternalInvoiceNo = String.Empty
                        .Number = String.Empty
                        .Provider = String.Empty
                        .Reason = String.Empty
                        .Recipient = String.Empty
                        .PaymentTypeName = String.Empty
                        .Type = TDocumentType.Invoice
                    End With
                taxDoc.Details = details

                Dim newTaxDocForm As New TaxDocumentForm(taxDoc)
                ' ShowDialog blocks until the dialog closes, so PrintBonFile is read only after
                ' the user is done with it.
                newTaxDocForm.ShowDialog()

                ' The value of DocumentBonPrinted should be taken for file buf is used in printing form
                m_operation.BONCreated = taxDoc.PrintBonFile

                newTaxDocForm.Dispose()

                taxDoc.Dispose()

            End If
        End If

    End Sub

#End Region

End Class
End Namespace
