' Drives the proforma invoice form for an operation. On load, outside Edit, it shows the options
' button, hides and disables receipt printing, and sets the include-VAT item from VAT registration
' and permission. For Bulgaria, Greece and Serbia, printing uses the invoice report. Issuing an
' invoice opens a tax-document dialog built from the current document, but only when editing in
' one of those three countries.
Option Explicit On
Option Strict On

Imports Telbebex.Common.CommonModule
Imports Telbebex.Resources.Dictionary

Namespace Operations
Public Class ProformInvoiceForm

#Region "Constructor"

    ''' <summary>
    ''' Takes the general operations type, where OrderForm takes an Order.
    ''' </summary>
    Public Sub New(ByVal opNote As operations)
        MyBase.New(opNote)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub ProformInvoiceForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If m_operation.OperState <> TOperationState.Edit Then
            Me.btnOptions.Visible = True
            ' Receipt printing is disabled, unchecked and hidden, so it cannot stay on from an
            ' earlier state.
            Me.mnuPrintReceipt.Enabled = False
            Me.mnuPrintReceipt.Checked = False
            Me.mnuPrintReceipt.Visible = False
            Me.mnuIncludeVAT.Enabled = (m_operation.Config.VATRegistration AndAlso Security.UserSecurity.Security.GetControlSetting("mnuOperSales" & Me.mnuIncludeVAT.Name) = Common.PermisionType.Available)

            If m_operation.Config.Country = Common.CommonModule.TCountry.Bulgaria _
                Or m_operation.Config.Country = Common.CommonModule.TCountry.Greece _
                Or m_operation.Config.Country = Common.CommonModule.TCountry.Serbia Then
                If Me.mnuIncludeVAT.Checked Then
                    Me.mnuIncludeVAT.PerformClick()
                End If
            End If
            ' Unlike OrderForm, the item is unchecked only after the possible click, not before
            ' Enabled is worked out.
            If Me.mnuIncludeVAT.Enabled = False Then Me.mnuIncludeVAT.Checked = False
        End If
    End Sub

#End Region

#Region "Methods"
    Protected Overrides Sub SetPrintAction()
        If m_operation.Config.Country = Common.CommonModule.TCountry.Bulgaria _
            Or m_operation.Config.Country = Common.CommonModule.TCountry.Greece _
                Or m_operation.Config.Country = Common.CommonModule.TCountry.Serbia Then
            ' Any other country uses the base class's print action.
            printAction = Common.CommonModule.PrintAction.FacturaReport
        Else
            MyBase.SetPrintAction()
        End If
    End Sub

    Protected Overrides Sub IssueInvoice()
        ' In every other case the method does nothing.
        If m_operation.OperState = TOperationState.Edit AndAlso _
            (m_operation.Config.Country = Common.CommonModule.TCountry.Bulgaria _
            Or m_operation.Config.Country = Common.CommonModule.TCountry.Greece _
                 Or m_operation.Config.Country = Common.CommonModule.TCountry.Serbia) Then

            Dim td As New TaxDocument(m_operation.DatabaseApplication, m_operation.DatabaseReplication, _
                                      m_operation.Config, m_operation.OperType)
            Dim doc As TaxDocument.DocumentDetails
            With doc
                ' The tax document is linked to this operation by its number, type and partner.
                .Acct = m_operation.DocNumber
                .OperType = m_operation.OperType
                .PartnerID = m_operation.PartnerID

                .DealPlace = String.Empty
                .Description = String.Empty
                .EGN = String.Empty
                .ExternalInvoiceNo = String.Empty
                .Number = String.Empty
                .Provider = String.Empty
                .Reason = String.Empty
                .Recipient = String.Empty
                ' The payment type is fixed at ID 1 with a blank name, and the text fields start
                ' empty for the tax form to fill.
                .PaymentTypeID = 1
                .PaymentTypeName = String.Empty

            End With
            td.Details = doc

            Dim frmTax As New TaxDocumentForm(td)
            ' The dialog is modal. The form and the tax document are disposed only after it
            ' closes.
            frmTax.ShowDialog()
            frmTax.Dispose()
            td.Dispose()
        End If
    End Sub
#End Region
End Class
End Namespace
