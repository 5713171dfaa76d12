' Drives the delivery variant of the operations form by mirroring its menu toggles onto the shared
' m_operation, cast to Delivery for delivery-only flags. On load it sets up the VAT and option
' menus from the operation state, the configured country and the user's permissions. IssueInvoice
' then opens either an InvoiceDeliveryForm or, for Romania, a TaxDocument dialog. PostUpdatePrices
' uses IsLastPurchase to decide, for new documents, whether to offer a purchase price
' recalculation.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Operations.Operations
Imports Telbebex.Setup.Configuration
Imports Telbebex.CommonBalance

Namespace Operations
Public Class DeliveryForm
    Inherits OperationsForm

    Public Sub New()
        MyBase.New()

        'Този вызов е необходим за дизайнера.
        InitializeComponent()

        'Добавете код за инициализация след InitializeComponent

    End Sub

    ''' <summary>
    ''' Only this constructor makes the invoice-publish item visible, so a form built without a
    ''' Delivery keeps the designer's visibility for it.
    ''' </summary>
    Public Sub New(ByVal opDelivery As Delivery)
        MyBase.New(opDelivery)

        'Този вызов е необходим за дизайнера.
        InitializeComponent()

        'Добавете код за инициализация след InitializeComponent
        mnuOperInvoicePublish.Visible = True
    End Sub

    ''' <summary>
    ''' Flips the mark by hand and copies it to the Delivery, so the operation's flag always matches
    ''' the menu.
    ''' </summary>
    Private Sub mnuUpdateSalePrices_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUpdateSalePrices.Click
        mnuUpdateSalePrices.Checked = Not mnuUpdateSalePrices.Checked
        DirectCast(m_operation, Delivery).UpdateSalePrices = mnuUpdateSalePrices.Checked
    End Sub

    ''' <summary>
    ''' Turning inbound control on forces invoice publishing on and locks it; turning it off unlocks
    ''' it but also clears it, so an earlier manual choice is lost.
    ''' </summary>
    Private Sub mnuInboundControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInboundControl.Click
        mnuInboundControl.Checked = Not mnuInboundControl.Checked
        DirectCast(m_operation, Delivery).InboundControl = mnuInboundControl.Checked

        If mnuInboundControl.Checked Then
            mnuOperInvoicePublish.Enabled = False
            mnuOperInvoicePublish.Checked = True
        Else
            mnuOperInvoicePublish.Enabled = True
            mnuOperInvoicePublish.Checked = False
        End If
    End Sub
    Protected Overrides Sub OnOperationsFormLoad()
        MyBase.OnOperationsFormLoad()

        With m_operation
            ' Every option below is set up only for documents that already exist; a new operation
            ' leaves the menus as the designer set them.
            If Not m_operation.OperState = TOperationState.New Then
                btnOptions.Visible = True

                ' Clears a mark left on a disabled item before the enabled state is worked out
                ' again, so a stale mark does not survive.
                If mnuIncludeVAT.Enabled = False Then mnuIncludeVAT.Checked = False
                ' VAT inclusion needs both VAT registration in the config and an Available
                ' setting, looked up under the "mnuOperSales" key rather than the deliveries key.
                mnuIncludeVAT.Enabled = (.Config.VATRegistration AndAlso (Security.UserSecurity.Security.GetControlSetting("mnuOperSales" + mnuIncludeVAT.Name) = Common.PermisionType.Available))
                mnuPrintReceipt.Visible = False

                'Задаване на приоритет на ценовата политика
                mnuUpdateSalePrices.Text = Resources.Dictionary.GetResource("lblAllowChangeSalePrice.Text")
                mnuUpdateSalePrices.Enabled = (Security.UserSecurity.Security.GetControlSetting("mnuOperDeliveries" + mnuUpdateSalePrices.Name) = Common.PermisionType.Available)
                ' Copies the loaded mark to the Delivery so the operation agrees with the menu
                ' before any click.
                DirectCast(m_operation, Delivery).UpdateSalePrices = mnuUpdateSalePrices.Checked

                'Задаване на приоритет на входящ контрол
                mnuInboundControl.Text = Resources.Dictionary.GetResource("lblAllowInboundControl.Text")
                mnuInboundControl.Enabled = (Security.UserSecurity.Security.GetControlSetting("mnuOperDeliveries" + mnuInboundControl.Name) = Common.PermisionType.Available)
                DirectCast(m_operation, Delivery).InboundControl = mnuInboundControl.Checked


                ' PerformClick raises the Click event, so its handler reacts instead of the mark
                ' simply being cleared. A Bulgarian delivery keeps the VAT it was saved with.
                If ((.Config.Country = TCountry.Serbia) Or (.Config.Country = TCountry.Bosnia)) AndAlso mnuIncludeVAT.Checked Then mnuIncludeVAT.PerformClick()
                ' Still disabled after the step above means the mark is cleared again, whatever
                ' the country.
                If Not mnuIncludeVAT.Enabled Then mnuIncludeVAT.Checked = False

                ' A logged operation under a VAT-price configuration starts with price-by-VAT
                ' calculation checked.
                If m_operation.OperState = TOperationState.osLogged AndAlso m_operation.Config.VATPrice Then
                    mnuCaluclatePriceByVAT.Checked = True
                End If
            End If
        End With
    End Sub

    Protected Overrides Sub IssueInvoice()
        ' Nothing happens unless publishing is checked or quick invoicing is configured, and the
        ' operation is not deleted.
        If mnuOperInvoicePublish.Checked OrElse m_operation.Config.QuickInvoice Then
            If Not m_operation.IsOperationDeleted Then
                If (m_operation.Config.Country <> TCountry.Romania) Then
                    Dim frmNewInvoiceDelivery As InvoiceDeliveryForm
                    frmNewInvoiceDelivery = New InvoiceDeliveryForm(m_operation.DatabaseApplication,
                                                                  m_operation.DocNumber,
                                                                  m_operation.PartnerID, m_operation.Config)
                    frmNewInvoiceDelivery.ShowDialog()
                    frmNewInvoiceDelivery.Dispose()
                Else
                    ' The Romanian tax document is bound to a single account entry holding the
                    ' same document number, partner and operation type as its details.
                    Dim Doc As New TaxDocument(m_operation.DatabaseApplication, m_operation.DatabaseReplication, m_operation.Config, m_operation.OperType)
                    Dim details As New TaxDocument.DocumentDetails
                    details.Acct = m_operation.DocNumber
                    details.OperType = m_operation.OperType
                    details.PartnerID = m_operation.PartnerID
                    Doc.Details = details
                    Dim accounts As New SelectedAccountDetails
                    accounts.OperType = m_operation.OperType
                    accounts.PartnerID = m_operation.PartnerID
                    accounts.Acct = m_operation.DocNumber
                    Doc.Accounts() = New SelectedAccountDetails() {accounts}
                    Dim FISCAL As New TaxDocumentForm(Doc)
                    FISCAL.ShowDialog()
                    ' The document is disposed before the form that showed it; both live only for
                    ' the modal dialog.
                    Doc.Dispose()
                    Doc = Nothing
                    FISCAL.Dispose()
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub PostUpdatePrices()
        Dim message As String = m_operation.GetResourceString("strConfirmPriceRecalculation")
        Dim recalc As New RecalculatePriceIn(m_operation.DatabaseApplication, m_operation.Config)

        ' Only a new operation is considered, and an active lot skips the prompt completely.
        Select Case m_operation.OperState
            Case TOperationState.New
                If isLotActive Then Exit Sub
                Select Case m_operation.Config.WorkMethod
                    Case TWorkMethod.wmProductMethod
                        ' The dialog defaults to its second button, so pressing Enter declines the
                        ' recalculation.
                        If Telbebex.Controls.MIMessageBox.Show(message, m_operation.GetResourceString("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.YesNo, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.Question, Telbebex.Controls.MIMessageBox.MessageBoxDefaultButtonEx.Button2) = DialogResult.Yes Then
                            recalc.RecalculateDocument(1, m_operation.DocNumber, False)
                        End If
                    Case TWorkMethod.wmObjectMethod
                        ' With the object method, the prompt appears only when documents are not
                        ' split by object and no later purchase exists, since recalculating an
                        ' older one could disagree with newer prices.
                        If Not m_operation.Config.DocsByObjects AndAlso IsLastPurchase(m_operation.DocNumber) Then
                            If Telbebex.Controls.MIMessageBox.Show(message, m_operation.GetResourceString("strWarning"), Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.YesNo, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.Question, Telbebex.Controls.MIMessageBox.MessageBoxDefaultButtonEx.Button2) = DialogResult.Yes Then
                                recalc.RecalculateDocument(1, m_operation.DocNumber, False)
                            End If
                        End If
                End Select
        End Select
    End Sub

    Protected Function IsLastPurchase(ByVal docNumber As Integer) As Boolean
        Dim query As String
        query = "SELECT ID FROM operations WHERE (OperType = ? OR OperType = ?) AND Acct > ?"
        ' A Nothing result means no later document of either type exists. Example: docNumber 120
        ' with rows at Acct 118 and 120 gives True, and a row at 121 gives False.
        Return (m_operation.DatabaseApplication.ExecuteScalar(query, 1, 41, docNumber) Is Nothing)
    End Function
End Class
End Namespace
