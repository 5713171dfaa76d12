Imports Telbebex.Common.CommonModule

Namespace Operations

    ''' <summary>
    ''' The stock documents of the main window: one menu entry per document, each opening a new
    ''' document of its kind in its form, as the documents manager opens them (a new model on the
    ''' main window's databases and configuration, then its form as an MDI child).
    ''' </summary>
    Public Module StockDocumentJobs

        ''' <summary>The makers of the documents that import jobs open, by their type (NewDocumentForm).</summary>
        Private ReadOnly m_makers As New Dictionary(Of TOperType, Func(Of Form))

        ''' <summary>Adds the "Documents" menu with the stock documents to the main window.</summary>
        Public Function AddStockDocumentJobs(ByVal main As MainForm) As ToolStripMenuItem
            Dim menu As New ToolStripMenuItem("&Documents")
            main.MainMenuStrip.Items.Add(menu)

            AddDocumentJob(main, menu, "Sale", TOperType.Sale, Function() New SaleForm(New Sale(main.DatabaseApplication, main.DatabaseReplication, main.Config, TOperType.Sale)))
            AddDocumentJob(main, menu, "Delivery", TOperType.Delivery, Function() New DeliveryForm(New Delivery(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Advanced purchase", Function() New AdvancedPurchaseForm(New AdvancedPurchase(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            AddDocumentJob(main, menu, "Transfer", TOperType.Transfer, Function() New TransferForm(New Transfer(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            AddEditJob(main, menu, "Edit delivery", DocumentType.EditDelivery, Function(acct) Edited(New Delivery(main.DatabaseApplication, main.DatabaseReplication, main.Config), acct, Function(document) New DeliveryForm(document)))
            AddEditJob(main, menu, "Edit transfer", DocumentType.EditTransfer, Function(acct) Edited(New Transfer(main.DatabaseApplication, main.DatabaseReplication, main.Config), acct, Function(document) New TransferForm(document)))
            AddDocumentJob(main, menu, "Waste", TOperType.Waste, Function() New WasteForm(New Waste(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            AddDocumentJob(main, menu, "Write-off", TOperType.WriteOut, Function() New WriteOffForm(New WriteOff(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            AddDocumentJob(main, menu, "Revision", TOperType.Revision, Function() New RevisionForm(New Revision(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            menu.DropDownItems.Add(New ToolStripSeparator)
            AddDocumentJob(main, menu, "Order", TOperType.Order, Function() New OrderForm(New Order(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            AddDocumentJob(main, menu, "Offer", TOperType.Offer, Function() New OfferForm(New Offer(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            AddDocumentJob(main, menu, "Proforma invoice", TOperType.ProformaInvoice, Function() New ProformInvoiceForm(New ProformInvoice(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            AddDocumentJob(main, menu, "Request", TOperType.Request, Function() New RequestForm(New Request(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            menu.DropDownItems.Add(New ToolStripSeparator)
            main.AddJob(menu, "Debit note", Function() New DebitCreditNoteForm(New DebitNote(main.DatabaseApplication, main.DatabaseReplication, main.Config, True)))
            main.AddJob(menu, "Credit note", Function() New DebitCreditNoteForm(New CreditNote(main.DatabaseApplication, main.DatabaseReplication, main.Config, False)))
            main.AddJob(menu, "Advanced credit note", Function() New AdvancedCreditNoteForm(New AdvancedCreditNote(main.DatabaseApplication, main.DatabaseReplication, main.Config, False)))
            main.AddJob(menu, "Received debit note", Function() New ReceiveDebitCreditNotesForm(New ReceiveDebitNote(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            AddDocumentJob(main, menu, "Received credit note", TOperType.ReceivedCreditNote, Function() New ReceiveDebitCreditNotesForm(New ReceiveCreditNote(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Refund", Function() New RefundForm(New Refund(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            menu.DropDownItems.Add(New ToolStripSeparator)
            AddDocumentJob(main, menu, "Consignment", TOperType.ConsignationGiving, Function() New OperationsForm(New Consign(main.DatabaseApplication, main.DatabaseReplication, main.Config, False)))
            main.AddJob(menu, "Consignation sale", Function() New ConsignationSaleForm(New ConsignationSale(main.DatabaseApplication, main.DatabaseReplication, main.Config, False)))
            main.AddJob(menu, "Consignation return", Function() New ConsignationReturnForm(New ConsignationReturn(main.DatabaseApplication, main.DatabaseReplication, main.Config, False)))
            menu.DropDownItems.Add(New ToolStripSeparator)
            main.AddJob(menu, "Warranty", Function() New WarrantyForm(New Warranty(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Trade shop", Function() New TradeShopForm(New TradeShop(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Advanced sale", Function() New AdvancedSaleForm(New AdvancedSale(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Advanced refund", Function() New AdvancedRefundForm(New AdvancedRefund(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            AddEditJob(main, menu, "Input control", DocumentType.DeliveryForInputControl, Function(acct) AutomaticDocuments.NewInputControlForm(main.DatabaseApplication, main.DatabaseReplication, main.Config, acct, TOperType.Delivery))
            main.AddJob(menu, "Import processing", Function() New ImportProcessingForm(New ImportProcessing(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            Return menu
        End Function

        ''' <summary>Adds a document's job and keeps its maker for its type.</summary>
        Private Sub AddDocumentJob(ByVal main As MainForm, ByVal menu As ToolStripMenuItem, ByVal caption As String, ByVal operType As TOperType, ByVal createForm As Func(Of Form))
            m_makers(operType) = createForm
            main.AddJob(menu, caption, createForm)
        End Sub

        ''' <summary>
        ''' Adds a job that opens a saved document: the chooser (ChooseDocumentForm) of the document type lists the
        ''' documents, and the one picked opens in its form (Edit state), as the documents manager's Edit opens it; the
        ''' input control opens a new control of the delivery picked.
        ''' </summary>
        Private Sub AddEditJob(ByVal main As MainForm, ByVal menu As ToolStripMenuItem, ByVal caption As String, ByVal documentType As DocumentType, ByVal createForm As Func(Of Integer, Form))
            main.AddJob(menu, caption,
                Function() As Form
                    Using chooser As New ChooseDocumentForm(main.DatabaseApplication, main.DatabaseReplication, main.Config) With {.ChosenDocumentType = documentType}
                        ' OK with no document picked (an empty list) opens nothing.
                        If chooser.ShowDialog(main) <> DialogResult.OK OrElse chooser.SelectedDocNumber = 0 Then Return Nothing
                        Return createForm(CInt(chooser.SelectedDocNumber))
                    End Using
                End Function)
        End Sub

        ''' <summary>
        ''' The form of the document with its number and its saved lines loaded; Nothing (the reason shown) when its edit
        ''' is not allowed, as the documents manager's Edit checks it (IsDocumentEditAllowed).
        ''' </summary>
        Private Function Edited(Of T As operations)(ByVal document As T, ByVal acct As Integer, ByVal createForm As Func(Of T, Form)) As Form
            document.DocNumber = acct
            If Not document.IsDocumentEditAllowed(acct, String.Empty, False) Then
                Telbebex.Controls.MIMessageBox.Show(document.InvalidData.Message, Resources.Dictionary.GetResource("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.Warning)
                Return Nothing
            End If
            document.LoadOperationFromDatabase(acct)
            Return createForm(document)
        End Function

        ''' <summary>A new document of the type in its form, as its menu entry opens it; Nothing for a type with no entry.</summary>
        Public Function NewDocumentForm(ByVal operType As TOperType) As OperationsForm
            Return If(m_makers.ContainsKey(operType), CType(m_makers(operType)(), OperationsForm), Nothing)
        End Function

    End Module

End Namespace
