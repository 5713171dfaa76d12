' Handles the OK action of a document-picking form, driven by the mode held in
' m_ChosenDocumentType. The focused grid row is first read into the m_Selected* fields. The mode
' then decides what happens next. The cancel modes ask for confirmation, then delete, log and drop
' the row while the form stays open. The union modes check that a multi-row selection belongs to
' one partner and object before merging. The invoice, delivery and supplier modes copy the
' selected rows into m_Accounts and close with DialogResult.OK, so whoever opened the form can
' read the collected fields afterwards.
Imports Telbebex.Resources.Dictionary
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Data.Utilities
Imports Telbebex.Documents
Imports Telbebex.Reports
Imports System.Data.SqlClient
Imports CrystalDecisions.Shared
Imports TelbebexDataSource.DbDataSet
Imports CrystalDecisions.CrystalReports.Engine
Imports Telbebex.Common.Classes
Imports Telbebex.Setup
Imports System.Transactions
Imports Telbebex.Managers

Namespace Operations
Partial Public Class ChooseDocumentForm
    Inherits Telbebex.Controls.MIForm

#Region " Members "

    ' Access selection

#End Region

    ''' <summary>
    ''' Turns the grid selection into either an immediate action or a set of result fields, then
    ''' usually closes the form with OK. Every failed check shows a message and returns with the
    ''' form still open, so the user can change the selection and try again.
    ''' </summary>
    Private Sub ProcessOK()
        ' With no focused row nothing happens at all, not even in modes that work on the selected
        ' rows rather than the current one.
        If dgView.CurrentRow IsNot Nothing Then
            Dim strLog As String
            ' Kept as text only for the log messages; the numeric copy is parsed separately below.
            Dim strDocNumber As String = dgView.CurrentRow.Cells("DocumentNo").Value.ToString()
            Dim docDate As Date
            ' The grid's data source names the date column DocumentDate in the
            ' DeliveryForInputControl mode and DocDate in every other mode. Reading the wrong name
            ' would fail on the row view.
            If m_ChosenDocumentType = DocumentType.DeliveryForInputControl Then
                docDate = CDate(CType(dgView.CurrentRow.DataBoundItem, DataRowView)("DocumentDate"))
            Else
                docDate = CDate(CType(dgView.CurrentRow.DataBoundItem, DataRowView)("DocDate"))
            End If
            ' These fields come from the focused row (CurrentRow). In multi-select modes that row
            ' may be only one of several selected rows, so callers that need every row use
            ' m_Accounts or m_SelectedItems instead.
            m_SelectedDocNumber = CLng(dgView.CurrentRow.Cells("DocumentNo").Value)
            ' The DocumentType column is optional. When it is absent, m_SelectedDocType keeps
            ' whatever value it already had.
            If dgView.Columns.Contains("DocumentType") Then
                m_SelectedDocType = CInt(dgView.CurrentRow.Cells("DocumentType").Value)
            End If
            ' AndAlso short-circuits, so CInt never runs on a DBNull cell, which would throw. A
            ' null or zero OperType leaves m_SelectedOpertype unchanged.
            If Not IsDBNull(dgView.CurrentRow.Cells("OperType").Value) AndAlso CInt(dgView.CurrentRow.Cells("OperType").Value) <> 0 Then
                m_SelectedOpertype = CType(dgView.CurrentRow.Cells("OperType").Value, TOperType)
            End If
            m_SelectedDocDate = docDate

            Select Case m_ChosenDocumentType
                ' Each cancel mode follows the same order: confirm, delete, write the application
                ' log, remove the grid row, re-apply the filter, then call CloseIfNoDocuments. If
                ' DeleteInvoice throws, the steps after it are skipped, so the row stays visible
                ' and nothing is logged.
                Case DocumentType.InvoicePublishCancel
                    If MIMessageBox.Show(GetResource("strConfirmInvoiceCancel"), GetResource("strHelpDeletePublishedInvoice"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then
                        Dim docType As TDocumentType = TDocumentType.Invoice
                        ' Only this mode passes a row-specific document type to DeleteInvoice, and
                        ' it falls back to Invoice when the grid has no DocumentType column. The
                        ' other cancel modes always pass Invoice.
                        If dgView.Columns.Contains("DocumentType") Then
                            docType = CType(dgView.CurrentRow.Cells("DocumentType").Value, TDocumentType)
                        End If
                        DeleteInvoice(DocumentType.InvoicePublishCancel, docType)
                        strLog = String.Format(GetResource("strPublishInvoiceCancel"), strDocNumber, docDate.ToShortDateString())
                        dbApplication.ApplicationLog(strLog, m_Config.ActiveUserID)
                        dgView.Rows.Remove(dgView.CurrentRow)
                        ApplyFilter()
                        CloseIfNoDocuments()
                    End If

                Case DocumentType.InvoiceReceiveCancel
                    If MIMessageBox.Show(GetResource("strConfirmInvoiceCancel"), GetResource("strHelpDeleteReceivedInvoice"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then
                        DeleteInvoice(DocumentType.InvoiceReceiveCancel, TDocumentType.Invoice)
                        ' Unlike the other cancel modes, this log entry is built with
                        ' GetResStringWithParams and carries only the document number, not the
                        ' date.
                        strLog = GetResStringWithParams(GetResource("strReceiveInvoiceCancel"), New String() {strDocNumber})
                        dbApplication.ApplicationLog(strLog, m_Config.ActiveUserID)
                        dgView.Rows.Remove(dgView.CurrentRow)
                        ApplyFilter()
                        CloseIfNoDocuments()
                    End If

                Case DocumentType.CreditNoteCancel
                    If MIMessageBox.Show(GetResource("strConfirmCreditNoteCancel"), GetResource("strCreditNoteCancel"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then
                        DeleteInvoice(DocumentType.CreditNoteCancel, TDocumentType.Invoice)
                        strLog = String.Format(GetResource("strCreditNoteCancel1"), strDocNumber, docDate.ToShortDateString())
                        dbApplication.ApplicationLog(strLog, m_Config.ActiveUserID)
                        dgView.Rows.Remove(dgView.CurrentRow)
                        ApplyFilter()
                        CloseIfNoDocuments()
                    End If

                Case DocumentType.DebitNoteCancel
                    If MIMessageBox.Show(GetResource("strConfirmDebitNoteCancel"), GetResource("strDebitNoteCancel"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then
                        DeleteInvoice(DocumentType.DebitNoteCancel, TDocumentType.Invoice)
                        strLog = String.Format(GetResource("strDebitNoteCancel1"), strDocNumber, docDate.ToShortDateString())
                        dbApplication.ApplicationLog(strLog, m_Config.ActiveUserID)
                        dgView.Rows.Remove(dgView.CurrentRow)
                        ApplyFilter()
                        CloseIfNoDocuments()
                    End If

                ' This mode reuses the prompts and log text of DebitNoteCancel. Only the mode
                ' value handed to DeleteInvoice differs.
                Case DocumentType.ReceiveDebitNoteCancel
                    If MIMessageBox.Show(GetResource("strConfirmDebitNoteCancel"), GetResource("strDebitNoteCancel"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then
                        DeleteInvoice(DocumentType.ReceiveDebitNoteCancel, TDocumentType.Invoice)
                        strLog = String.Format(GetResource("strDebitNoteCancel1"), strDocNumber, docDate.ToShortDateString())
                        dbApplication.ApplicationLog(strLog, m_Config.ActiveUserID)
                        dgView.Rows.Remove(dgView.CurrentRow)
                        ApplyFilter()
                        CloseIfNoDocuments()
                    End If

                ' This mode mirrors CreditNoteCancel in the same way: same messages, different
                ' mode passed to DeleteInvoice.
                Case DocumentType.ReceiveCreditNoteCancel
                    If MIMessageBox.Show(GetResource("strConfirmCreditNoteCancel"), GetResource("strCreditNoteCancel"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then
                        DeleteInvoice(DocumentType.ReceiveCreditNoteCancel, TDocumentType.Invoice)
                        strLog = String.Format(GetResource("strCreditNoteCancel1"), strDocNumber, docDate.ToShortDateString())
                        dbApplication.ApplicationLog(strLog, m_Config.ActiveUserID)
                        dgView.Rows.Remove(dgView.CurrentRow)
                        ApplyFilter()
                        CloseIfNoDocuments()
                    End If

                Case DocumentType.UnionSales
                    ' A union needs at least two selected documents. With one row selected, a
                    ' warning is shown and the form stays open.
                    If dgView.SelectedRows.Count < 2 Then
                        MIMessageBox.Show(GetResource("strUnionErrorCount"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    If MIMessageBox.Show(GetResource("strConfirmUnion"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then
                        ' The list is cleared so a second attempt in the same form does not pile
                        ' onto items from an earlier try.
                        m_SelectedItems.Clear()
                        For i As Integer = 0 To dgView.SelectedRows.Count - 1
                            m_DocData.Acct = CInt(dgView.SelectedRows(i).Cells("DocumentNo").Value)
                            m_DocData.DocumentDate = CDate(dgView.SelectedRows(i).Cells("DocumentDate").Value).ToShortDateString()
                            m_SelectedItems.Add(m_DocData)
                            ' Each row is compared only with the row before it, which is enough
                            ' because equality carries along the chain. For rows A, B, C, the
                            ' checks A=B and B=C together mean all three share one PartnerID and
                            ' ObjectID.
                            If i > 0 Then
                                If CInt(CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("PartnerID")) <> CInt(CType(dgView.SelectedRows(i - 1).DataBoundItem, DataRowView)("PartnerID")) Then
                                    MIMessageBox.Show(GetResource("strUnionErrorPartner"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                                    Exit Sub
                                End If
                                If CInt(CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("ObjectID")) <> CInt(CType(dgView.SelectedRows(i - 1).DataBoundItem, DataRowView)("ObjectID")) Then
                                    MIMessageBox.Show(GetResource("strUnionErrorObject"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                                    Exit Sub
                                End If
                            End If
                            ' Any selected row whose IsDefault is non-zero blocks the whole union.
                            ' This runs for the first row too, before any neighbour comparison.
                            If CInt(CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("IsDefault")) <> 0 Then
                                MIMessageBox.Show(GetResource("strUnionErrorInvoice"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                                Exit Sub
                            End If
                        Next
                        ' UnionSales runs only after every selected row has passed the checks, and
                        ' the form closes with OK only after it returns.
                        UnionSales()
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Me.Close()
                    End If

                ' Both consignation modes share one body; the only difference is the flag passed
                ' to UnionConsignations below. Note that the too-few-rows message here uses an
                ' Error icon, where the sales union uses Warning.
                Case DocumentType.UnionConsignations, DocumentType.UnionConsignationsBySupplier
                    If dgView.SelectedRows.Count < 2 Then
                        MIMessageBox.Show(GetResource("strUnionErrorCount"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
                        Exit Sub
                    End If
                    If MIMessageBox.Show(GetResource("strConfirmUnion"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then
                        m_SelectedItems.Clear()
                        For i As Integer = 0 To dgView.SelectedRows.Count - 1
                            m_DocData.Acct = CInt(dgView.SelectedRows(i).Cells("DocumentNo").Value)
                            m_DocData.DocumentDate = CDate(dgView.SelectedRows(i).Cells("DocumentDate").Value).ToShortDateString()
                            m_SelectedItems.Add(m_DocData)
                            If i > 0 Then
                                If CInt(CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("PartnerID")) <> CInt(CType(dgView.SelectedRows(i - 1).DataBoundItem, DataRowView)("PartnerID")) Then
                                    MIMessageBox.Show(GetResource("strUnionErrorPartner"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                                    Exit Sub
                                End If
                                If CInt(CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("ObjectID")) <> CInt(CType(dgView.SelectedRows(i - 1).DataBoundItem, DataRowView)("ObjectID")) Then
                                    MIMessageBox.Show(GetResource("strUnionErrorObject"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                                    Exit Sub
                                End If
                            End If
                            ' Unlike the sales union, a flagged row is rejected only when its
                            ' ConsigQtty is also at or below 0.0000001, which treats tiny
                            ' floating-point leftovers as zero. For example, IsDefault=1 with
                            ' ConsigQtty=5 passes, while IsDefault=1 with ConsigQtty=0 stops the
                            ' union.
                            If CInt(CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("IsDefault")) <> 0 AndAlso CDbl(CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("ConsigQtty")) <= 0.0000001 Then
                                MIMessageBox.Show(GetResource("strUnionErrorInvoice"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                                Exit Sub
                            End If
                        Next
                        ' The comparison yields True only in UnionConsignationsBySupplier mode,
                        ' and False for UnionConsignations.
                        UnionConsignations(m_ChosenDocumentType = DocumentType.UnionConsignationsBySupplier)
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Me.Close()
                    End If

                Case DocumentType.Invoice, DocumentType.EditInvoice, DocumentType.PrintDebitNote, DocumentType.PrintCreditNote
                    ' VB array bounds are upper indices, so Count - 1 gives exactly one slot per
                    ' selected row. For example, three selected rows give New
                    ' SelectedAccountDetails(2), with slots 0 to 2.
                    m_Accounts = New SelectedAccountDetails(dgView.SelectedRows.Count - 1) {}
                    For i As Integer = 0 To dgView.SelectedRows.Count - 1
                        m_Accounts(i).Acct = CLng(dgView.SelectedRows(i).Cells("DocumentNo").Value)
                        m_Accounts(i).OperType = CType(CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("OperType"), TOperType)
                        m_Accounts(i).PartnerID = CInt(CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("PartID"))
                        ' EditInvoice fills m_Accounts but skips both checks below. Only the
                        ' invoice and print modes require matching partners and check for
                        ' already-issued invoices.
                        If m_ChosenDocumentType = DocumentType.Invoice OrElse m_ChosenDocumentType = DocumentType.PrintCreditNote OrElse m_ChosenDocumentType = DocumentType.PrintDebitNote Then
                            ' Partners are matched here by the DisplayCompany text, whereas the
                            ' delivery modes below compare the numeric PartID.
                            If i > 0 AndAlso CStr(CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("DisplayCompany")) <> CStr(CType(dgView.SelectedRows(i - 1).DataBoundItem, DataRowView)("DisplayCompany")) Then
                                MIMessageBox.Show(GetResource("strInvoiceErrorPartner"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                                Exit Sub
                            End If
                            If CInt(CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("IsDefault")) <> 0 Then
                                ' The ExistingInvoiceDuplicate setting decides how an
                                ' already-issued row is treated. Ask shows a prompt, No refuses,
                                ' and Yes lets the row through with no message.
                                If m_Config.ExistingInvoiceDuplicate = Configuration.CheckMatching.Ask Then
                                    Dim strMessage As String = String.Empty
                                    ' The prompt is worded for one or for several documents
                                    ' depending on how many rows are selected.
                                    If dgView.Rows.GetRowCount(DataGridViewElementStates.Selected) = 1 Then
                                        strMessage = GetResource("strInvoiceAlreadyIssuedWarning1")
                                    Else
                                        strMessage = GetResource("strInvoiceAlreadyIssuedWarning2")
                                    End If
                                    Dim result As MIMessageBox.DialogResult = MIMessageBox.Show(strMessage, GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question, GetResource("strDontAskMeAgain"), False)
                                    ' Yes with the checkbox ticked stores Yes and continues. No
                                    ' with the checkbox ticked stores No and aborts. Plain No
                                    ' aborts without saving. Plain Yes continues without saving. A
                                    ' stored choice takes effect from the next flagged row onward,
                                    ' so later rows in the same loop are not asked again.
                                    If result = MIMessageBox.DialogResult.Yes AndAlso MIMessageBox.CheckBoxChecked Then
                                        m_Config.ExistingInvoiceDuplicate = Configuration.CheckMatching.Yes
                                        m_Config.SaveChanges(dbApplication)
                                    ElseIf result = MIMessageBox.DialogResult.No AndAlso MIMessageBox.CheckBoxChecked Then
                                        m_Config.ExistingInvoiceDuplicate = Configuration.CheckMatching.No
                                        m_Config.SaveChanges(dbApplication)
                                        Exit Sub
                                    ElseIf result = MIMessageBox.DialogResult.No Then
                                        Exit Sub
                                    End If
                                ElseIf m_Config.ExistingInvoiceDuplicate = Configuration.CheckMatching.No Then
                                    MIMessageBox.Show(GetResource("strIssuedInvoiceError"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                                    Exit Sub
                                End If
                            End If
                        End If
                    Next
                    ' OK is set before Close, so the caller sees a successful result and can read
                    ' m_Accounts.
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Me.Close()

                ' These modes require every selected row to share one numeric PartID. A non-zero
                ' IsDefault is always refused, with no configurable override.
                Case DocumentType.DeliveryInvoice, DocumentType.InvoicingReceiveDebitNote, DocumentType.InvoicingReceiveCreditNote
                    m_Accounts = New SelectedAccountDetails(dgView.SelectedRows.Count - 1) {}
                    For i As Integer = 0 To dgView.SelectedRows.Count - 1
                        m_Accounts(i).Acct = CLng(dgView.SelectedRows(i).Cells("DocumentNo").Value)
                        m_Accounts(i).OperType = CType(CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("OperType"), TOperType)
                        m_Accounts(i).PartnerID = CInt(CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("PartID"))
                        ' The check starts at the second row, comparing it with the first.
                        ' m_Accounts is already allocated and partly filled when a mismatch
                        ' aborts.
                        If i > 0 AndAlso CInt(CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("PartID")) <> CInt(CType(dgView.SelectedRows(i - 1).DataBoundItem, DataRowView)("PartID")) Then
                            MIMessageBox.Show(GetResource("strInvoiceErrorPartner"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        If CInt(CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("IsDefault")) <> 0 Then
                            MIMessageBox.Show(GetResource("strDeliveryInvoiceError"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
                            Exit Sub
                        End If
                    Next
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Me.Close()

                ' No data is gathered here beyond the focused-row fields set above. Confirming
                ' simply closes with OK, and declining leaves the form open.
                Case DocumentType.RecalculatePriceIn
                    If MIMessageBox.Show(GetResource("strConfirmRecalculatePriceIn"), GetResource("strRecalculatePriceIn"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Me.Close()
                    End If

                ' Supplier-invoice selection copies every selected row without any partner or
                ' IsDefault check.
                Case DocumentType.SelectSupplierInvoice
                    m_Accounts = New SelectedAccountDetails(dgView.SelectedRows.Count - 1) {}
                    For i As Integer = 0 To dgView.SelectedRows.Count - 1
                        m_Accounts(i).Acct = CLng(dgView.SelectedRows(i).Cells("DocumentNo").Value)
                        m_Accounts(i).OperType = CType(CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("OperType"), TOperType)
                        m_Accounts(i).PartnerID = CInt(CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("PartID"))
                    Next
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Me.Close()

                Case DocumentType.DeliveryForInputControl
                    ' Only the first selected row is used, so this mode works with a single
                    ' document. A row with non-zero IsDefault is refused and the form stays open.
                    If CInt(CType(dgView.SelectedRows(0).DataBoundItem, DataRowView)("IsDefault")) <> 0 Then
                        MIMessageBox.Show(GetResource("strDeliveryInputControlError"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
                        Exit Sub
                    End If
                    ' A bound of 0 creates a one-element array holding just that row.
                    m_Accounts = New SelectedAccountDetails(0) {}
                    m_Accounts(0).Acct = CLng(dgView.SelectedRows(0).Cells("DocumentNo").Value)
                    m_Accounts(0).OperType = CType(CType(dgView.SelectedRows(0).DataBoundItem, DataRowView)("OperType"), TOperType)
                    m_Accounts(0).PartnerID = CInt(CType(dgView.SelectedRows(0).DataBoundItem, DataRowView)("PartID"))
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Me.Close()

                ' Modes not listed above close at once with OK, and the caller gets only the
                ' focused-row fields set at the start.
                Case Else
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Me.Close()
            End Select
        End If
    End Sub

End Class
End Namespace
