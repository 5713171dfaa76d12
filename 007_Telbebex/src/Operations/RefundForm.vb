' Windows form for the refund operation, compiled under the same build conditions as Refund. It
' wraps a Refund and records the source sale number. On load it adjusts the VAT menu for documents
' not being edited. In fiscal builds it decides per country whether a cash receipt is printed, and
' for Ukraine and Montenegro it collects refund parameters before the base payment dialog.
#If (STORE = 1) Or (STOREUPMARKET = 1) Or (PRODUCTION = 1) Or (STOREPROF = 1) Or (SERVICE = 1) Then
Imports Telbebex.Common
Imports Telbebex.Setup

Namespace Operations
Public Class RefundForm
    Inherits OperationsForm

#Region "VARIABLES"

    ''' <summary>
    ''' Typed reference to the same operation object passed to the base constructor.
    ''' </summary>
    Private m_refund As Refund

#End Region

#Region "CONSTRUCTORS"
    ''' <summary>
    ''' Creates new instance of operation Refund .
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(opRefund As Refund, Optional ByVal saleAcct As Integer = 0)
        MyBase.New(opRefund)
        InitializeComponent()
        m_refund = opRefund
        ' The optional sale number goes into the first source slot; without it the slot is set to
        ' 0.
        m_refund.DocSourceNumber(0) = saleAcct
    End Sub

#End Region

#Region "EVENTS"

    ''' <summary>
    ''' Occurs when the form is loaded.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub RefundForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The whole block runs only for documents not in Edit state.
        If m_operation.OperState <> CommonModule.TOperationState.Edit Then
            btnOptions.Visible = True

            If Not mnuIncludeVAT.Enabled Then
                mnuIncludeVAT.Checked = False
            End If
            ' Enabled requires VAT registration and the permission found under the sales-operation
            ' key for this menu name. Checked is cleared both before and after, so a disabled menu
            ' never stays checked.
            mnuIncludeVAT.Enabled = m_operation.Config.VATRegistration AndAlso (Security.UserSecurity.Security.GetControlSetting("mnuOperSales" & mnuIncludeVAT.Name) = Common.PermisionType.Available)
            mnuPrintReceipt.Visible = False
            ' In these countries VAT inclusion is switched through the menu's click handling
            ' rather than by setting Checked. A Bulgarian refund gives back the VAT of the sale.
            If (m_operation.Config.Country = CommonModule.TCountry.Belarus Or m_operation.Config.Country = CommonModule.TCountry.Russia) AndAlso mnuIncludeVAT.Checked Then
                mnuIncludeVAT.PerformClick()
            End If

            If Not mnuIncludeVAT.Enabled Then
                mnuIncludeVAT.Checked = False
            End If
        End If
    End Sub

#End Region

#If FISCAL = 1 Then
    Protected Overrides Sub SetPrintReceiptFlag()
        ' Georgia, Ukraine, Estonia and Azerbaijan never print; Moldova and Montenegro always do;
        ' other countries use the base rule.
        Select Case m_refund.Config.Country
            Case CommonModule.TCountry.Georgia, CommonModule.TCountry.Ukraine, CommonModule.TCountry.Estonia, CommonModule.TCountry.Azerbaijan
                mustPrintReceipt = False
            Case CommonModule.TCountry.Moldova
                mustPrintReceipt = True
            Case CommonModule.TCountry.Montenegro
                mustPrintReceipt = True
            Case Else
                MyBase.SetPrintReceiptFlag()
        End Select
    End Sub

    Protected Overrides Sub RequestPrintCashReceipt()
        ' An unset flag passes this test but fails the HasValue check below, so printing needs an
        ' explicit True and a country in the fiscal ECR group.
        If Not mustPrintReceipt.HasValue OrElse mustPrintReceipt.GetValueOrDefault Then

            If CommonModule.CountryGroup(m_operation.Config.Country, CommonModule.TCountryGroups.tcgFiscalECRs) AndAlso mustPrintReceipt.HasValue Then
                PrintCashReceipt()
            End If
        End If
    End Sub
#End If

    Public Overrides Function ShowPaymentDialog(ByRef paymentPrintDoc As Boolean, ByRef printReceipt As Boolean?) As DialogResult
#If FISCAL = 1 Then
        ' Advanced refunds skip this step, and only the device-manager and smart-printer sources
        ' ask for refund parameters.
        If Not (m_operation.GetType() = GetType(AdvancedRefund)) AndAlso ((m_operation.Config.Country = CommonModule.TCountry.Ukraine) Or (m_operation.Config.Country = CommonModule.TCountry.Montenegro)) Then
            Dim printSource As Configuration.TPrintReceiptSource = m_operation.Config.FPPrintSource
            If (printSource = Configuration.TPrintReceiptSource.PrintToDeviceManager) _
                       OrElse (printSource = Configuration.TPrintReceiptSource.PrintToSmartPrinter) Then
                Using refundParamsForm As New RefundParametersForm(m_operation.DatabaseApplication, m_operation.Config) With {.WrongValueReceiptNumber = m_operation.GetResourceString("strWrongValueReceiptNumber"), .Title = m_operation.GetResourceString("strRefundParametersTitle")}

                refundParamsForm.ShowDialog()
                If refundParamsForm.DialogResult = System.Windows.Forms.DialogResult.OK Then
                    ' The chosen parameters feed the ECR receipt data built from the operation.
                    RefundParams = refundParamsForm.RefundParameters
                    m_ECRData = m_operation.GetECRReceiptDataFromOperation(RefundParams)
                Else
                    ' Cancelling the parameters form cancels payment without opening the base
                    ' dialog.
                    Return Windows.Forms.DialogResult.Cancel
                End If
                End Using
            End If
        End If
#End If
        Return MyBase.ShowPaymentDialog(paymentPrintDoc, printReceipt)
    End Function

End Class
End Namespace
#End If
