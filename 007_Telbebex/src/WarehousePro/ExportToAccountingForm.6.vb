' Checks the export form's settings before an export runs. ValidateForm walks each document-type
' section in a fixed order. For each checked section, it passes the From and To dates held in the
' text boxes' Tag values through ValidateDates and then compares them. It stops at the first
' failure, after showing a warning and focusing the offending box. The last check requires at
' least one document type to be checked. ValidateDates shows its own message, so callers only move
' focus and return False.
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Resources
Namespace WarehousePro
Partial Public Class ExportToAccountingForm
    Inherits Controls.MIForm

    ''' <summary>
    ''' The numbering must match the values stored in the cmbProduct items, because ValidateForm
    ''' compares ComboItem.Value against these members. TelbebexDelta is 0 and each later member
    ''' counts up by one, so Standart17_BNavigator_Partners is 4. Inserting or reordering members
    ''' shifts every value after that point.
    ''' </summary>
    Private Enum AccountingProducts
        TelbebexDelta = 0
        BusinessNavigator
        Standart17_BNavigator_2
        Standart17_BNavigator_3
        Standart17_BNavigator_Partners
        EDK
        AjurL
        AjurLSklad
        GeneralExport
        C1C_1
        C1C_2
        Standart17_BNavigator_4
    End Enum

    ''' <summary>
    ''' Needs cmbProduct to have a selected ComboItem, because its Value is read directly;
    ''' DirectCast fails on any other item type. Each section needs its checkbox checked and, for
    ''' every section except the cash statement, BrowseButton set on its From box; otherwise the
    ''' section is skipped. Because the none-checked test comes last, a form with nothing ticked
    ''' passes every section and is rejected only there.
    ''' </summary>
    Private Function ValidateForm() As Boolean
        ' Value 4 returns True before any date or selection check, so this product is accepted
        ' even with no document type checked.
        If DirectCast(cmbProduct.SelectedItem, ComboItem).Value = AccountingProducts.Standart17_BNavigator_Partners Then
            Return True
        End If
        ' Only the From box's BrowseButton gates the section; the To box's flag is never read.
        ' Each Tag is converted to Date at the call, so a Tag that cannot convert throws instead
        ' of showing a warning.
        If chbIvoiceIN.Checked AndAlso tbInvINDateFrom.BrowseButton Then
            If Not ValidateDates(tbInvINDateFrom.Tag) Then
                tbInvINDateFrom.Focus()
                Return False
            End If
            If Not ValidateDates(tbInvINDateTo.Tag) Then
                tbInvINDateTo.Focus()
                Return False
            End If
            ' The comparison is strictly greater, so equal From and To dates pass. If From is day
            ' 10 and To is day 5, the warning shows and focus goes to the From box, not the To
            ' box.
            If CDate(tbInvINDateFrom.Tag) > CDate(tbInvINDateTo.Tag) Then
                ' The same resource message is reused by every section, so the focused box is the
                ' only hint to which range is wrong.
                MIMessageBox.Show(Dictionary.GetResource("strEndDateLessStar"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                tbInvINDateFrom.Focus()
                Return False
            End If
        End If
        ' Same pattern as the incoming invoice section, applied to the delivery range.
        If chbDelivery.Checked AndAlso tbDeliveryDateFrom.BrowseButton Then
            If Not ValidateDates(tbDeliveryDateFrom.Tag) Then
                tbDeliveryDateFrom.Focus()
                Return False
            End If
            If Not ValidateDates(tbDeliveryDateTo.Tag) Then
                tbDeliveryDateTo.Focus()
                Return False
            End If
            If CDate(tbDeliveryDateFrom.Tag) > CDate(tbDeliveryDateTo.Tag) Then
                MIMessageBox.Show(Dictionary.GetResource("strEndDateLessStar"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                tbDeliveryDateFrom.Focus()
                Return False
            End If
        End If
        ' Outgoing invoices follow the same three steps: From date, To date, then order.
        If chbIvoiceOUT.Checked AndAlso tbInvOUTDateFrom.BrowseButton Then
            If Not ValidateDates(tbInvOUTDateFrom.Tag) Then
                tbInvOUTDateFrom.Focus()
                Return False
            End If
            If Not ValidateDates(tbInvOUTDateTo.Tag) Then
                tbInvOUTDateTo.Focus()
                Return False
            End If
            If CDate(tbInvOUTDateFrom.Tag) > CDate(tbInvOUTDateTo.Tag) Then
                MIMessageBox.Show(Dictionary.GetResource("strEndDateLessStar"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                tbInvOUTDateFrom.Focus()
                Return False
            End If
        End If
        ' Sales receipts keep the BrowseButton gate, unlike the cash statement section below.
        If chbSalesReceipts.Checked AndAlso tbSaleDateFrom.BrowseButton Then
            If Not ValidateDates(tbSaleDateFrom.Tag) Then
                tbSaleDateFrom.Focus()
                Return False
            End If
            If Not ValidateDates(tbSaleDateTo.Tag) Then
                tbSaleDateTo.Focus()
                Return False
            End If
            If CDate(tbSaleDateFrom.Tag) > CDate(tbSaleDateTo.Tag) Then
                MIMessageBox.Show(Dictionary.GetResource("strEndDateLessStar"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                tbSaleDateFrom.Focus()
                Return False
            End If
        End If
        ' No BrowseButton condition here, so both cash statement dates are validated whenever the
        ' box is checked.
        If chbSalesCashStatement.Checked Then
            If Not ValidateDates(tbCashStatementFrom.Tag) Then
                tbCashStatementFrom.Focus()
                Return False
            End If
            If Not ValidateDates(tbCashStatementTo.Tag) Then
                tbCashStatementTo.Focus()
                Return False
            End If
            If CDate(tbCashStatementFrom.Tag) > CDate(tbCashStatementTo.Tag) Then
                MIMessageBox.Show(Dictionary.GetResource("strEndDateLessStar"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                tbCashStatementFrom.Focus()
                Return False
            End If
        End If
        ' The four note sections repeat the same pattern with their own From/To boxes; a new
        ' section must copy all three checks and its own focus targets.
        If chbDebitNotes.Checked AndAlso tbDebitNotesDateFrom.BrowseButton Then
            If Not ValidateDates(tbDebitNotesDateFrom.Tag) Then
                tbDebitNotesDateFrom.Focus()
                Return False
            End If
            If Not ValidateDates(tbDebitNotesDateTo.Tag) Then
                tbDebitNotesDateTo.Focus()
                Return False
            End If
            If CDate(tbDebitNotesDateFrom.Tag) > CDate(tbDebitNotesDateTo.Tag) Then
                MIMessageBox.Show(Dictionary.GetResource("strEndDateLessStar"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                tbDebitNotesDateFrom.Focus()
                Return False
            End If
        End If
        If chbCreditNotes.Checked AndAlso tbCreditNotesDateFrom.BrowseButton Then
            If Not ValidateDates(tbCreditNotesDateFrom.Tag) Then
                tbCreditNotesDateFrom.Focus()
                Return False
            End If
            If Not ValidateDates(tbCreditNotesDateTo.Tag) Then
                tbCreditNotesDateTo.Focus()
                Return False
            End If
            If CDate(tbCreditNotesDateFrom.Tag) > CDate(tbCreditNotesDateTo.Tag) Then
                MIMessageBox.Show(Dictionary.GetResource("strEndDateLessStar"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                tbCreditNotesDateFrom.Focus()
                Return False
            End If
        End If
        ' Received debit notes use their own pair of boxes, separate from the issued debit notes
        ' above.
        If chbReceiveDebitNotes.Checked AndAlso tbReceiveDebitNotesDateFrom.BrowseButton Then
            If Not ValidateDates(tbReceiveDebitNotesDateFrom.Tag) Then
                tbReceiveDebitNotesDateFrom.Focus()
                Return False
            End If
            If Not ValidateDates(tbReceiveDebitNotesDateTo.Tag) Then
                tbReceiveDebitNotesDateTo.Focus()
                Return False
            End If
            If CDate(tbReceiveDebitNotesDateFrom.Tag) > CDate(tbReceiveDebitNotesDateTo.Tag) Then
                MIMessageBox.Show(Dictionary.GetResource("strEndDateLessStar"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                tbReceiveDebitNotesDateFrom.Focus()
                Return False
            End If
        End If
        If chbReceiveCreditNotes.Checked AndAlso tbReceiveCreditNotesDateFrom.BrowseButton Then
            If Not ValidateDates(tbReceiveCreditNotesDateFrom.Tag) Then
                tbReceiveCreditNotesDateFrom.Focus()
                Return False
            End If
            If Not ValidateDates(tbReceiveCreditNotesDateTo.Tag) Then
                tbReceiveCreditNotesDateTo.Focus()
                Return False
            End If
            If CDate(tbReceiveCreditNotesDateFrom.Tag) > CDate(tbReceiveCreditNotesDateTo.Tag) Then
                MIMessageBox.Show(Dictionary.GetResource("strEndDateLessStar"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                tbReceiveCreditNotesDateFrom.Focus()
                Return False
            End If
        End If
        ' Covers the nine document checkboxes. The non-short-circuit And evaluates every operand,
        ' which gives the same result as AndAlso here. A checked box whose section was skipped for
        ' BrowseButton still counts as a selection.
        If Not chbDelivery.Checked And Not chbIvoiceIN.Checked And Not chbIvoiceOUT.Checked And _
        Not chbSalesReceipts.Checked And Not chbSalesCashStatement.Checked And Not chbDebitNotes.Checked _
        And Not chbCreditNotes.Checked And Not chbReceiveDebitNotes.Checked And Not chbReceiveCreditNotes.Checked Then
            MIMessageBox.Show(Dictionary.GetResource("strNotSelectedDocType"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
            Return False
        End If
        ' Reached only when at least one type is checked and every checked, gated section had two
        ' valid dates in order.
        Return True
    End Function
    ''' <summary>
    ''' Receives the Tag already converted to Date. If Tag is Nothing, the conversion yields
    ''' Date.MinValue. The method returns False after showing the invalid-date warning, so callers
    ''' must not show a second message.
    ''' </summary>
    Private Function ValidateDates(ByVal TheDate As Date) As Boolean
        ' Date.MinValue is treated as an empty date, so an unset Tag falls to the Else branch and
        ' is rejected.
        If TheDate > Date.MinValue Then
            If Not IsDate(TheDate) Then
                MIMessageBox.Show(Dictionary.GetResource("strNotValidDate"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Return False
            End If
        Else
            MIMessageBox.Show(Dictionary.GetResource("strNotValidDate"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
            Return False
        End If

        ' Any date later than Date.MinValue that passes IsDate is accepted; the order of From and
        ' To is checked by the caller.
        Return True
    End Function

End Class
End Namespace
