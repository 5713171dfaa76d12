' Deletes the document selected in the grid and controls how the grid looks and responds. The
' delete handler builds an operation object that matches m_ChosenDocumentType. It runs that
' object's edit-permission and fiscal-receipt checks, asks for confirmation and calls
' DeleteOperation. Production documents take their own path through CanDeleteProductionDocument,
' ValidateProduction and DeleteProduction. Deleting a sale can also cancel, or else unlink,
' production documents tied to it. RefreshFormButtons enables the OK and Delete buttons only while
' a row is selected, and header clicks route sorting through the form's radio buttons.
Imports System.Data
Imports System.Collections.Generic
Imports Telbebex.Controls
Imports Telbebex.Common

Namespace Operations
Partial Public Class ChooseDocumentForm
    Inherits Controls.MIForm

#Region " Fields "

#End Region

#Region " btnDeleteDoc "
    ''' <summary>
    ''' Chooses the operation class for the selected document, checks it, then deletes it and
    ''' removes its grid row. Busy(True) is set first, so every exit path here must call
    ''' Busy(False).
    ''' </summary>
    Private Sub btnDeleteDoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteDoc.Click
        Dim operationObj As operations
        Dim iAcct As Integer
        Dim strNote As String = String.Empty

        ' Reads the document number from the current row. This relies on a current row existing,
        ' which RefreshFormButtons helps to ensure by disabling this button when nothing is
        ' selected.
        iAcct = CInt(dgView.CurrentRow.Cells("DocumentNo").Value)

        Busy(True)

        Select Case m_ChosenDocumentType
            Case DocumentType.EditDelivery
                operationObj = New Delivery(dbApplication, dbReplication, m_Config)

            Case DocumentType.EditSale
                operationObj = New Sale(dbApplication, dbReplication, m_Config)

            Case DocumentType.EditTransfer
                operationObj = New Transfer(dbApplication, dbReplication, m_Config)

            Case DocumentType.EditWaste
                operationObj = New Waste(dbApplication, dbReplication, m_Config)

            Case DocumentType.EditWriteOut
                operationObj = New WriteOff(dbApplication, dbReplication, m_Config)

            Case DocumentType.EditDebitNote
                operationObj = New DebitNote(dbApplication, dbReplication, m_Config, False)
                ' strNote is a slash-joined menu path of localized resource strings, passed to
                ' IsDocumentEditAllowed. Only the debit and credit note cases set it; the other
                ' cases pass an empty string.
                strNote = Resources.Dictionary.GetResource("mnuOperations.Text") & "/" _
                        & Resources.Dictionary.GetResource("mnuOperInvoice.Text") & "/" _
                        & Resources.Dictionary.GetResource("mnuOperIssueTaxDocuments.Text") & "/" _
                        & Resources.Dictionary.GetResource("strDebitNoteCancel")
                ' When GetOperationSign returns 0 for this document, the note object is switched
                ' to BySum before the permission check and deletion. The same rule is repeated for
                ' each of the four note types.
                If operationObj.GetOperationSign(operationObj.OperType, iAcct) = 0 Then
                    CType(operationObj, DebitNote).BySum = True
                End If

            Case DocumentType.EditCreditNote
                operationObj = New CreditNote(dbApplication, dbReplication, m_Config, False)
                strNote = Resources.Dictionary.GetResource("mnuOperations.Text") & "/" _
                        & Resources.Dictionary.GetResource("mnuOperInvoice.Text") & "/" _
                        & Resources.Dictionary.GetResource("mnuOperIssueTaxDocuments.Text") & "/" _
                        & Resources.Dictionary.GetResource("strCreditNoteCancel")
                If operationObj.GetOperationSign(operationObj.OperType, iAcct) = 0 Then
                    CType(operationObj, CreditNote).BySum = True
                End If

            Case DocumentType.EditSupplierDebitNote
                operationObj = New ReceiveDebitNote(dbApplication, dbReplication, m_Config)
                strNote = Resources.Dictionary.GetResource("mnuOperations.Text") & "/" _
                        & Resources.Dictionary.GetResource("mnuOperInvoice.Text") & "/" _
                        & Resources.Dictionary.GetResource("mnuOperReceiveTaxDocuments.Text") & "/" _
                        & Resources.Dictionary.GetResource("strReceivedDebitNoteCancel")
                If operationObj.GetOperationSign(operationObj.OperType, iAcct) = 0 Then
                    CType(operationObj, ReceiveDebitNote).BySum = True
                End If

            Case DocumentType.EditSupplierCreditNote
                operationObj = New ReceiveCreditNote(dbApplication, dbReplication, m_Config)
                strNote = Resources.Dictionary.GetResource("mnuOperations.Text") & "/" _
                        & Resources.Dictionary.GetResource("mnuOperInvoice.Text") & "/" _
                        & Resources.Dictionary.GetResource("mnuOperReceiveTaxDocuments.Text") & "/" _
                        & Resources.Dictionary.GetResource("strReceivedCreditNoteCancel")
                If operationObj.GetOperationSign(operationObj.OperType, iAcct) = 0 Then
                    CType(operationObj, ReceiveCreditNote).BySum = True
                End If

            Case DocumentType.EditConsigGive
                operationObj = New Consign(dbApplication, dbReplication, m_Config, False)

            Case DocumentType.EditConsigGiveBySupplier
                operationObj = New Consign(dbApplication, dbReplication, m_Config, True)

            Case DocumentType.EditConsigAcct
                operationObj = New ConsignationSale(dbApplication, dbReplication, m_Config, False)

            Case DocumentType.EditConsigAcctBySupplier
                operationObj = New ConsignationSale(dbApplication, dbReplication, m_Config, True)

            Case DocumentType.EditConsigReturn
                operationObj = New ConsignationReturn(dbApplication, dbReplication, m_Config, False)

            Case DocumentType.EditConsigReturnBySupplier
                operationObj = New ConsignationReturn(dbApplication, dbReplication, m_Config, True)

            Case DocumentType.EditOrder
                operationObj = New Order(dbApplication, dbReplication, m_Config)

            Case DocumentType.EditOffer
                operationObj = New Offer(dbApplication, dbReplication, m_Config)

            Case DocumentType.EditRequest
                operationObj = New Request(dbApplication, dbReplication, m_Config)

            Case DocumentType.EditProform
                operationObj = New ProformInvoice(dbApplication, dbReplication, m_Config)

            Case DocumentType.EditGuarantee
                operationObj = New Warranty(dbApplication, dbReplication, m_Config)

            Case DocumentType.EditRevision
                operationObj = New Revision(dbApplication, dbReplication, m_Config)

            ' Production documents are handled entirely inside this case, with their own
            ' confirmation, lock check, validation, deletion and log entry. The case always ends
            ' in Exit Sub, so the shared code below never receives the Nothing operationObj set
            ' here.
            Case DocumentType.EditSimpleProduction, DocumentType.EditComplexProduction
                operationObj = Nothing

                If MIMessageBox.Show(Resources.Dictionary.GetResource("strConfirmProductionCancel"), Resources.Dictionary.GetResource("strProductionToolbar"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then

                    ' The lock check runs before validation and deletion. A locked document stops
                    ' the process with a warning that shows its number.
                    If Not CanDeleteProductionDocument(iAcct) Then
                        MIMessageBox.Show(String.Format(Resources.Dictionary.GetResource("strDocumentLockedWarning"), iAcct), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                        RefreshFormButtons()
                        Busy(False)

                        Exit Sub
                    End If

                    If Not ValidateProduction(0) Then
                        MIMessageBox.Show(Resources.Dictionary.GetResource("strCannotCancelProduction"), Resources.Dictionary.GetResource("strProductionToolbar"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                        RefreshFormButtons()
                        Busy(False)

                        Exit Sub
                    End If

                    If Not DeleteProduction(0) Then
                        MIMessageBox.Show(Resources.Dictionary.GetResource("strProductionDeleteError"), Resources.Dictionary.GetResource("strProductionToolbar"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                        RefreshFormButtons()
                        Busy(False)

                        Exit Sub
                    End If

                    Dim appLogDescriptionTemp As String
                    Dim appLogDescription As String
                    appLogDescriptionTemp = dgView.CurrentRow.Cells("DocumentNo").Value.ToString()
                    appLogDescription = CommonModule.GetResStringWithParams(Resources.Dictionary.GetResource("strProductionCancel"), {appLogDescriptionTemp})
                    ' The log entry is written only after DeleteProduction succeeds, and the row
                    ' is removed from the grid last.
                    dbApplication.ApplicationLog(appLogDescription, m_Config.ActiveUserID)

                    dgView.Rows.Remove(dgView.CurrentRow)
                End If

                RefreshFormButtons()
                Busy(False)

                Exit Sub

            Case DocumentType.EditRefund
                operationObj = New Refund(dbApplication, dbReplication, m_Config)

            Case DocumentType.EditInputControl
                operationObj = New InputControl(dbApplication, dbReplication, m_Config)

            ' Unlisted document types stop here, before operationObj (Nothing) would be
            ' dereferenced. Unlike the other exits, this one does not call RefreshFormButtons.
            Case Else
                operationObj = Nothing
                Busy(False)

                Exit Sub

        End Select

        ' A failed permission check stops the deletion, except for proforma invoices when the
        ' configured country is Peru, Mongolia or Kazakhstan. In that case deletion continues
        ' despite the failed check.
        If Not operationObj.IsDocumentEditAllowed(iAcct, strNote) Then
            If Not ((m_Config.Country = TCountry.Peru _
                    Or m_Config.Country = TCountry.Mongolia _
                    Or m_Config.Country = TCountry.Kazakhstan) _
                And m_ChosenDocumentType = DocumentType.EditProform) Then

                MIMessageBox.Show(operationObj.InvalidData.Message, Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Busy(False)

                Exit Sub
            End If
        End If

        'Массова заявка за промяна в чл. 118а
        If m_Config.isRegulation18 AndAlso OperationHasFiscalReceipt(iAcct, CInt(operationObj.OperType)) Then
            ' When m_Config.isRegulation18 is on and OperationHasFiscalReceipt reports true for
            ' this number and operation type, deletion is refused. OperationHasFiscalReceipt is
            ' checked only when the flag is on, because AndAlso short-circuits.
            MIMessageBox.Show("За настоящата операция има издаден ФБ и следва да спазвате нормативните изисквания!" & ControlChars.NewLine _
                              & "Моля, направете Сторно!",
                              Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
            RefreshFormButtons()
            Busy(False)

            Exit Sub
        End If

        If Not (m_ChosenDocumentType = DocumentType.EditSimpleProduction _
             Or m_ChosenDocumentType = DocumentType.EditComplexProduction) Then

            If MIMessageBox.Show(Resources.Dictionary.GetResource("strConfirmDocumentCancel"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then

                Dim autoProducedDocId As Object = Nothing

                If m_ChosenDocumentType = DocumentType.EditSale Then
                    ' Only for sales, this reads srcdocid from the operation-type-2 row with this
                    ' number, ignoring zero values. It runs before DeleteOperation, so it sees the
                    ' rows as they were before deletion.
                    autoProducedDocId = dbApplication.ExecuteScalar("SELECT srcdocid FROM operations WHERE srcdocid <> 0 AND acct = ? AND opertype = ?",
                                                                    iAcct, 2)
                End If

                ' If DeleteOperation fails, the object's InvalidData message is shown and the grid
                ' row stays in place.
                If Not operationObj.DeleteOperation(iAcct) Then
                    MIMessageBox.Show(operationObj.InvalidData.Message, Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)

                Else
                    dgView.Rows.Remove(dgView.CurrentRow)

                    ' A nonzero srcdocid means linked production documents exist. ExecuteScalar
                    ' returns Nothing when no row matches, and that case is skipped as well.
                    If Not autoProducedDocId Is Nothing AndAlso CInt(autoProducedDocId) <> 0 Then
                        If MIMessageBox.Show(Resources.Dictionary.GetResource("strConfirmAutoProduceCancel"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then

                            Dim autoProducedDocIds As New List(Of Integer)
                            Dim productionErrors As New List(Of Integer)

                            ' Collects the distinct numbers of operation-type-6 rows whose note
                            ' matches the deleted document number. The reader is drained before
                            ' any deletion starts.
                            Using reader As IDataReader = dbApplication.ExecuteReader("SELECT DISTINCT(acct) FROM operations WHERE opertype = ? AND [note] LIKE ?", 6, iAcct)
                                While reader.Read()
                                    autoProducedDocIds.Add(CInt(reader("acct")))
                                End While

                                reader.Close()
                            End Using

                            For Each id In autoProducedDocIds
                                ' The checks run in order through AndAlso, so a failed lock check
                                ' skips validation and deletion. Any document that fails a step is
                                ' added to productionErrors, and the loop continues with the
                                ' others instead of stopping.
                                If CanDeleteProductionDocument(id, True) _
                                        AndAlso ValidateProduction(id, True) _
                                        AndAlso DeleteProduction(id, True) Then

                                    dbApplication.ApplicationLog(
                                        CommonModule.GetResStringWithParams(Resources.Dictionary.GetResource("strProductionCancel"), {id.ToString}),
                                        m_Config.ActiveUserID
                                    )
                                Else
                                    productionErrors.Add(id)
                                End If
                            Next

                            If productionErrors.Count > 0 Then
                                Dim errorMessage As String = String.Empty

                                For Each id In productionErrors
                                    errorMessage += id.ToString + ", "
                                Next

                                ' Removes the trailing ", " left by the loop. For example, ids 12
                                ' and 15 build "12, 15, ", which becomes "12, 15". The list is
                                ' never empty here, so the string always has at least three
                                ' characters.
                                errorMessage = errorMessage.Substring(0, errorMessage.Length - 2)

                                MIMessageBox.Show(Resources.Dictionary.GetResource("strCannotCancelAutoProduction", errorMessage),
                                                  Resources.Dictionary.GetResource("strProductionToolbar"),
                                                  MIMessageBox.MIMessageBoxButtons.OK,
                                                  MIMessageBox.MIMessageBoxIcon.Warning)
                            End If
                        Else
                            ' If the user declines to cancel the linked production, the notes on
                            ' matching operation-type-5 and type-6 rows are set to a single space
                            ' instead, so they no longer match this document number.
                            dbApplication.ExecuteNonQuery("UPDATE operations SET [note] = ' ' WHERE opertype IN (?, ?) AND [note] LIKE ?", 5, 6, iAcct)
                        End If
                    End If
                End If
            End If
        End If

        RefreshFormButtons()
        Busy(False)
    End Sub
#End Region

#Region " dgView_CellFormatting "
    ''' <summary>
    ''' Shows a row in red when its IsDefault column exists, is not null and is true. For
    ''' consignment-union document types, the row must also have ConsigQtty at or below 0.0000001,
    ''' so 0.00000005 turns red but 0.5 does not.
    ''' </summary>
    Private Sub dgView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgView.CellFormatting
        ' RowIndex -1 is the header row, which has no bound data.
        If e.RowIndex > -1 Then
            Dim dataRowView As DataRowView = CType(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView)
            If Not dataRowView Is Nothing _
            AndAlso dataRowView.DataView.Table.Columns.Contains("IsDefault") _
            AndAlso Not IsDBNull(CType(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView)("IsDefault")) _
            AndAlso CBool(CType(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView)("IsDefault")) Then

                If (m_ChosenDocumentType <> DocumentType.UnionConsignations AndAlso m_ChosenDocumentType <> DocumentType.UnionConsignationsBySupplier) _
                OrElse (dataRowView.DataView.Table.Columns.Contains("ConsigQtty") AndAlso Not IsDBNull(CType(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView)("ConsigQtty")) AndAlso CDbl(CType(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView)("ConsigQtty")) <= 0.0000001) Then

                    e.CellStyle.ForeColor = Color.Red
                End If
            End If
        End If
    End Sub
#End Region

#Region " dgView_ColumnHeaderMouseClick "
    ''' <summary>
    ''' Sorts by clicking a column header, by checking the matching radio button and reusing its
    ''' handler. The header click is ignored for non-sortable columns and when the grid is empty.
    ''' </summary>
    Private Sub dgView_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgView.ColumnHeaderMouseClick
        If dgView.Columns(e.ColumnIndex).SortMode <> DataGridViewColumnSortMode.NotSortable AndAlso dgView.Rows.Count >= 1 Then
            ' The previous sort column is saved before the radio button is checked, and it is
            ' passed to ChangeSorting as the old column.
            Dim strOldSortColumn As String = strSortColumn

            Select Case dgView.Columns(e.ColumnIndex).DataPropertyName
                Case "Document"
                    sender = rdbByDocument

                Case "Company", "DocumentDate"
                    sender = rdbByCompany

                Case "ObjectName"
                    sender = rdbByObject

                Case "InvoiceNumber"
                    ' The invoice-number columns get their own sort buttons only when
                    ' isDeliveryForRomania is set; otherwise they sort by object.
                    sender = If(isDeliveryForRomania, rdbByInvoiceNumber, rdbByObject)

                Case "ExternalInvoiceNumber"
                    sender = If(isDeliveryForRomania, rdbByExternalInvoiceNumber, rdbByObject)

                Case "OperatorName", "Partner"
                    sender = rdbByOperator

                Case "DocDate", "InvoiceDate"
                    sender = rdbByDate

            End Select

            CType(sender, Controls.MIRadioButton).Checked = True

            ' The radio button's Tag holds the sort column name given to ChangeSorting. After the
            ' handler runs, IsChanged is reset so that the sort change is not treated as an edit.
            ChangeSorting(strOldSortColumn, CType(sender, Controls.MIRadioButton).Tag.ToString, "")
            rdButtons_CheckedChanged(sender, New System.EventArgs)
            IsChanged = False
        End If
    End Sub
#End Region

#Region " RefreshFormButtons "
    ''' <summary>
    ''' OK and Delete are enabled only when the grid has rows and at least one row is selected. Each
    ''' Enabled property is changed only if it differs from the target state.
    ''' </summary>
    Private Sub RefreshFormButtons()
        If dgView.Rows.Count > 0 AndAlso dgView.SelectedRows.Count > 0 Then
            'enabled the "OK button" and the "Delete button" if they are disabled
            If Not btnOK.Enabled Then btnOK.Enabled = True
            If Not btnDeleteDoc.Enabled Then btnDeleteDoc.Enabled = True
        Else
            'disabled the "OK button" and the "Delete button" if they are enabled
            If btnOK.Enabled Then btnOK.Enabled = False
            If btnDeleteDoc.Enabled Then btnDeleteDoc.Enabled = False
        End If
    End Sub
#End Region

#Region " dgView_CellDoubleClick "
    ''' <summary>
    ''' Double-clicking a data row acts like pressing OK. A header double-click (RowIndex -1) is
    ''' recorded in isHeaderClicked and otherwise ignored.
    ''' </summary>
    Private Sub dgView_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgView.CellDoubleClick
        isHeaderClicked = e.RowIndex = -1

        If dgView.SelectedRows.Count >= 1 AndAlso Not isHeaderClicked Then btnOK_Click(sender, e)
    End Sub
#End Region

#Region " dgView_SelectionChanged "
    ''' <summary>
    ''' Keeps the OK and Delete buttons in step with the current grid selection.
    ''' </summary>
    Private Sub dgView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgView.SelectionChanged
        RefreshFormButtons()
    End Sub
#End Region

End Class
End Namespace
