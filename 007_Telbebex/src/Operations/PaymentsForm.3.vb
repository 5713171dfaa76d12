' Handles the payment actions of a grid of documents with outstanding amounts: group payment,
' paying or editing the current document, and due notices or statements. Each payment handler
' follows the same pattern. It reads the document, operation type and partner from the bound
' DataView, builds a Payments object, and shows an edit or list dialog. On OK it prints a receipt
' if asked, commits, logs and reloads. It then reapplies the filter and puts the current cell back
' on the handled document. The grid mouse handlers share the isColumnResized and isHeaderClicked
' flags so that header clicks change the sort order and never trigger a payment.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Resources
Imports Telbebex.Setup
Imports Telbebex.WarehousePro

Namespace Operations
Partial Public Class PaymentsForm
    Inherits MIForm

    ''' <summary>
    ''' Two modes, chosen by config.GroupPayment. By partner, the selected documents of one or more
    ''' partners are paid in one Payments dialog. Otherwise GroupPaymentByPartner is called once for
    ''' each distinct partner of the selection. Database exceptions of known kinds are logged and
    ''' turned into localized warnings, and anything else goes to ErrorReport.
    ''' </summary>
    Private Sub btnGroupPayment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGroupPayment.Click
        Try
            Dim lDocumentNo As Long
            Dim lOperType As TOperType

            Dim hasChanged As Boolean

            Dim dvGrid As DataView
            Dim intPartnerID As Integer
            ' Distinct partner IDs in first-seen order; in the by-partner mode its count decides
            ' whether the dialog shows a joined list of company names.
            Dim arPartners As New List(Of Integer)

            If config.GroupPayment = TGroupPayment.GroupPaymentByPartner Then
                ' Accumulates "Name, " for each new partner, so two partners give "A, B, " before
                ' the trailing separator is cut off.
                Dim sCompanies As String = String.Empty

                If dgView.Rows.GetRowCount(DataGridViewElementStates.Visible) <= 0 Then Exit Sub

                Busy(True)
                dvGrid = dgView.DataSource
                ' The partner of the current row is the one passed to Payments, even when the
                ' selection spans several partners.
                intPartnerID = dvGrid(dgView.CurrentRow.Index)("PartnerID")

                'select all rows for the selected partner

                If dgView.Rows.GetRowCount(DataGridViewElementStates.Selected) = 1 Then
                    For i As Integer = 0 To dgView.Rows.Count - 1
                        If CInt(CType(dgView.Rows(i).DataBoundItem, DataRowView)("PartnerID")) = intPartnerID And _
                            CDbl(CType(dgView.Rows(i).DataBoundItem, DataRowView)("Remaining")) > 0 Then
                            dgView.Rows(i).Selected = True
                        End If
                    Next
                End If

                Dim intSelectedRows As Integer = dgView.Rows.GetRowCount(DataGridViewElementStates.Selected)

                Dim lstDoc As New List(Of DocumentData)

                ' More than one selected row: each row is checked against object restrictions, and
                ' the whole action stops at the first restricted document.
                If dgView.Rows.GetRowCount(DataGridViewElementStates.Selected) > 1 Then
                    For i As Integer = 0 To dgView.SelectedRows.Count - 1
                        lDocumentNo = CInt(dgView.SelectedRows(i).Cells("DocumentNo").Value)
                        lOperType = CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("OperationType")
                        Dim intRowPartnerID As Integer = CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("PartnerID")
                        If CheckObjectRestriction(lDocumentNo, lOperType, True) Then Exit Sub

                        Dim docData As DocumentData
                        docData.DocNo = Convert.ToInt32(lDocumentNo)
                        docData.OperType = lOperType
                        docData.PartnerID = intRowPartnerID

                        If Not arPartners.Contains(intRowPartnerID) Then
                            arPartners.Add(intRowPartnerID)
                            sCompanies &= dgView.SelectedRows(i).Cells("CompanyName").Value.ToString & ", "
                        End If
                        ' Rows with nothing remaining are still counted as partners but add no
                        ' document to pay.
                        If CDbl(dgView.SelectedRows(i).Cells("Remaining").Value) > 0 Then lstDoc.Add(docData)
                    Next
                Else
                    ' Single document: here the number comes from the view's "Document" field
                    ' rather than the grid's "DocumentNo" cell.
                    lOperType = dvGrid(dgView.CurrentRow.Index)("OperationType")
                    lDocumentNo = dvGrid(dgView.CurrentRow.Index)("Document")
                    If CheckObjectRestriction(lDocumentNo, lOperType, True) Then Exit Sub

                    If CDbl(dgView.SelectedRows(0).Cells("Remaining").Value) > 0 Then

                        Dim docData As New DocumentData
                        docData.DocNo = Convert.ToInt32(lDocumentNo)
                        docData.OperType = lOperType
                        docData.PartnerID = intPartnerID

                        lstDoc.Add(docData)
                    End If

                End If

                ' lOperType is the operation type of the last document read in the loops above,
                ' and it is also what the log entry reports.
                Dim payment As New Payments(dbApplication, dbReplication, config, lOperType, _
                                            intPartnerID, lstDoc, True, 0)
                Try
                ' An empty PaymentTable means none of the chosen documents had anything to pay,
                ' which leads to the "no unpaid documents" message instead of the dialog.
                If payment.PaymentTable.Rows.Count > 0 Then
                    Dim formEdit As New PaymentsEditForm(payment)
                    If arPartners.Count > 1 Then
                        formEdit.HasSetPartnerName = True
                        ' Drops the final ", " so "A, B, " becomes "A, B".
                        formEdit.PartnerName = sCompanies.Substring(0, sCompanies.Length - 2)
                    End If

                    Dim result As DialogResult = formEdit.ShowDialog
                    formEdit.Dispose()
                    If result = DialogResult.OK Then
                        Busy(True)
                        ' A receipt is printed before committing, and nothing is committed if the
                        ' connection check fails or printing fails; in both cases the Payments
                        ' object is disposed and the handler returns.
                        If formEdit.PrintReceipt Then
                            If IsConnected() Then
                                If payment.PrintReceipt(formEdit.GetDeductionAmount, Nothing, Nothing) Then
                                    payment.CommitChanges()
                                Else
                                    MIMessageBox.Show(Dictionary.GetResource("strPrintError"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
                                    payment.Dispose()
                                    Exit Sub
                                End If
                            Else
                                payment.Dispose()
                                Exit Sub
                            End If
                        Else
                            ' Without a receipt the payment is committed straight away.
                            payment.CommitChanges()
                        End If

                        ' The payment document can only be printed after the commit above has run.
                        If formEdit.PrintDocument Then payment.PrintDocument("GroupPayment")

                        If config.MustLogAdvancedData Then
                            config.LogAdvancedData(dbApplication, String.Format("{0} ({1}) - {2}: {3}", _
                            System.Net.Dns.GetHostName, _
                            GetComputerIP, _
                            Dictionary.GetResource("btnGroupPayment.Text"), _
                            GetOperationName(lOperType)))
                        End If

                        LoadData()
                    End If
                Else
                    MIMessageBox.Show(Dictionary.GetResource("strNoUnpaidDocs"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
                End If
                Catch
                    payment.Dispose()
                    Throw
                End Try
                payment.Dispose()
            Else

                ' Per-partner mode: each partner gets its own payment through
                ' GroupPaymentByPartner, and hasChanged records whether at least one call returned
                ' True.
                If dgView.Rows.GetRowCount(DataGridViewElementStates.Visible) <= 0 Then Exit Sub

                Busy(True)
                dvGrid = dgView.DataSource
                ' Duplicates are skipped, so selecting five rows of two partners gives exactly two
                ' calls.
                If dgView.SelectedRows.Count > 1 Then
                    For i As Integer = 0 To dgView.SelectedRows.Count - 1
                        intPartnerID = CType(dgView.SelectedRows(i).DataBoundItem, DataRowView)("PartnerID")
                        If Not arPartners.Contains(intPartnerID) Then arPartners.Add(intPartnerID)
                    Next

                    For Each item As Integer In arPartners
                        If GroupPaymentByPartner(item, lDocumentNo, lOperType) Then hasChanged = True
                    Next
                Else
                    intPartnerID = dvGrid(dgView.CurrentRow.Index)("PartnerID")
                    hasChanged = GroupPaymentByPartner(intPartnerID, lDocumentNo, lOperType)

                End If

                ' Logging and reloading happen only when some partner payment reported a change.
                If hasChanged Then
                    If config.MustLogAdvancedData Then
                        config.LogAdvancedData(dbApplication, String.Format("{0} ({1}) - {2}: {3}", _
                        System.Net.Dns.GetHostName, _
                        GetComputerIP, _
                        Dictionary.GetResource("btnGroupPayment.Text"), _
                        GetOperationName(lOperType)))
                    End If
                    LoadData()
                End If

            End If

            ' Reapplies the current filter checkbox state to the grid.
            chbFilter_CheckedChanged(Me, EventArgs.Empty)

            ' Moves the current cell back to the row whose Document and OperationType match the
            ' last handled document; if nothing matches, the current cell is left where it is.
            If dgView.Rows.GetRowCount(DataGridViewElementStates.None) > 0 Then
                For i As Integer = 0 To dvGrid.Count - 1
                    If CLng(dvGrid(i)("Document")) = lDocumentNo And CInt(dvGrid(i)("OperationType")) = lOperType Then
                        dgView.CurrentCell = dgView.Rows(i).Cells(0)
                        Exit For
                    End If
                Next
            End If

            Busy(False)
        Catch ex As DatabaseConnectionException
            Busy(False)
            WriteError(ex, "PaymentsForm.btnGroupPayment_Click")
            MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As DatabaseNoSpaceException
            Busy(False)
            WriteError(ex, "PaymentsForm.btnGroupPayment_Click")
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As DatabaseCorruptedException
            Busy(False)
            WriteError(ex, "PaymentsForm.btnGroupPayment_Click")
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As ReplicationIdentityRangeException
            Busy(False)
            WriteError(ex, "PaymentsForm.btnGroupPayment_Click")
            MIMessageBox.Show(Dictionary.GetResource("strReplicationIdentityRangeException"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As DatabaseTriggerMessageException
            Busy(False)
            WriteError(ex, "PaymentsForm.btnGroupPayment_Click")
            MIMessageBox.Show(ex.Message, Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As Exception
            Busy(False)
            ErrorReport.ShowError(ex, "PaymentsForm.btnGroupPayment_Click", "")
        End Try
    End Sub

    ''' <summary>
    ''' Shared by btnPay and btnEdit, and called directly from a double-click, so the Enabled and
    ''' Visible check is needed to keep a hidden or disabled button from acting. Edit opens a list
    ''' of existing payments and Pay opens the payment editor; both commit through the same receipt
    ''' and commit path.
    ''' </summary>
    Private Sub ButtonsEditOrPay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPay.Click, btnEdit.Click
        If CType(sender, MIButton).Enabled And CType(sender, MIButton).Visible Then
            Try
                If dgView.Rows.GetRowCount(DataGridViewElementStates.Visible) <= 0 Then Exit Sub
                Busy(True)

                Dim dvGrid As DataView = dgView.DataSource
                Dim lDocumentNo As Long = dvGrid(dgView.CurrentRow.Index)("Document")
                Dim lOperType As TOperType = dvGrid(dgView.CurrentRow.Index)("OperationType")
                ' Restricted documents stop the action before any Payments object is created.
                If CheckObjectRestriction(lDocumentNo, lOperType, True) Then Exit Sub

                Dim payment As New Payments(dbApplication, dbReplication, _
                                            config, lDocumentNo, lOperType, _
                                            dvGrid(dgView.CurrentRow.Index)("PartnerID"), _
                                            dvGrid(dgView.CurrentRow.Index)("ObjectID"), _
                                            config.ActiveUserID)
                Dim result As DialogResult
                Dim bPrintDocument As Boolean
                Dim bPrintReceipt As Boolean

                ' The list form offers no receipt, so bPrintReceipt stays False on the Edit path
                ' and the payment is committed directly.
                If CType(sender, MIButton).Name = "btnEdit" Then
                    Dim formList As New PaymentsListForm(payment)
                    result = formList.ShowDialog
                    bPrintDocument = formList.PrintDocument
                    formList.Dispose()
                Else
                    Dim formEdit As New PaymentsEditForm(payment)

                    ' PrintReceipt is nullable: False for sales, consignation accounting and
                    ' Kazakhstan refunds, and Nothing for every other operation type.
                    Select Case lOperType
                        Case TOperType.Sale, TOperType.ConsignationAccounting
                            formEdit.PrintReceipt = False
                        Case TOperType.Refund
                            If config.Country = TCountry.Kazakhstan Then
                                formEdit.PrintReceipt = False
                            Else
                                formEdit.PrintReceipt = Nothing
                            End If
                        Case Else
                            formEdit.PrintReceipt = Nothing
                    End Select

                    result = formEdit.ShowDialog
                    bPrintDocument = formEdit.PrintDocument
                    ' GetValueOrDefault turns a Nothing left by the dialog into False, which means
                    ' no receipt.
                    bPrintReceipt = formEdit.PrintReceipt.GetValueOrDefault
                    formEdit.Dispose()
                End If

                If result = DialogResult.OK Then
                    Busy(True)
                    If bPrintReceipt Then
                        If IsConnected() Then
                            ' Same order as the group payment: a receipt must print before
                            ' CommitChanges, and a failed print or a lost connection discards the
                            ' payment without committing.
                            If payment.PrintReceipt(-1, Nothing, Nothing) Then
                                payment.CommitChanges()
                            Else
                                MIMessageBox.Show(Dictionary.GetResource("strPrintError"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
                                payment.Dispose()
                                Exit Sub
                            End If
                        Else
                            payment.Dispose()
                            Exit Sub
                        End If
                    Else
                        payment.CommitChanges()
                    End If

                    If config.MustLogAdvancedData Then
                        ' The log text adds the localized Edit caption in parentheses when the
                        ' sender is btnEdit, and pads the document number to ten digits; 1234
                        ' becomes "0000001234".
                        config.LogAdvancedData(dbApplication, String.Format("{0} ({1}) - {2}: {3} {4}", System.Net.Dns.GetHostName, _
                                               GetComputerIP, _
                                               Dictionary.GetResource("strPayment") & CStr(IIf(CType(sender, MIButton).Name = "btnEdit", String.Format("({0})", Dictionary.GetResource("btnEdit.Text")), String.Empty)), _
                                               GetOperationName(lOperType), _
                                               Format(lDocumentNo, "0000000000")))
                    End If

                    If bPrintDocument Then payment.PrintDocument("Payment")
                    LoadData()
                    ' LoadData may replace the grid's source, so the view is read again before it
                    ' is searched below.
                    dvGrid = dgView.DataSource
                End If

                ' Disposed on both the OK and the cancel path, once the dialog flow has finished.
                payment.Dispose()

                chbFilter_CheckedChanged(Me, EventArgs.Empty)

                For i As Integer = 0 To dvGrid.Count - 1
                    If CLng(dvGrid(i)("Document")) = lDocumentNo And CInt(dvGrid(i)("OperationType")) = lOperType Then
                        dgView.CurrentCell = dgView.Rows(i).Cells(0)
                        Exit For
                    End If
                Next

                Busy(False)
            Catch ex As DatabaseConnectionException
                Busy(False)
                WriteError(ex, "PaymentsForm.ButtonsEditOrPay_Click")
                MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
            Catch ex As DatabaseNoSpaceException
                Busy(False)
                WriteError(ex, "PaymentsForm.ButtonsEditOrPay_Click")
                MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
            Catch ex As DatabaseCorruptedException
                Busy(False)
                WriteError(ex, "PaymentsForm.ButtonsEditOrPay_Click")
                MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
            Catch ex As ReplicationIdentityRangeException
                Busy(False)
                WriteError(ex, "PaymentsForm.ButtonsEditOrPay_Click")
                MIMessageBox.Show(Dictionary.GetResource("strReplicationIdentityRangeException"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
            Catch ex As DatabaseTriggerMessageException
                Busy(False)
                WriteError(ex, "PaymentsForm.ButtonsEditOrPay_Click")
                MIMessageBox.Show(ex.Message, Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
            Catch ex As Exception
                Busy(False)
                ErrorReport.ShowError(ex, "PaymentsForm.ButtonsEditOrPay_Click", "")
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Bulgaria, Croatia and Hungary get a payment statement, and every other country gets a due
    ''' notice.
    ''' </summary>
    Private Sub btnNotice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNotice.Click
        Busy(True)
        If config.Country = TCountry.Bulgaria Or config.Country = TCountry.Croatia Or config.Country = TCountry.Hungary Then
            ShowPaymentStatement()
        Else
            ShowDueNotice()
        End If
        Busy(False)
    End Sub

    Private Sub dgView_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgView.ColumnWidthChanged
        ' Set when a column resize ends in a mouse-up on the header, so dgView_MouseUp does not
        ' read it as a sort click.
        isColumnResized = True
    End Sub

    Private Sub dgView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgView.MouseUp
        ' A header click that is not the end of a resize is treated like checking the matching
        ' sort radio button.
        Dim hit As DataGridView.HitTestInfo = CType(sender, DataGridView).HitTest(e.X, e.Y)
        If dgView.Columns.GetColumnCount(DataGridViewElementStates.Visible) >= 1 Then
            If hit.Type = DataGridViewHitTestType.ColumnHeader AndAlso Not isColumnResized Then
                isHeaderClicked = True
                Dim lastSort As String = strSortColumn
                ' Columns 0 to 6 map to the sort radio buttons in grid column order, and the
                ' button's Tag is the sort key passed to ChangeSorting.
                Select Case hit.ColumnIndex
                    Case 0
                        sender = rdbByDocument
                    Case 1
                        sender = rdbByInvoiceNo
                    Case 2
                        sender = rdbByExternalInvoiceNo
                    Case 3
                        sender = rdbByOperType
                    Case 4
                        sender = rdbByCompany
                    Case 5
                        sender = rdbByObject
                    Case 6
                        sender = rdbByRemaining
                End Select
                CType(sender, MIRadioButton).Checked = True
                ' ChangeSorting gets the previous sort column together with the new one.
                ChangeSorting(lastSort, CType(sender, MIRadioButton).Tag.ToString, "")

                rdButtons_CheckedChanged(sender, New System.EventArgs)
                ' isChanged is cleared after the radio handler has run.
                isChanged = False
            Else
                ' isHeaderClicked is remembered until the next mouse-up so dgView_DoubleClick can
                ' ignore double-clicks on the header.
                isHeaderClicked = False
            End If
            ' Reset on each mouse-up over a grid with visible columns, so the flag covers only one
            ' resize.
            isColumnResized = False
        End If
    End Sub

    Private Sub dgView_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dgView.DoubleClick
        If dgView.Columns.GetColumnCount(DataGridViewElementStates.Visible) >= 1 Then
            If Not isHeaderClicked Then
                ' A double-click on a data row acts as the Pay button, and only while that button
                ' is enabled.
                If btnPay.Enabled Then ButtonsEditOrPay_Click(btnPay, e)
            End If
        End If
    End Sub

    Private Sub dgView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgView.CellFormatting
        ' A row is red when its Remaining is at least 0.01 away from zero and its EndDate is
        ' earlier than statusBarTag. A Remaining of 0.004 is never red; -5 with a past EndDate is.
        If CDbl(CType(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView).Item("Remaining")) >= 0.01 Or CDbl(CType(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView).Item("Remaining")) <= -0.01 Then
            If CDate(CType(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView).Item("EndDate")) < statusBarTag Then e.CellStyle.ForeColor = Color.Red
        End If
    End Sub

    Private Sub dgView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgView.SelectionChanged
        ' The enabled state of the buttons follows the current selection.
        RefreshFormButtons()
    End Sub

    Private Sub PaymentsForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Clears the busy state, processes pending messages, switches tooltips on or off from
        ' config.Assistant and puts focus on the grid.
        Busy(False)
        DoEvents()
        TelbebexToolTip.Active = config.Assistant
        dgView.Focus()
    End Sub

    Private Sub PaymentsForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Closing is refused while an export is running.
        e.Cancel = isExporting
        If Not e.Cancel Then
            ' Before SaveControlsState stores the form state, the width is reduced by a fixed
            ' number of pixels for each language: 18 for Russian, 28 for Kazakh, 13 for Bulgarian
            ' and 5 for English, Greek or Serbian. Romanian, Turkish and any other language keep
            ' the width unchanged.
            Select Case config.Language
                Case TLanguage.Russian
                    Me.Width -= 18
                Case TLanguage.Kazakh
                    Me.Width -= 28
                Case TLanguage.Bulgarian
                    Me.Width -= 13
                Case TLanguage.English, TLanguage.Greek, TLanguage.Serbian
                    Me.Width -= 5
                Case TLanguage.Romanian
                Case TLanguage.Turkish
            End Select
            SaveControlsState()
        End If
    End Sub

    ''' <summary>
    ''' Incremental search built from m_char rather than e.KeyChar. The text is kept in lbSearch and
    ''' the grid moves to the match after every key.
    ''' </summary>
    Private Sub PaymentsForm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim rowsCount As Integer = dgView.Rows.GetRowCount(DataGridViewElementStates.Visible)
        Dim strSearchText As String = lbSearch.Text

        ' Backspace (code 8) removes the last character, but only if there is one. Codes 32 and
        ' above are appended, and other control characters leave the text unchanged.
        If Asc(m_char) = 8 And strSearchText.Length > 0 Then
            strSearchText = strSearchText.Substring(0, strSearchText.Length - 1)
        ElseIf Asc(m_char) >= 32 Then
            strSearchText += m_char
        End If

        ' Leading spaces are dropped, so a space typed into an empty search gives an empty search.
        strSearchText = strSearchText.TrimStart

        ' The grid moves to the match first, then the buttons are refreshed and the label is
        ' updated.
        Me.Find(strSearchText)
        RefreshFormButtons()
        lbSearch.Text = strSearchText
    End Sub

End Class
End Namespace
