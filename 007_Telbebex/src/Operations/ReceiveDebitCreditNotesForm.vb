' Provides the operation form for received debit and credit notes, built on OperationsForm and
' overriding its print, invoice, after-save and load hooks. When it is built from an operation, it
' adds a country-dependent RSGE item to the options context menu. After a save, the form passes
' that same menu to ManagerRSGE.PostProcess before running the base processing. Invoicing branches
' on the configured country, opening either the delivery form or a tax document dialog. On load,
' outside edit mode, the VAT and receipt menu items are enabled from configuration and the user's
' permissions.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common

Namespace Operations

#Region " Receive Debit - Crediti Notes "

Partial Public Class ReceiveDebitCreditNotesForm
    Inherits OperationsForm

#Region " Constructors "

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Besides storing the operation through the base, this adds the RSGE context menu item for the
    ''' configured country once the designer controls exist.
    ''' </summary>
    Public Sub New( _
    ByVal opReceiveNote As operations)

        MyBase.new(opReceiveNote)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ServiceRSGE.ManagerRSGE.AddContextMenuItem(m_operation.Config.Country, Me.mnuOptionsContext)
    End Sub

#End Region

#Region "Overrided methods"

    Protected Overrides Sub SetPrintAction()
        ' No print action is set for these notes; forms inheriting this one get the same setting
        ' unless they override it.
        Me.printAction = PrintAction.None
    End Sub

    Protected Overrides Sub IssueInvoice()
        If Me.m_operation.Config.Country <> TCountry.Macedonia Then
            ' Outside Macedonia, the delivery form gets the document's own operation type and
            ' sends by e-mail only when that menu item is checked.
            Dim frmInvoice As InvoiceDeliveryForm = New InvoiceDeliveryForm(Me.m_operation.DatabaseApplication, _
                                                                          Me.m_operation.OperType, _
                                                                          Me.m_operation.DocNumber, _
                                                                          Me.m_operation.PartnerID, _
                                                                          Me.m_operation.Config, _
                                                                          Me.mnuSendDocByEMail.Checked)
            frmInvoice.ShowDialog()
            frmInvoice.Dispose()
        Else
            ' For Macedonia, a tax document is built instead, described by the document number,
            ' operation type and partner.
            Dim document As New TaxDocument(Me.m_operation.DatabaseApplication,
                                               Me.m_operation.DatabaseReplication, Me.m_operation.Config, Me.m_operation.OperType)
            With document
                Dim details As TaxDocument.DocumentDetails
                With details
                    .Acct = m_operation.DocNumber
                    .OperType = m_operation.OperType
                    .PartnerID = m_operation.PartnerID
                End With
                .Details = details

                Dim accounts As Telbebex.Common.CommonModule.SelectedAccountDetails
                With accounts
                    .OperType = m_operation.OperType
                    .PartnerID = m_operation.PartnerID
                    .Acct = m_operation.DocNumber

                End With
                ' The tax document receives a one-element account array for this single document.
                .Accounts = New Telbebex.Common.CommonModule.SelectedAccountDetails() {accounts}

                Dim dlgTaxDocument As New TaxDocumentForm(document)

                dlgTaxDocument.ShowDialog()

                ' The document is disposed as soon as the modal dialog returns, before the dialog
                ' itself.
                .Dispose()
                document = Nothing

                dlgTaxDocument.Dispose()
            End With
        End If
    End Sub

    Protected Overrides Sub ProcessOperationAfterSaveOperation()
        ' Post-processing uses the same context menu that was extended in the constructor, and
        ' runs before the base after-save steps.
        Telbebex.Operations.ServiceRSGE.ManagerRSGE.PostProcess(Me.mnuOptionsContext, m_operation.DatabaseApplication)
        MyBase.ProcessOperationAfterSaveOperation()
    End Sub

    Protected Overrides Sub OnOperationsFormLoad()
        MyBase.OnOperationsFormLoad()

        ' The menu setup is skipped in edit mode and when no operation is attached.
        If Not m_operation Is Nothing AndAlso m_operation.OperState <> TOperationState.Edit Then

            Me.btnOptions.Visible = True
            ' print receipt is not supported for ImportNote or ReturnDebitNote.
            Me.mnuPrintReceipt.Visible = False

            ' Set permissions according to user's rights
            Me.mnuIncludeVAT.Enabled = m_operation.Config.VATRegistration AndAlso Security.UserSecurity.Security.GetControlSetting("mnuOperSales" & Me.mnuIncludeVAT.Name) = PermisionType.Available
            ' Permission keys join a fixed prefix to the control name, e.g. "mnuOperSales" &
            ' "mnuIncludeVAT".
            Me.mnuPrintReceipt.Enabled = m_operation.Config.PrintToFP AndAlso Security.UserSecurity.Security.GetControlSetting("mnuOperSales" & Me.mnuPrintReceipt.Name) = PermisionType.Available

            ' A disabled VAT item is also unchecked, so VAT inclusion cannot stay on without the
            ' registration or permission.
            If Not Me.mnuIncludeVAT.Enabled Then Me.mnuIncludeVAT.Checked = False

        End If

    End Sub
#End Region

End Class

#End Region

End Namespace
