Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Security

Namespace Operations
Public Class SaleForm : Inherits OperationsForm

    Private m_sale As Sale

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub New(ByVal opSale As Sale)

        MyBase.New(opSale)

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.m_sale = opSale
        ' The invoice publishing item is shown only when the form is built with a Sale.
        Me.mnuOperInvoicePublish.Visible = True
        ServiceRSGE.ManagerRSGE.AddContextMenuItem(Me.m_operation.Config.Country, Me.mnuOptionsContext)
    End Sub

#Region " Form's events "

    'Implements the menu visibility for the VAT inclusion and the receipt.
    Protected Overrides Sub OnOperationsFormLoad()
        MyBase.OnOperationsFormLoad()
        ' Options are set up only outside Edit, so an edited sale keeps the default menu state.
        If Not Me.m_operation Is Nothing AndAlso Me.m_operation.OperState <> TOperationState.Edit Then
            Me.btnOptions.Visible = True

            ' The permission is looked up by "mnuOperSales" plus the menu item name. Renaming the
            ' item changes the key.
            Me.mnuIncludeVAT.Enabled = Me.m_sale.Config.VATRegistration AndAlso UserSecurity.Security.GetControlSetting("mnuOperSales" & mnuIncludeVAT.Name) = Telbebex.Common.PermisionType.Available
            If Me.m_operation.Config.PrintToFP AndAlso UserSecurity.Security.GetControlSetting("mnuOperSales" & mnuPrintReceipt.Name) = Telbebex.Common.PermisionType.Available Then
                Me.mnuPrintReceipt.Enabled = True
            Else
                'Visual - Don't have permision to print receipt
                Me.mnuPrintReceipt.Checked = True
                Me.mnuPrintReceipt.Enabled = False
            End If

            'Makes sure the initial visual state is correct
            If Not Me.mnuIncludeVAT.Enabled Then
                Me.mnuIncludeVAT.Checked = False
            End If

            ' Outside Bulgaria a disabled receipt item is unchecked. In Bulgaria it stays checked
            ' but disabled.
            If Not Me.m_operation.Config.Country = Common.CommonModule.TCountry.Bulgaria AndAlso Not Me.mnuPrintReceipt.Enabled Then
                Me.mnuPrintReceipt.Checked = False
            End If

            'Regulation 18
            If Me.m_operation.Config.isRegulation18 Then
                Me.mnuPrintReceipt.Checked = True
                Me.mnuPrintReceipt.Enabled = False
            End If

            ' Automatic requests are hidden when lots are on. ProcessOperationAfterSaveOperation
            ' checks the same flag again.
            Me.mnuAutomaticRequest.Visible = Not Me.m_operation.Config.Lot
        End If
    End Sub

    'shows the tax document if mnuOperInvoicePublish is checked
    'and only if the operation isn't new - those cases when the current operation
    'is Revision.
    Protected Overrides Sub IssueInvoice()
        ' QuickInvoice issues the tax document even when the menu item is unchecked.
        If Me.mnuOperInvoicePublish.Checked _
           OrElse m_operation.Config.QuickInvoice Then
            If Not Me.m_operation.IsOperationDeleted Then
                Dim operData As New TaxDocument(Me.m_operation.DatabaseApplication,
                                                Me.m_operation.DatabaseReplication,
                                                Me.m_operation.Config,
                                                Common.CommonModule.TOperType.Sale)


                Dim details As TaxDocument.DocumentDetails
                details = New TaxDocument.DocumentDetails
                details.Acct = m_operation.DocNumber
                details.OperType = Common.CommonModule.TOperType.Sale
                details.PartnerID = Me.m_operation.PartnerID
                ' Needs at least one payment row with Mode = 1. An empty Select result makes the
                ' (0) index throw.
                details.PaymentTypeID = CInt(Me.m_operation.Payment.PaymentTable.Select("Mode = 1")(0)("Type"))

                details.DealPlace = String.Empty
                details.Description = String.Empty
                details.EGN = String.Empty
                details.ExternalInvoiceNo = String.Empty
                details.Number = String.Empty
                details.Provider = String.Empty
                details.Reason = String.Empty
                details.Recipient = String.Empty
                details.PaymentTypeName = String.Empty
                details.Type = TDocumentType.Invoice

                operData.Details = details
                operData.VATNumber = m_VATNum

                Dim ff As New TaxDocumentForm(operData)
                ff.ShowDialog()
                ' Recorded so that RequestPrintCashReceipt does not print a cash receipt for an
                ' invoice that already produced one.
                Me.m_sale.BONCreated = operData.PrintBonFile
                ff.Dispose()
                operData.Dispose()
            End If
        End If
    End Sub

    Protected Overrides Sub SetPrintReceiptFlag()
        mustPrintReceipt = Me.mnuPrintReceipt.Checked
    End Sub

    'Depending on the menu items (whether printing a receipt is requested), prints a receipt on the fiscal device.
    Protected Overrides Sub RequestPrintCashReceipt()
        ' An unset flag counts as False.
        If Not Me.m_sale.BONCreated AndAlso mustPrintReceipt.GetValueOrDefault Then
            Me.PrintCashReceipt()
        End If

    End Sub

    Protected Overrides Sub ProcessOperationAfterSaveOperation()
        'raise the event that will create the received xml
        ServiceRSGE.ManagerRSGE.PostProcess(Me.mnuOptionsContext, Me.m_operation.DatabaseApplication)

        Dim result As New DataTable
        ' Captured before the base processing runs, because the request is sent after it.
        Dim objectID As Integer = Me.m_operation.ObjectID
        Dim operatorID As Integer = Me.m_operation.OperatorID
        If Me.mnuAutomaticRequest.Checked AndAlso Not Me.m_operation.Config.Lot Then
            'If automatic request is enabled and new row inserted in Requests.
            'Ordering the automatic request
            Me.m_operation.GroupSimilarItems()
            ' Built from a copy via ToTable, so changing quantities does not touch the operation
            ' table.
            Dim items As DataView = New DataView(Me.m_operation.OperationTable)
            items.RowFilter = "PaintQtty = True"
            result = items.ToTable
            For Each item As DataRow In result.Rows
                ' Requests only the shortfall, with negative stock counted as 0. Quantity 10 with
                ' stock 4 gives 6. With stock -2 it gives 10.
                item.Item("Quantity") = CDbl(item.Item("Quantity")) - If(CDbl(item.Item("StoreQuantity")) < 0.0#, 0.0#, CDbl(item.Item("StoreQuantity")))
                item.Item("Discount") = 0
            Next
        End If
        'procces the base event
        MyBase.ProcessOperationAfterSaveOperation()

        If result.Rows.Count > 0 Then
            Delegates.AutomaticRequest.Invoke(objectID, operatorID, result)
        End If
        ' Reset so the next sale starts without the invoice flag.
        Me.m_sale.BONCreated = False
    End Sub

#End Region ' Form's events

End Class

End Namespace
