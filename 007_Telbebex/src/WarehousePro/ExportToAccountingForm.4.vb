' Runs an export to an accounting product when OK is pressed on the export form. The handler
' builds one export object matched to the product picked in cmbProduct. It then asks that object
' to gather each document group whose checkbox is ticked, and writes the result to disk. The order
' of steps is fixed: construct the object, make the Fill calls, set the file names, then call
' ExportData. Some products ask for a file name through save dialogs, and others write straight to
' the application data path. The busy state is switched on after validation and switched off once
' the Try block and its handlers finish.
Imports Telbebex.Common
Imports Telbebex.Resources
Imports Telbebex.Data
Imports Telbebex.Controls
Imports Telbebex.Setup

Namespace WarehousePro
Partial Public Class ExportToAccountingForm
    Inherits Telbebex.Controls.MIForm

    ''' <summary>
    ''' Both early exits come before CommonModule.Busy(True), so there is never a busy state left to
    ''' reset. The same SelectedItem is read again in each Select below, so the product choice must
    ''' not change while the handler runs.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As System.EventArgs) Handles btnOK.Click
        If Not ValidateForm() Then Exit Sub
        ' An entry with value -1 ends the handler silently, with no message and no export.
        If DirectCast(cmbProduct.SelectedItem, ComboItem).Value = -1 Then Exit Sub
        CommonModule.Busy(True)
        Dim AccountingProduct As IAccountingExport
        ' The object filter is read once and used twice: it picks the Delta constructor, and it is
        ' passed to the four Fill calls that accept a filter.
        Dim FilterObject As Integer = DirectCast(cmbObjects.SelectedItem, ComboItem).Value 'set filtering object value
        Try
            ' The first Select only chooses and constructs the exporter. The second Select further
            ' down decides how and where its data is written.
            Select Case DirectCast(cmbProduct.SelectedItem, ComboItem).Value 'check selected accounting product
                Case AccountingProducts.TelbebexDelta 'build Delta export
                    ' A positive value selects the filtering constructor. Zero or a negative value
                    ' takes the unfiltered one, even though the same value still reaches the Fill
                    ' calls later.
                    If FilterObject > 0 Then 'fiter by customer - use method with filtering parameter
                        AccountingProduct = New DeltaExport(dbAppl, config.VATPrice, chbAccountingValue.Checked, chbGeneralNetAsset.Checked, chbExportPayments.Checked, FilterObject)
                    Else 'export all data
                        AccountingProduct = New DeltaExport(dbAppl, config.VATPrice, chbAccountingValue.Checked, chbGeneralNetAsset.Checked, chbExportPayments.Checked)
                    End If
                    ' Config is set after construction, so both Delta branches get it. It is set
                    ' before any Fill call can use it.
                    DirectCast(AccountingProduct, DeltaExport).Config = config
                Case AccountingProducts.BusinessNavigator 'build BN 1.5 export
                    AccountingProduct = New BusinessNavigatorExport(dbAppl, config.VATPrice)
                Case AccountingProducts.Standart17_BNavigator_2 'build Standart17 BN 2.0 export
                    AccountingProduct = New ExportToBN_v2(dbAppl, config.VATPrice)
                Case AccountingProducts.Standart17_BNavigator_3 'build Standart17 BN 3.0 export
                    ' The payments flag goes to the constructor here, and the same checkbox later
                    ' decides whether a payments file dialog is shown for this product.
                    AccountingProduct = New ExportToBN_v3(dbAppl, chbExportPayments.Checked)
                Case AccountingProducts.Standart17_BNavigator_4 'build Standart17 BN 4.0 export
                    AccountingProduct = New ExportToBN_v4(dbAppl, config.VATPrice)
                Case AccountingProducts.Standart17_BNavigator_Partners 'build Standart17 BN partners export
                    AccountingProduct = New ExportToBN_partners(dbAppl)
                Case AccountingProducts.EDK
                    AccountingProduct = New EDKSoftwareExport(dbAppl, config.VATPrice)
                Case AccountingProducts.AjurL
                    AccountingProduct = New AjurLExport(dbAppl, config.VATPrice)
                Case AccountingProducts.AjurLSklad
                    AccountingProduct = New AjurLSkladExport(dbAppl, config.VATPrice)
                ' GeneralExport and C1C_1 share GenericXMLExport. In the export Select, however,
                ' only GeneralExport has its own branch; C1C_1 falls into Case Else, whose dialog
                ' offers both .txt and .xml.
                Case AccountingProducts.GeneralExport, AccountingProducts.C1C_1
                    AccountingProduct = New GenericXMLExport(dbAppl, config.VATPrice)
                Case AccountingProducts.C1C_2
                    AccountingProduct = New ExportTo1C_v2(dbAppl, config.VATPrice, config.VATRegistration, config.ActiveUserID)
                Case Else
                    AccountingProduct = Nothing
            End Select

            'Filling of data to export

            'Filling of purchase invoice data.
            If Me.chbIvoiceIN.Checked Then
                ' Each document group uses the same pattern. Filter index 1 takes an integer range
                ' parsed from the From/To text boxes with CInt. Any other index takes dates stored
                ' in their Tag properties. Text such as "abc" makes CInt throw an
                ' InvalidCastException, which reaches the general Catch and ErrorReport.
                If Me.cmbReceivedInvoicesFilter.SelectedIndex = 1 Then
                    AccountingProduct.FillPurchaseInvoiceData(CInt(tbInvINDateFrom.Text), CInt(tbInvINDateTo.Text), FilterObject)
                Else
                    AccountingProduct.FillPurchaseInvoiceData(CDate(tbInvINDateFrom.Tag), CDate(tbInvINDateTo.Tag), FilterObject)
                End If
            End If

            'Filling of goods receipt data.
            If Me.chbDelivery.Checked Then
                ' Goods receipts are filled without FilterObject, so the object filter never
                ' narrows this group.
                If Me.cmbPurchasesFilter.SelectedIndex = 1 Then
                    AccountingProduct.FillPurchaseReceiptData(CInt(Me.tbDeliveryDateFrom.Text), CInt(Me.tbDeliveryDateTo.Text))
                Else
                    AccountingProduct.FillPurchaseReceiptData(CDate(Me.tbDeliveryDateFrom.Tag), CDate(Me.tbDeliveryDateTo.Tag))
                End If
            End If

            'Filling of sales invoice data.
            If Me.chbIvoiceOUT.Checked Then
                If Me.cmbIssuedInvoicesFilter.SelectedIndex = 1 Then
                    AccountingProduct.FillSaleInvoiceData(CInt(Me.tbInvOUTDateFrom.Text), CInt(Me.tbInvOUTDateTo.Text), FilterObject)
                Else
                    AccountingProduct.FillSaleInvoiceData(CDate(Me.tbInvOUTDateFrom.Tag), CDate(Me.tbInvOUTDateTo.Tag), FilterObject)
                End If
            End If

            'Filling the data for "Payments at point of sale".

            If Me.chbSalesReceipts.Checked Then
                If Me.cmbSalesFilter.SelectedIndex = 1 Then
                    ' Sale receipts take no object filter either; only the range, numeric or by
                    ' date, limits them.
                    AccountingProduct.FillSaleReceiptData(CInt(Me.tbSaleDateFrom.Text), CInt(Me.tbSaleDateTo.Text))
                Else
                    AccountingProduct.FillSaleReceiptData(CDate(Me.tbSaleDateFrom.Tag), CDate(Me.tbSaleDateTo.Tag))
                End If
            End If

            If Me.chbSalesCashStatement.Checked Then
                ' Cash statements are not reached through AccountingProduct's declared type. The
                ' call goes through a DeltaExport cast, runs only when the selected product value
                ' is 0, and always uses the dates in the Tag properties, with no numeric variant.
                If DirectCast(cmbProduct.SelectedItem, ComboItem).Value = 0 Then
                    DirectCast(AccountingProduct, DeltaExport).FillCashStatementData(CDate(Me.tbCashStatementFrom.Tag), CDate(Me.tbCashStatementTo.Tag))
                End If
            End If

            'Filling of debit note data.
            If Me.chbDebitNotes.Checked Then
                If Me.cmbDebitNotesFilter.SelectedIndex = 1 Then
                    ' Debit and credit notes both receive FilterObject, like invoices.
                    AccountingProduct.FillDebitNoteData(CInt(Me.tbDebitNotesDateFrom.Text), CInt(Me.tbDebitNotesDateTo.Text), FilterObject)
                Else
                    AccountingProduct.FillDebitNoteData(CDate(Me.tbDebitNotesDateFrom.Tag), CDate(Me.tbDebitNotesDateTo.Tag), FilterObject)
                End If
            End If

            'Filling of credit note data.
            If Me.chbCreditNotes.Checked Then
                If Me.cmbCreditNotesFilter.SelectedIndex = 1 Then
                    AccountingProduct.FillCreditNoteData(CInt(Me.tbCreditNotesDateFrom.Text), CInt(Me.tbCreditNotesDateTo.Text), FilterObject)
                Else
                    AccountingProduct.FillCreditNoteData(CDate(Me.tbCreditNotesDateFrom.Tag), CDate(Me.tbCreditNotesDateTo.Tag), FilterObject)
                End If
            End If

            'Filling of received credit note data.
            If Me.chbReceiveCreditNotes.Checked Then
                If Me.cmbReceiveCreditNotesFilter.SelectedIndex = 1 Then
                    ' Received credit notes take only the range and no object filter.
                    AccountingProduct.FillReceivedCreditNoteData(CInt(Me.tbReceiveCreditNotesDateFrom.Text), CInt(Me.tbReceiveCreditNotesDateTo.Text))
                Else
                    AccountingProduct.FillReceivedCreditNoteData(CDate(Me.tbReceiveCreditNotesDateFrom.Tag), CDate(Me.tbReceiveCreditNotesDateTo.Tag))
                End If
            End If

            'Filling of received debit note data.
            If Me.chbReceiveDebitNotes.Checked Then
                If Me.cmbReceiveDebitNotesFilter.SelectedIndex = 1 Then
                    ' Received debit notes follow the same rule as received credit notes: range
                    ' only.
                    AccountingProduct.FillReceivedDebitNoteData(CInt(Me.tbReceiveDebitNotesDateFrom.Text), CInt(Me.tbReceiveDebitNotesDateTo.Text))
                Else
                    AccountingProduct.FillReceivedDebitNoteData(CDate(Me.tbReceiveDebitNotesDateFrom.Tag), CDate(Me.tbReceiveDebitNotesDateTo.Tag))
                End If
            End If

            'Export data
            Select Case DirectCast(cmbProduct.SelectedItem, ComboItem).Value
                ' BusinessNavigator writes without a save dialog. The message then names the two
                ' fixed files it reports, plus the application data path, before the form closes
                ' with OK.
                Case AccountingProducts.BusinessNavigator
                    AccountingProduct.ExportData()
                    MIMessageBox.Show(String.Format(Dictionary.GetResource("strBusinessNavigatorExportSuccessful"), "BNIncoming.txt", "BNOutgoing.txt", CommonModule.GetApplicationDataPath), Dictionary.GetResource("strWarning"))
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                Case AccountingProducts.AjurLSklad
                    ' AjurLSklad also writes without asking for a file name, and the message lists
                    ' its two pairs of fixed file names in the application data path.
                    AccountingProduct.ExportData()
                    MIMessageBox.Show(String.Format(Dictionary.GetResource("strAjurSkladExportSuccessful"), "STOT.ISD, SDET.ISD", "RTOT.EID, RDET.EID", CommonModule.GetApplicationDataPath), Dictionary.GetResource("strWarning"))
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                ' BN 2.0 asks for one file per checked group. If a dialog is cancelled, that group
                ' keeps its default file name. The flag goes true if any dialog is confirmed, so
                ' ExportData runs if at least one was confirmed. This branch sets no DialogResult,
                ' so the form stays open.
                Case AccountingProducts.Standart17_BNavigator_2
                    Dim ExportToBN_v2 As ExportToBN_v2 = DirectCast(AccountingProduct, ExportToBN_v2)
                    Dim export As Boolean = False
                    ' Incoming and outgoing invoices share one sales file here. Ticking either
                    ' checkbox opens a single dialog, not two.
                    If Me.chbIvoiceIN.Checked OrElse Me.chbIvoiceOUT.Checked Then
                        Dim dlg As New MIFileDialog(MIFileDialog.WindowType.SaveFileDialog, Dictionary.GetResource("strHelpDeltaExp"), CommonModule.GetApplicationDataPath)
                        dlg.FileTypes = New String() {"*.txt"}
                        dlg.DefaultFileName = ExportToBN_v2.SalesFileName
                        If dlg.ShowDialog = DialogResult.OK Then
                            ExportToBN_v2.SalesFileName = dlg.FileName
                            export = True
                        End If
                    End If

                    ' Credit notes get their own file. Its default name comes from the exporter
                    ' before the user may change it.
                    If Me.chbCreditNotes.Checked Then
                        Dim dlg As New MIFileDialog(MIFileDialog.WindowType.SaveFileDialog, Dictionary.GetResource("strHelpDeltaExp"), CommonModule.GetApplicationDataPath)
                        dlg.FileTypes = New String() {"*.txt"}
                        dlg.DefaultFileName = ExportToBN_v2.CreditNotesFileName
                        If dlg.ShowDialog = DialogResult.OK Then
                            ExportToBN_v2.CreditNotesFileName = dlg.FileName
                            export = True
                        End If
                    End If

                    ' Debit notes are handled the same way as credit notes, with a separate file
                    ' name on the exporter.
                    If Me.chbDebitNotes.Checked Then
                        Dim dlg As New MIFileDialog(MIFileDialog.WindowType.SaveFileDialog, Dictionary.GetResource("strHelpDeltaExp"), CommonModule.GetApplicationDataPath)
                        dlg.FileTypes = New String() {"*.txt"}
                        dlg.DefaultFileName = ExportToBN_v2.DebitNotesFileName
                        If dlg.ShowDialog = DialogResult.OK Then
                            ExportToBN_v2.DebitNotesFileName = dlg.FileName
                            export = True
                        End If
                    End If

                    ' If every dialog is cancelled, or no matching checkbox is ticked, nothing is
                    ' written and the user sees no message.
                    If export Then
                        ExportToBN_v2.ExportData()
                    End If

                ' BN 3.0 mirrors the 2.0 flow with two differences. The sales file is offered only
                ' for outgoing invoices, and a fourth file is offered for payments.
                Case AccountingProducts.Standart17_BNavigator_3
                    Dim ExportToBN_v3 As ExportToBN_v3 = DirectCast(AccountingProduct, ExportToBN_v3)
                    Dim export As Boolean = False
                    ' Incoming invoices may have been filled above, but they get no file dialog in
                    ' this branch.
                    If Me.chbIvoiceOUT.Checked Then
                        Dim dlg As New MIFileDialog(MIFileDialog.WindowType.SaveFileDialog, Dictionary.GetResource("strHelpDeltaExp"), CommonModule.GetApplicationDataPath)
                        dlg.FileTypes = New String() {"*.txt"}
                        dlg.DefaultFileName = ExportToBN_v3.SalesFileName
                        If dlg.ShowDialog = DialogResult.OK Then
                            ExportToBN_v3.SalesFileName = dlg.FileName
                            export = True
                        End If
                    End If

                    If Me.chbCreditNotes.Checked Then
                        Dim dlg As New MIFileDialog(MIFileDialog.WindowType.SaveFileDialog, Dictionary.GetResource("strHelpDeltaExp"), CommonModule.GetApplicationDataPath)
                        dlg.FileTypes = New String() {"*.txt"}
                        dlg.DefaultFileName = ExportToBN_v3.CreditNotesFileName
                        If dlg.ShowDialog = DialogResult.OK Then
                            ExportToBN_v3.CreditNotesFileName = dlg.FileName
                            export = True
                        End If
                    End If

                    If Me.chbDebitNotes.Checked Then
                        Dim dlg As New MIFileDialog(MIFileDialog.WindowType.SaveFileDialog, Dictionary.GetResource("strHelpDeltaExp"), CommonModule.GetApplicationDataPath)
                        dlg.FileTypes = New String() {"*.txt"}
                        dlg.DefaultFileName = ExportToBN_v3.DebitNotesFileName
                        If dlg.ShowDialog = DialogResult.OK Then
                            ExportToBN_v3.DebitNotesFileName = dlg.FileName
                            export = True
                        End If
                    End If

                    ' The payments file is offered only when the same checkbox that went to the
                    ' ExportToBN_v3 constructor is ticked.
                    If Me.chbExportPayments.Checked Then
                        Dim dlg As New MIFileDialog(MIFileDialog.WindowType.SaveFileDialog, Dictionary.GetResource("strHelpDeltaExp"), CommonModule.GetApplicationDataPath)
                        dlg.FileTypes = New String() {"*.txt"}
                        dlg.DefaultFileName = ExportToBN_v3.PaymentsFileName
                        If dlg.ShowDialog = DialogResult.OK Then
                            ExportToBN_v3.PaymentsFileName = dlg.FileName
                            export = True
                        End If
                    End If

                    ' ExportData runs if at least one file dialog was confirmed. Like the other
                    ' numbered BN branches, this one leaves the form open afterwards.
                    If export Then
                        ExportToBN_v3.ExportData()
                    End If

                ' BN 4.0 uses the same three-file flow as 2.0: one sales file for either invoice
                ' direction, plus separate credit and debit note files.
                Case AccountingProducts.Standart17_BNavigator_4
                    Dim ExportToBN_v4 As ExportToBN_v4 = DirectCast(AccountingProduct, ExportToBN_v4)
                    Dim export As Boolean = False
                    ' Either invoice checkbox opens the single sales-file dialog, matching the 2.0
                    ' branch.
                    If Me.chbIvoiceIN.Checked OrElse Me.chbIvoiceOUT.Checked Then
                        Dim dlg As New MIFileDialog(MIFileDialog.WindowType.SaveFileDialog, Dictionary.GetResource("strHelpDeltaExp"), CommonModule.GetApplicationDataPath)
                        dlg.FileTypes = New String() {"*.txt"}
                        dlg.DefaultFileName = ExportToBN_v4.SalesFileName
                        If dlg.ShowDialog = DialogResult.OK Then
                            ExportToBN_v4.SalesFileName = dlg.FileName
                            export = True
                        End If
                    End If

                    If Me.chbCreditNotes.Checked Then
                        Dim dlg As New MIFileDialog(MIFileDialog.WindowType.SaveFileDialog, Dictionary.GetResource("strHelpDeltaExp"), CommonModule.GetApplicationDataPath)
                        dlg.FileTypes = New String() {"*.txt"}
                        dlg.DefaultFileName = ExportToBN_v4.CreditNotesFileName
                        If dlg.ShowDialog = DialogResult.OK Then
                            ExportToBN_v4.CreditNotesFileName = dlg.FileName
                            export = True
                        End If
                    End If

                    If Me.chbDebitNotes.Checked Then
                        Dim dlg As New MIFileDialog(MIFileDialog.WindowType.SaveFileDialog, Dictionary.GetResource("strHelpDeltaExp"), CommonModule.GetApplicationDataPath)
                        dlg.FileTypes = New String() {"*.txt"}
                        dlg.DefaultFileName = ExportToBN_v4.DebitNotesFileName
                        If dlg.ShowDialog = DialogResult.OK Then
                            ExportToBN_v4.DebitNotesFileName = dlg.FileName
                            export = True
                        End If
                    End If

                    ' With no confirmed dialog, the 4.0 exporter writes nothing.
                    If export Then
                        ExportToBN_v4.ExportData()
                    End If
                ' The partners export writes one .txt file through ExportFileName. It closes the
                ' form only after the user confirms the dialog, and it shows no success message.
                Case AccountingProducts.Standart17_BNavigator_Partners
                    Dim dlg As New MIFileDialog(MIFileDialog.WindowType.SaveFileDialog, Dictionary.GetResource("strHelpDeltaExp"), CommonModule.GetApplicationDataPath)
                    dlg.FileTypes = New String() {"*.txt"}
                    dlg.DefaultFileName = AccountingProduct.ExportFileName

                    If dlg.ShowDialog = DialogResult.OK Then
                        AccountingProduct.ExportFileName = dlg.FileName
                        AccountingProduct.ExportData()
                        Me.DialogResult = DialogResult.OK
                        Me.Close()
                    End If

                ' GeneralExport restricts the dialog to .xml. After writing, the message shows the
                ' chosen file name before the form closes with OK.
                Case AccountingProducts.GeneralExport
                    Dim dlg As New MIFileDialog(MIFileDialog.WindowType.SaveFileDialog, Dictionary.GetResource("strHelpDeltaExp"), CommonModule.GetApplicationDataPath)
                    dlg.FileTypes = New String() {"*.xml"}
                    dlg.DefaultFileName = AccountingProduct.ExportFileName

                    If dlg.ShowDialog = DialogResult.OK Then
                        AccountingProduct.ExportFileName = dlg.FileName
                        AccountingProduct.ExportData()
                        MIMessageBox.Show(Dictionary.GetResource("strDeltaExpOK") & AccountingProduct.ExportFileName & ".", Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
                        Me.DialogResult = DialogResult.OK
                        Me.Close()
                    End If

                ' Every product without its own branch above ends here, including Delta, EDK,
                ' AjurL, C1C_1 and C1C_2. Each is offered .txt or .xml and writes to the single
                ' ExportFileName.
                Case Else
                    Dim dlg As New MIFileDialog(MIFileDialog.WindowType.SaveFileDialog, Dictionary.GetResource("strHelpDeltaExp"), CommonModule.GetApplicationDataPath)
                    dlg.FileTypes = New String() {"*.txt", "*.xml"}
                    dlg.DefaultFileName = AccountingProduct.ExportFileName

                    ' Cancelling leaves the data gathered but unwritten, and the form stays open
                    ' for another attempt.
                    If dlg.ShowDialog = DialogResult.OK Then
                        AccountingProduct.ExportFileName = dlg.FileName
                        AccountingProduct.ExportData()
                        MIMessageBox.Show(Dictionary.GetResource("strDeltaExpOK") & AccountingProduct.ExportFileName & ".", Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
                        Me.DialogResult = DialogResult.OK
                        Me.Close()
                    End If
            End Select

        Catch ce As DatabaseConnectionException
            MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
        Catch ns As DatabaseNoSpaceException
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
        Catch cr As DatabaseCorruptedException
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
        Catch ex As Exception
            ' Any other failure, such as a CInt or CDate conversion error on a range field, is
            ' reported through ErrorReport under the given label.
            ErrorReport.ShowError(ex, "DeltaExportForm.btnOK", Dictionary.GetResource("strExportError"))
        End Try
        ' This runs after any handled exception too, so the busy state is cleared whether the
        ' export succeeded, was cancelled or failed in a way the Catch blocks handled.
        CommonModule.Busy(False)
    End Sub

End Class
End Namespace
