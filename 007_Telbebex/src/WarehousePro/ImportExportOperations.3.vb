' Sets up, guards and persists the import/export form. On load it removes tabs that the feature
' check or country setting excludes, fills the range pickers on both export tabs, builds the
' description table, limits the price-copy options by command line or user level, and then
' restores saved control states. On closing it keeps the form open while the light-exchange worker
' runs on its own tab, then saves the same control groups. Each .dat file is saved and restored
' with the same list of controls, so a control added to one list belongs in the matching call of
' the other handler.
Imports System.ComponentModel
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Resources.Dictionary

Namespace WarehousePro
Partial Public Class ImportExportOperations
    Inherits Telbebex.Controls.MIForm

    ''' <summary>
    ''' Plain wrapper over m_UserName, with no checks on the value.
    ''' </summary>
    Public Property UserName As String
        Get
            Return m_UserName
        End Get
        Set(ByVal value As String)
            m_UserName = value
        End Set
    End Property


    ''' <summary>
    ''' Escape sets a Cancel result and closes the form, but the key is still passed on to the base
    ''' class, whose return value is returned in every case.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function


    Private Sub ImportExportOperations_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The close is blocked only when the light-exchange tab is selected and its worker is
        ' busy; with any other tab selected, a running worker does not stop the close.
        If tabImportExport.SelectedTab Is tbpMWPLightExchange1 Then
            If Not bgwExchangeDataWHPL Is Nothing Then
                If bgwExchangeDataWHPL.IsBusy Then
                    e.Cancel = True
                End If
            End If
        End If


        ' The saves below run even when e.Cancel was set above, so the state is written again on
        ' the later close.
        Telbebex.Common.Serialization.Save("tbpCurrent.dat", Me, tabImportExport)

        Telbebex.Common.Serialization.Save("tbpImport.dat", Me, chbCopyFromRemovable, chbCopyPriceIn, chbCopyPriceOut)

        Telbebex.Common.Serialization.Save("tbpExport.dat", Me, cmbSaleDocorDate, cmbDeliveryDocorDate, cmbTransferDocorDate, cmbWasteDocorDate, cmbWriteOutDocorDate, _
                                              cmbOfferDocorDate, cmbRequestDocorDate, cmbProformDocorDate, cmbRefundDocOrDate, cmbCashBookDate, tbSaleFrom, tbSaleTo, tbDeliveryFrom, tbDeliveryTo, tbTransferFrom, tbTransferTo, _
            tbWasteFrom, tbWasteTo, tbWriteOutFrom, tbWriteOutTo, tbOfferFrom, tbOfferTo, tbRequestFrom, tbRequestTo, tbProformFrom, tbProformTo, tbRefundFrom, tbRefundTo, tbCashBookFrom, tbCashBookTo, _
            chbCopyToRemovable, chbOperationsAsDeliveries, chbTransferInvoices)

        Telbebex.Common.Serialization.Save("tbpExportInvoices.dat", Me, cmbSaleInvoiceDocOrDate, cmbDeliveryInvoiceDocOrDate, _
                                              cmbCreditNoteDocOrDate, cmbDebitNoteDocOrDate, tbSaleInvoiceFrom, tbSaleInvoiceTo, tbDeliveryInvoiceFrom, _
                                              tbDeliveryInvoiceTo, tbCreditNoteFrom, tbCreditNoteTo, tbDebitNoteFrom, tbDebitNoteTo, chbCopyToRemovableInvoice)

        Telbebex.Common.Serialization.Save("tbpAuditorExport.dat", Me, cmbAuditorExportFirm, tbAuditorExportObject, _
                                              cmbAuditorExportTypeSite, tbAuditorExportDateFrom, tbAuditorExportDateTo)

        Telbebex.Common.Serialization.Save("tbpAuditorImport.dat", Me, tbAuditorImportPartner, tbAuditorImportObject, _
                                              tbAuditorImportOperator, cmbAuditorImportTypeOperation)

    End Sub

    Private Sub ImportExportOperations_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Paired with Busy(False) at the end of the handler.
        Busy(True)
        DoEvents()

        FillOptionsTreeView()

        ' Removing a tab page from the tab control's collection hides it for the life of this
        ' form.
        If Not FeatureIsAvailableInternal() Then
            tabImportExport.Controls.Remove(tbpMelsatix1)
        End If

        If config.Country <> TCountry.Bulgaria Then
            tabImportExport.Controls.Remove(tbpAuditor)
        End If

        ' Each combo gets the document-number entry and then the date entry, so index 0 selects
        ' document number. cmbCashBookDate gets only the date entry, so its index 0 is the date.
        ' Each text box starts as " 0", with a leading space as written.
        For Each i As Control In tbpExport1.Controls
            If TypeOf i Is Telbebex.Controls.MIComboBox Then
                If i Is cmbCashBookDate Then
                    CType(i, Telbebex.Controls.MIComboBox).Items.Add(GetResource("strHeaderTextDate"))
                Else
                    CType(i, Telbebex.Controls.MIComboBox).Items.Add(GetResource("strDocNum"))
                    CType(i, Telbebex.Controls.MIComboBox).Items.Add(GetResource("strHeaderTextDate"))
                End If

                CType(i, Telbebex.Controls.MIComboBox).SelectedIndex = 0

            ElseIf TypeOf i Is Telbebex.Controls.MITextBox Then
                CType(i, Telbebex.Controls.MITextBox).Text = " 0"
            End If
        Next

        For Each i As Control In tbpExportInvoices1.Controls
            If TypeOf i Is Telbebex.Controls.MIComboBox Then
                CType(i, Telbebex.Controls.MIComboBox).Items.Add(GetResource("strDocNum"))
                CType(i, Telbebex.Controls.MIComboBox).Items.Add(GetResource("strHeaderTextDate"))

                CType(i, Telbebex.Controls.MIComboBox).SelectedIndex = 0

            ElseIf TypeOf i Is Telbebex.Controls.MITextBox Then
                CType(i, Telbebex.Controls.MITextBox).Text = " 0"
            End If
        Next


        ' The cash-book range boxes are reset after the loop: they start empty, get a browse
        ' button, accept non-numeric text and align left, unlike the other range boxes on the tab.
        tbCashBookFrom.Text = String.Empty
        tbCashBookTo.Text = String.Empty

        tbCashBookFrom.BrowseButton = True
        tbCashBookTo.BrowseButton = True

        tbCashBookFrom.NumbersOnly = False
        tbCashBookTo.NumbersOnly = False

        tbCashBookFrom.TextAlign = HorizontalAlignment.Left
        tbCashBookTo.TextAlign = HorizontalAlignment.Left

        DoEvents()


        ' Every column in the description table is a string, including the date and time columns.
        dtDescription = New DataTable("Description")
        dtDescription.Columns.Add("OperationRange", Type.GetType("System.String"))
        dtDescription.Columns.Add("UserName", Type.GetType("System.String"))
        dtDescription.Columns.Add("ExportDate", Type.GetType("System.String"))
        dtDescription.Columns.Add("ExportTime", Type.GetType("System.String"))

        ' The scalar can be Nothing or DBNull when no matching row exists; the ElseIf below checks
        ' both before converting.
        Dim iUserLevel As Object = dbApplication.ExecuteScalar("SELECT userlevel FROM users WHERE ID = ?", config.ActiveUserID)


        ' The command-line check takes precedence. For example, with "COFLEX" in the arguments and
        ' a user level of 0, only the out-price box is locked, and the in-price box stays enabled.
        If Command().ToLowerInvariant.Contains("coflex") Then
            chbCopyPriceOut.Enabled = False
            chbCopyPriceOut.Checked = False
        ElseIf Not iUserLevel Is Nothing AndAlso (Not IsDBNull(iUserLevel)) AndAlso CInt(iUserLevel) = 0 Then
            chbCopyPriceIn.Enabled = False
            chbCopyPriceIn.Checked = False
            chbCopyPriceOut.Enabled = False
            chbCopyPriceOut.Checked = False
        End If

        ' Busy is set again before the second stage of loading.
        Busy(True)

        DoEvents()

        CheckForLogFile()

        lblProgressStatus.Text = String.Empty

        LocalizeControlsByLanguage()
        Me.Initialize()

        ' The combos were filled above, so a restored selection has items to choose from.
        Telbebex.Common.Serialization.Restore("tbpCurrent.dat", Me, tabImportExport)

        ' The price boxes are restored after being locked above, so a locked box is cleared again
        ' after the restore.
        Telbebex.Common.Serialization.Restore("tbpImport.dat", Me, chbCopyFromRemovable, chbCopyPriceIn, chbCopyPriceOut)
        If Not chbCopyPriceIn.Enabled Then chbCopyPriceIn.Checked = False
        If Not chbCopyPriceOut.Enabled Then chbCopyPriceOut.Checked = False

        ' This control list matches the Save call in FormClosing, including cmbCashBookDate, which
        ' has only one entry.
        Telbebex.Common.Serialization.Restore("tbpExport.dat", Me, cmbSaleDocorDate, cmbDeliveryDocorDate, cmbTransferDocorDate, cmbWasteDocorDate, cmbWriteOutDocorDate, _
                                              cmbOfferDocorDate, cmbRequestDocorDate, cmbProformDocorDate, cmbRefundDocOrDate, cmbCashBookDate, tbSaleFrom, tbSaleTo, tbDeliveryFrom, tbDeliveryTo, tbTransferFrom, tbTransferTo, _
            tbWasteFrom, tbWasteTo, tbWriteOutFrom, tbWriteOutTo, tbOfferFrom, tbOfferTo, tbRequestFrom, tbRequestTo, tbProformFrom, tbProformTo, tbRefundFrom, tbRefundTo, tbCashBookFrom, tbCashBookTo, _
            chbCopyToRemovable, chbOperationsAsDeliveries, chbTransferInvoices)

        Telbebex.Common.Serialization.Restore("tbpExportInvoices.dat", Me, cmbSaleInvoiceDocOrDate, cmbDeliveryInvoiceDocOrDate, _
                                              cmbCreditNoteDocOrDate, cmbDebitNoteDocOrDate, tbSaleInvoiceFrom, tbSaleInvoiceTo, tbDeliveryInvoiceFrom, _
                                              tbDeliveryInvoiceTo, tbCreditNoteFrom, tbCreditNoteTo, tbDebitNoteFrom, tbDebitNoteTo, chbCopyToRemovableInvoice)

        Telbebex.Common.Serialization.Restore("tbpAuditorExport.dat", Me, cmbAuditorExportFirm, tbAuditorExportObject, _
                                              cmbAuditorExportTypeSite, tbAuditorExportDateFrom, tbAuditorExportDateTo)

        Telbebex.Common.Serialization.Restore("tbpAuditorImport.dat", Me, tbAuditorImportPartner, tbAuditorImportObject, _
                                              tbAuditorImportOperator, cmbAuditorImportTypeOperation)

        ' Runs after every Restore call.
        LoadConfigurations()
        InitAutoComplete()


        ' Clears the busy state set at the start of loading.
        Busy(False)

    End Sub

End Class
End Namespace
