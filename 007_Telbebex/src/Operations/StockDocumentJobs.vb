Imports Telbebex.Common.CommonModule

Namespace Operations

    ''' <summary>
    ''' The stock documents of the main window: one menu entry per document, each opening a new
    ''' document of its kind in its form, as the documents manager opens them (a new model on the
    ''' main window's databases and configuration, then its form as an MDI child).
    ''' </summary>
    Public Module StockDocumentJobs

        ''' <summary>Adds the "Documents" menu with the stock documents to the main window.</summary>
        Public Function AddStockDocumentJobs(ByVal main As MainForm) As ToolStripMenuItem
            Dim menu As New ToolStripMenuItem("&Documents")
            main.MainMenuStrip.Items.Add(menu)

            main.AddJob(menu, "Sale", Function() New SaleForm(New Sale(main.DatabaseApplication, main.DatabaseReplication, main.Config, TOperType.Sale)))
            main.AddJob(menu, "Delivery", Function() New DeliveryForm(New Delivery(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Advanced purchase", Function() New AdvancedPurchaseForm(New AdvancedPurchase(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Transfer", Function() New TransferForm(New Transfer(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Waste", Function() New WasteForm(New Waste(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Write-off", Function() New WriteOffForm(New WriteOff(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Revision", Function() New RevisionForm(New Revision(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            menu.DropDownItems.Add(New ToolStripSeparator)
            main.AddJob(menu, "Order", Function() New OrderForm(New Order(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Offer", Function() New OfferForm(New Offer(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Proforma invoice", Function() New ProformInvoiceForm(New ProformInvoice(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Request", Function() New RequestForm(New Request(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            menu.DropDownItems.Add(New ToolStripSeparator)
            main.AddJob(menu, "Debit note", Function() New DebitCreditNoteForm(New DebitNote(main.DatabaseApplication, main.DatabaseReplication, main.Config, True)))
            main.AddJob(menu, "Credit note", Function() New DebitCreditNoteForm(New CreditNote(main.DatabaseApplication, main.DatabaseReplication, main.Config, False)))
            main.AddJob(menu, "Advanced credit note", Function() New AdvancedCreditNoteForm(New AdvancedCreditNote(main.DatabaseApplication, main.DatabaseReplication, main.Config, False)))
            main.AddJob(menu, "Received debit note", Function() New ReceiveDebitCreditNotesForm(New ReceiveDebitNote(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Received credit note", Function() New ReceiveDebitCreditNotesForm(New ReceiveCreditNote(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Refund", Function() New RefundForm(New Refund(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            menu.DropDownItems.Add(New ToolStripSeparator)
            main.AddJob(menu, "Consignment", Function() New OperationsForm(New Consign(main.DatabaseApplication, main.DatabaseReplication, main.Config, False)))
            main.AddJob(menu, "Consignation sale", Function() New ConsignationSaleForm(New ConsignationSale(main.DatabaseApplication, main.DatabaseReplication, main.Config, False)))
            main.AddJob(menu, "Consignation return", Function() New ConsignationReturnForm(New ConsignationReturn(main.DatabaseApplication, main.DatabaseReplication, main.Config, False)))
            menu.DropDownItems.Add(New ToolStripSeparator)
            main.AddJob(menu, "Warranty", Function() New WarrantyForm(New Warranty(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Trade shop", Function() New TradeShopForm(New TradeShop(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Advanced sale", Function() New AdvancedSaleForm(New AdvancedSale(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Advanced refund", Function() New AdvancedRefundForm(New AdvancedRefund(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Input control", Function() New InputControlForm(New InputControl(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Import processing", Function() New ImportProcessingForm(New ImportProcessing(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            Return menu
        End Function

    End Module

End Namespace
