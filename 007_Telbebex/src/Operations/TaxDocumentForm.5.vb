' Sends a tax document's sale to a fiscal cash register as a receipt, and handles the form's
' number and date inputs. PrintCashReceipt collects the document's account numbers and picks a
' fiscal printer driver from configuration. It then fetches the receipt totals and lines, fills a
' zero payment from the source-document total when allowed, and prints either directly or through
' a Payments object, recording the outcome in m_Document.PrintBonFile. The three date boxes reject
' typed text and take their value only from a calendar dialog opened by double-click or F4. The
' number box is zero-padded to ten characters, and its refresh button proposes the next number.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.CommonDBModule
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Setup.Configuration
Imports Telbebex.WarehousePro

Namespace Operations
Partial Public Class TaxDocumentForm
    Inherits Telbebex.Controls.MIForm

#Region " VARIABLES "

#End Region ' VARIABLES

    ''' <summary>Печата касова бележка</summary>
    Private Sub PrintCashReceipt()
        Dim CRD As CashReceipt
        Dim ECRData As New ECRReceipt

        '//---- Взимаме сумарни суми върху касовата бележка  ----//
        '//------------------------------------------------------//
        Dim objects(m_Document.Accounts.GetUpperBound(0)) As Int64
        ' PrintBonFile is set to True before any check. The exits that warn the user reset it to
        ' False, while the payment type 2 and zero-payment exits leave it True.
        m_Document.PrintBonFile = True

        ' The objects array has one slot per account, because its bound is the accounts' upper
        ' bound, so it is empty when there are no accounts. These account numbers are passed to
        ' both receipt data queries below.
        For i As Integer = 0 To m_Document.Accounts.Length - 1
            objects(i) = m_Document.Accounts(i).Acct
        Next

        'Printing Logic to support new nomenclature - Payments
        Dim PaymentTypes As PaymentTypes
        PaymentTypes = New PaymentTypes(m_Document.DatabaseApplication, m_Document.DatabaseReplication)
        Dim PaymentMethod As CommonModule.TPaymentType
        ' The payment method is only used in the zero-payment branch, where it decides which paid
        ' field receives the total.
        PaymentMethod = PaymentTypes.GetPaymentMethodByID(m_Document.Details.PaymentTypeID)

        Dim ECR As PrintToFiscalPrinterBase
        ' Each configured print source maps to one driver behind PrintToFiscalPrinterBase. An
        ' unrecognised source leaves ECR as Nothing, which the connection check below turns into a
        ' warning.
        Select Case m_Document.Config.FPPrintSource
            Case Setup.Configuration.TPrintReceiptSource.PrintToFPManagerNew
                ECR = New PrintToFPManagerNew(m_Document.DatabaseReplication, m_Document.Config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToFPServerOld
                ECR = New PrintToFPServerOld(m_Document.DatabaseReplication, m_Document.Config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToDeviceManager
                ECR = New PrintToDeviceManager(m_Document.DatabaseReplication, m_Document.Config)
            Case TPrintReceiptSource.PrintToSmartPrinter
                ECR = New PrintToSmartPrinter(m_Document.DatabaseReplication, m_Document.Config)
            Case Else
                ECR = Nothing
        End Select

        ' Payment type ID 2 prints no receipt. The exit comes before the connection check, so no
        ' warning is shown.
        If m_Document.Details.PaymentTypeID = 2 Then
            Exit Sub
        End If

        ' OrElse keeps IsConnected from being called on a missing driver.
        If ECR Is Nothing OrElse Not ECR.IsConnected() Then
            MIMessageBox.Show(Dictionary.GetResource("strNoECRConnection"),
                              Dictionary.GetResource("strWarning"),
                              MIMessageBox.MIMessageBoxButtons.OK,
                              MIMessageBox.MIMessageBoxIcon.Warning)
            m_Document.PrintBonFile = False
            Exit Sub
        End If

        '//----------------------------------------------------------------------------------//
        '//-------------------------------Взимаме сумарни суми------------------------------//
        '//----------------------------------------------------------------------------------//
        CRD = ECR.GetReceiptData(m_Document.Details.OperType, objects, m_Document.Config)

        ' With calculation by total amounts, the item lines fetched just above are dropped, so the
        ' receipt carries only the summed payment amounts.
        If (m_Document.Config.FiscalReceiptCalculationMode =
            Setup.Configuration.TFiscalReceiptCalculationMode.ByTotalAmounts) Then
            CRD.ReceiptLines.Clear()
        End If

        ' ECRData holds the source documents whose totals GetECRTotal sums, and it later receives
        ' the external invoice number and date.
        ECRData = ECR.GetECRReceiptsData(m_Document.Details.OperType, objects, m_Document.Config)

        ' This block is entered only when every paid amount is zero or negative. A receipt with
        ' any positive payment skips it.
        If Not (CRD.PaidCash > 0.0) _
          AndAlso Not (CRD.PaidBank > 0.0) _
          AndAlso Not (CRD.PaidCard > 0.0) _
          AndAlso Not (CRD.PaidAdvanced > 0.0) _
          AndAlso Not (CRD.PaidVoucher > 0.0) _
          AndAlso Not (CRD.PaidElectronicPoints > 0.0) _
          AndAlso Not (CRD.PaidOther1 > 0.0) _
          AndAlso Not (CRD.PaidOther2 > 0.0) _
          AndAlso Not (CRD.PaidOther3 > 0.0) _
          AndAlso Not (CRD.PaidOther4 > 0.0) Then
            'Print Zero payments here too ...
            If m_Document.Config.PrintZeroPayment Then
                ' Only the field matching the payment method gets the ECR total. For example, a
                ' Card document whose source documents total 20.00 gets PaidCard = 20.00, and the
                ' other fields stay zero.
                Select Case PaymentMethod
                    Case CommonModule.TPaymentType.Cash : CRD.PaidCash = GetECRTotal(ECRData)
                    Case CommonModule.TPaymentType.Bank : CRD.PaidBank = GetECRTotal(ECRData)
                    Case CommonModule.TPaymentType.Card : CRD.PaidCard = GetECRTotal(ECRData)
                    Case CommonModule.TPaymentType.Voucher : CRD.PaidVoucher = GetECRTotal(ECRData)
                    Case CommonModule.TPaymentType.ElectronicPoints : CRD.PaidElectronicPoints = GetECRTotal(ECRData)
                    Case CommonModule.TPaymentType.Other1 : CRD.PaidOther1 = GetECRTotal(ECRData)
                    Case CommonModule.TPaymentType.Other2 : CRD.PaidOther2 = GetECRTotal(ECRData)
                    Case CommonModule.TPaymentType.Other3 : CRD.PaidOther3 = GetECRTotal(ECRData)
                    Case CommonModule.TPaymentType.Other4 : CRD.PaidOther4 = GetECRTotal(ECRData)
                    ' Any other payment method falls back to cash.
                    Case Else : CRD.PaidCash = GetECRTotal(ECRData)
                End Select
            Else
                ' When zero payments are not to be printed, the method returns without printing.
                Exit Sub
            End If

        End If

        If m_Document.Config.isRegulation18 Then
            If (m_Document.Details.OperType = TOperType.otInvoice_Export_Prince_Edward OrElse m_Document.Details.OperType = TOperType.otSalesInvoice_Prince_Edward) Then
                ' For these two operation types under isRegulation18, both the external invoice
                ' number (as an integer) and its date must parse into ECRData; otherwise printing
                ' is abandoned with PrintBonFile set to False.
                If Not Integer.TryParse(tbExternalInvoiceNumber.Text, ECRData.ExternalInvoiceNumber) OrElse Not Date.TryParse(tbExternalInvoiceDate.Text, ECRData.ExternalInvoiceDate) Then
                    m_Document.PrintBonFile = False
                    MIMessageBox.Show(Dictionary.GetResource("strInvalidExternalInvoice"),
                                  Dictionary.GetResource("strWarning"),
                                  MIMessageBox.MIMessageBoxButtons.OK,
                                  MIMessageBox.MIMessageBoxIcon.Warning)
                    Exit Sub
                End If
            End If
        End If

        Dim Message As New System.Text.StringBuilder

        ' Only Bulgarian configurations put "taxno: " plus the trimmed VAT number on the receipt
        ' message; otherwise the message stays empty.
        If m_Document.Config.Country = TCountry.Bulgaria Then
            If Not IsNullOrWhiteSpace(m_Document.VATNumber) Then
                Message.AppendFormat("taxno: {0}", m_Document.VATNumber.Trim())
            End If
        End If


        ECR.Message = Message.ToString()
        If (m_Document.Config.FiscalReceiptCalculationMode = Setup.Configuration.TFiscalReceiptCalculationMode.ByTotalAmounts) Then
            ' The operation's objectid is looked up by type and account and handed to Payments,
            ' which prints with -1 as its first argument. In the other mode the driver prints
            ' directly. Either result becomes PrintBonFile.
            Dim oid As Integer = CInt(m_Document.DatabaseApplication.ExecuteScalar("SELECT objectid FROM operations WHERE opertype = ? AND acct = ?", CInt(m_Document.Details.OperType), m_Document.Details.Acct))
            Dim PaymentsObject As New Payments(m_Document.DatabaseApplication, m_Document.DatabaseReplication, m_Document.Config, m_Document.Details.Acct, m_Document.Details.OperType, m_Document.Details.PartnerID, oid, m_Document.Config.ActiveUserID)

            m_Document.PrintBonFile = PaymentsObject.PrintReceipt(-1,
                                                                  CRD,
                                                                  ECRData
                                                                  )
        Else
            m_Document.PrintBonFile = ECR.PrintReceipt(CRD, ECRData, False)
        End If
    End Sub


    ''' <summary>
    ''' Sums Total over the receipt's source documents. For example, 12.50 and 7.50 give 20.00, and
    ''' no source documents give 0.
    ''' </summary>
    Private Function GetECRTotal(ByVal ECRLine As ECRReceipt) As Double
        Dim ecrTotal As Double = 0

        For Each RS As ReceiptSource In ECRLine.SourceDocs
            ecrTotal += RS.Total
        Next

        Return ecrTotal
    End Function

#Region " EVENTS "

    ''' <summary>
    ''' Proposes the next document number. The value from GetNextAcct is incremented when numeric
    ''' and left-padded to ten characters, so "0000000041" becomes "0000000042" and Nothing becomes
    ''' "0000000001".
    ''' </summary>
    Private Sub btnRefreshInvoiceNo_Click(sender As Object, e As EventArgs) Handles btnRefreshInvoiceNo.Click
        Dim sAcct As String
        Try
            sAcct = m_Document.GetNextAcct
            If (sAcct Is Nothing) Then
                sAcct = "0"
            End If

            If MI_IsNumber(sAcct) Then
                sAcct = (CLng(sAcct) + 1).ToString
            End If
            ' A result longer than ten characters is replaced by "0", which then pads to
            ' "0000000000", so StrDup never gets a negative count.
            If (sAcct.Length > 10) Then
                sAcct = "0"
            End If
            tbNumber.Text = StrDup(10 - sAcct.Length, "0") + sAcct
        Catch ex As Exception
            ' On any failure the error is shown through ErrorReport, and the box keeps its
            ' previous text.
            ErrorReport.ShowError(ex, "btnRefreshInvoiceNo_Click", "")
            Exit Sub
        End Try
    End Sub

    Private Sub tbDate_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbDate.KeyDown, tbTaxDate.KeyDown, tbExternalInvoiceDate.KeyDown
        If e.KeyCode = Keys.Delete Then
            e.Handled = False
        End If
        ' Shared by all three date boxes. F4 opens the same calendar as a double-click, passing
        ' the pressed box as sender.
        If (e.KeyCode = Keys.F4) Then
            Call tbDate_DoubleClick(sender, e)
        End If
    End Sub

    Private Sub tbDate_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbDate.KeyPress, tbTaxDate.KeyPress, tbExternalInvoiceDate.KeyPress
        ' Swallowing every key press blocks typing, so the date boxes change only through the
        ' calendar.
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Shows the calendar modally. On OK, the box's Text gets the calendar's SystemDate and its Tag
    ''' gets Date as a short date string. PrintCashReceipt parses tbExternalInvoiceDate.Text, not
    ''' the Tag.
    ''' </summary>
    Private Sub tbDate_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDate.DoubleClick, tbTaxDate.DoubleClick, tbExternalInvoiceDate.DoubleClick
        Dim Calendar As New CalendarForm

        Calendar.ShowDialog()
        If Calendar.DialogResult = System.Windows.Forms.DialogResult.OK Then
            CType(sender, TextBox).Text = Calendar.MyCalendar.SystemDate
            CType(sender, TextBox).Tag = Calendar.MyCalendar.Date.ToShortDateString
            CType(sender, TextBox).SelectAll()
        End If
        ' The dialog is disposed whether or not OK was pressed.
        Calendar.Dispose()
        Calendar = Nothing
    End Sub

#End Region ' EVENTS

    ''' <summary>
    ''' For every country except the four listed, the number is left-padded with zeros to ten
    ''' characters when the box loses focus. For example, "123" becomes "0000000123".
    ''' </summary>
    Private Sub tbNumber_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbNumber.LostFocus
        Try
            Select Case m_Document.Config.Country
                Case TCountry.Bulgaria, TCountry.Macedonia, TCountry.Croatia, TCountry.Ukraine
                Case Else
                    tbNumber.Text = StrDup(10 - tbNumber.Text.Length, "0") + Me.tbNumber.Text
            End Select
        Catch exception As InvalidCastException
            ' On an InvalidCastException, every country except Croatia, Macedonia and Ukraine has
            ' its text replaced by the padding zeros alone.
            If Not (m_Document.Config.Country = TCountry.Croatia _
              Or m_Document.Config.Country = TCountry.Macedonia _
              Or m_Document.Config.Country = TCountry.Ukraine) Then
                tbNumber.Text = StrDup(10 - tbNumber.Text.Length, "0")
            End If
        End Try
    End Sub



    ''' <summary>
    ''' Clears the application busy state once the form becomes active.
    ''' </summary>
    Private Sub InvoiceParametersForm_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        Call CommonModule.Busy(False)
    End Sub
End Class
End Namespace
