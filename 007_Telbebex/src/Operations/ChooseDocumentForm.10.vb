' Cancels invoices and notes picked in the document grid, and merges several selected sales or
' consignment documents into the first one selected. DeleteInvoice works out the document number
' and its filter, checks the operations lock date, and then deletes the document rows or moves
' them out of their type by adding 2000 to OperType. It can also clear linked operations through
' DeleteInvoiceFromOperations and release the number in nextacct. UnionSales and
' UnionConsignations move the operations, payments and source links of every other selected
' document onto the first selected account. UnionSales then calls UnionPayments to fold that
' account's payment rows into one.
Imports System.Data.SqlClient
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Resources
Imports Telbebex.Setup
Imports Telbebex.Common

Namespace Operations
Partial Public Class ChooseDocumentForm
    Inherits MIForm

#Region "Fields"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Cancels the document in the grid's current row. If the operations lock rejects it, it stops
    ''' before any change. Database errors are reported through ErrorReport under
    ''' "ChooseDocumentForm.DeleteInvoice" and are not passed to the caller.
    ''' </summary>
    Private Sub DeleteInvoice(ByVal invoiceType As DocumentType, Optional ByVal selecteddocumentType As TDocumentType = TDocumentType.None)
        Dim sqlCmd As String = String.Empty
        Dim parameters As New ArrayList
        ' num may be zero-padded below. NumTXT keeps the text exactly as shown in the grid, for
        ' the Serbian second match and for the nextacct cleanup.
        Dim num As String = dgView.CurrentRow.Cells("DocumentNo").Value.ToString()
        Dim NumTXT As String = num

        ' Placeholders are positional: every parameter list below gives the two OperType values
        ' first, then the padded number, and for Serbia the raw text last.
        Dim filter As String = " AND InvoiceNumber = ?"
        ' For Serbia a document matches by either its padded number or its raw text, so a second
        ' InvoiceNumber placeholder is added.
        If m_Config.Country = TCountry.Serbia Then
            filter = " AND (InvoiceNumber = ? OR InvoiceNumber = ?)"
        End If

        ' The delivery-note restriction is written into the SQL as a literal and takes no
        ' parameter, so the parameter counts below do not change.
        If selecteddocumentType = TDocumentType.DeliveryNote Then
            filter &= String.Format(" AND DocumentType = {0}", CInt(TDocumentType.DeliveryNote))
        End If

        ' Padding example: "123" becomes "0000000123". Val reads only the leading digits, so "12A"
        ' becomes "0000000012". Numbers of 10 or more characters, and the three listed countries,
        ' keep their text.
        If Not m_Config.Country = TCountry.Bulgaria AndAlso Not m_Config.Country = TCountry.Romania AndAlso Not m_Config.Country = 35 AndAlso num.Length < 10 Then
            num = Format(Val(num), "0000000000")
        End If

        Try
            ' With any lock mode set, the stored InvoiceDate is read first. A document dated
            ' before the lock date is refused with a message. If no row matches, the cancel goes
            ' ahead.
            If Not m_Config.OperationsLockMode = Configuration.EnumLockModes.None Then
                Dim _sqlCmd As String = "SELECT [InvoiceDate] FROM documents WHERE OperType IN (?, ?)" & filter
                ' Each cancel kind maps to a pair of operation types. Single-type notes repeat the
                ' same type so that the two-placeholder "IN (?, ?)" still lines up.
                Select Case invoiceType
                    Case DocumentType.InvoicePublishCancel
                        parameters = New ArrayList(New Object() {CInt(TOperType.Sale),
                            CInt(TOperType.ConsignationAccounting),
                            num})
                    Case DocumentType.InvoiceReceiveCancel
                        parameters = New ArrayList(New Object() {CInt(TOperType.Delivery),
                            CInt(TOperType.ReceiveConsignationAccounting),
                            num})
                    Case DocumentType.CreditNoteCancel
                        parameters = New ArrayList(New Object() {CInt(TOperType.CreditNote),
                            CInt(TOperType.CreditNote),
                            num})
                    Case DocumentType.DebitNoteCancel
                        parameters = New ArrayList(New Object() {CInt(TOperType.DebitNote),
                            CInt(TOperType.DebitNote),
                            num})
                    Case DocumentType.ReceiveDebitNoteCancel
                        parameters = New ArrayList(New Object() {CInt(TOperType.ReceivedDebitNote),
                            CInt(TOperType.ReceivedDebitNote),
                            num})
                    Case DocumentType.ReceiveCreditNoteCancel
                        parameters = New ArrayList(New Object() {CInt(TOperType.ReceivedCreditNote),
                            CInt(TOperType.ReceivedCreditNote),
                            num})
                End Select
                ' Fills the second InvoiceNumber placeholder that the Serbian filter added.
                If m_Config.Country = TCountry.Serbia Then
                    parameters.Add(NumTXT)
                End If
                Dim objDocDate As Object = dbApplication.ExecuteScalar(_sqlCmd, parameters.ToArray())
                If Not objDocDate Is Nothing Then
                    If CDate(objDocDate) < m_Config.GetOperationsLockDate() Then
                        MIMessageBox.Show(String.Format(Dictionary.GetResource("strDocumentLockedWarning"), num),
                                          Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK,
                                          MIMessageBox.MIMessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
            End If
            ' Cleared so that each Case below builds its own parameter list to match its own
            ' statement.
            parameters = Nothing
            ' Under isRegulation18, rows are kept but their OperType is raised by 2000. Queries
            ' that filter on the original type values, like those in this file, then no longer
            ' match them.
            If m_Config.isRegulation18 Then
                sqlCmd = "UPDATE documents SET Opertype = (Opertype + 2000) WHERE (OperType = ? OR OperType = ?)" + filter
            Else
                sqlCmd = "DELETE FROM documents WHERE (OperType = ? OR OperType = ?)" + filter
            End If
            Select Case invoiceType
                Case DocumentType.InvoicePublishCancel
                    parameters = New ArrayList(New Object() {CInt(TOperType.Sale),
                        CInt(TOperType.ConsignationAccounting),
                        num})
                    If m_Config.Country = TCountry.Serbia Then
                        parameters.Add(NumTXT)
                    End If
                    ' With DocsByObjects, the matching document's number also names an operations
                    ' account. Those operations are cleared first.
                    If m_Config.DocsByObjects Then
                        ' sqlCmd is reused for this lookup and then set back to the cancel
                        ' statement.
                        sqlCmd = " SELECT TOP 1 InvoiceNumber FROM documents " &
                        " WHERE (OperType = ? OR OperType = ?)" & filter
                        Dim invoiceNumber As String = CStr(dbApplication.ExecuteScalar(sqlCmd, parameters.ToArray))
                        ' The number reaches CLng inside DeleteInvoiceFromOperations, so only
                        ' numeric text is passed on.
                        If IsNumeric(invoiceNumber) Then
                            ' The selected document type is passed through, so a delivery note
                            ' clears ConsignationAccounting operations instead of Sale ones.
                            DeleteInvoiceFromOperations(invoiceNumber, selecteddocumentType)
                        End If
                        If m_Config.isRegulation18 Then
                            sqlCmd = "UPDATE documents SET Opertype = (Opertype + 2000) WHERE (OperType = ? OR OperType = ?)" + filter
                        Else
                            sqlCmd = "DELETE FROM documents WHERE (OperType = ? OR OperType = ?)" + filter
                        End If
                    End If

                Case DocumentType.InvoiceReceiveCancel
                    ' Received invoices are limited to the partner on the selected grid row.
                    Dim PartID As Integer = CInt(CType(dgView.CurrentRow.DataBoundItem, DataRowView).Item("PartID"))
                    parameters = New ArrayList(New Object() {CInt(TOperType.Delivery),
                        CInt(TOperType.ReceiveConsignationAccounting),
                        num})
                    If m_Config.Country = TCountry.Serbia Then
                        parameters.Add(NumTXT)
                    End If
                    If m_Config.isRegulation18 Then
                        ' The subquery keeps only documents whose account has an operation for
                        ' PartID with the same InvoiceNumber. Same-numbered documents of other
                        ' partners are left untouched.
                        sqlCmd = "UPDATE documents SET Opertype = (Opertype + 2000) WHERE (OperType = ? OR OperType = ?)" + filter & " AND Acct IN (" &
                        "SELECT o.Acct " &
                        "FROM (SELECT OperType, Acct, InvoiceNumber FROM documents) d, operations o " &
                        "WHERE (d.OperType = " & TOperType.Delivery & " OR d.OperType = " & TOperType.ReceiveConsignationAccounting & ") " &
                        "AND d.Acct = o.Acct " &
                        "AND d.InvoiceNumber = documents.InvoiceNumber " &
                        "AND o.PartnerID = " & PartID & ")"

                    Else
                        sqlCmd = "DELETE FROM documents WHERE (OperType = ? OR OperType = ?)" + filter & " AND Acct IN (" &
                       "SELECT o.Acct " &
                       "FROM (SELECT OperType, Acct, InvoiceNumber FROM documents) d, operations o " &
                       "WHERE (d.OperType = " & TOperType.Delivery & " OR d.OperType = " & TOperType.ReceiveConsignationAccounting & ") " &
                       "AND d.Acct = o.Acct " &
                       "AND d.InvoiceNumber = documents.InvoiceNumber " &
                       "AND o.PartnerID = " & PartID & ")"
                    End If

                Case DocumentType.CreditNoteCancel
                    parameters = New ArrayList(New Object() {CInt(TOperType.CreditNote),
                        CInt(TOperType.CreditNote),
                        num})
                    If m_Config.Country = TCountry.Serbia Then
                        parameters.Add(NumTXT)
                    End If
                    ' Same operations cleanup as for published invoices. No document type is
                    ' passed, so DeleteInvoiceFromOperations uses its default.
                    If m_Config.DocsByObjects Then
                        sqlCmd = " SELECT TOP 1 InvoiceNumber FROM documents " &
                        " WHERE (OperType = ? OR OperType = ?)" & filter
                        Dim invoiceNumber As String = CStr(dbApplication.ExecuteScalar(sqlCmd, parameters.ToArray))
                        If IsNumeric(invoiceNumber) Then
                            DeleteInvoiceFromOperations(invoiceNumber)
                        End If
                    End If
                    If m_Config.isRegulation18 Then
                        sqlCmd = "UPDATE documents SET Opertype = (Opertype + 2000) WHERE (OperType = ? OR OperType = ?)" + filter
                    Else
                        sqlCmd = "DELETE FROM documents WHERE (OperType = ? OR OperType = ?)" + filter
                    End If
                Case DocumentType.DebitNoteCancel
                    parameters = New ArrayList(New Object() {CInt(TOperType.DebitNote),
                         CInt(TOperType.DebitNote),
                         num})
                    If m_Config.Country = TCountry.Serbia Then
                        parameters.Add(NumTXT)
                    End If
                    If m_Config.DocsByObjects Then
                        sqlCmd = " SELECT TOP 1 InvoiceNumber FROM documents " &
                        " WHERE (OperType = ? OR OperType = ?)" & filter
                        Dim invoiceNumber As String = CStr(dbApplication.ExecuteScalar(sqlCmd, parameters.ToArray))
                        If IsNumeric(invoiceNumber) Then
                            DeleteInvoiceFromOperations(invoiceNumber)
                        End If
                    End If
                    If m_Config.isRegulation18 Then
                        sqlCmd = "UPDATE documents SET Opertype = (Opertype + 2000) WHERE (OperType = ? OR OperType = ?)" + filter
                    Else
                        sqlCmd = "DELETE FROM documents WHERE (OperType = ? OR OperType = ?)" + filter
                    End If

                Case DocumentType.ReceiveDebitNoteCancel
                    parameters = New ArrayList(New Object() {CInt(TOperType.ReceivedDebitNote),
                        CInt(TOperType.ReceivedDebitNote),
                        num})
                    If m_Config.Country = TCountry.Serbia Then
                        parameters.Add(NumTXT)
                    End If
                    If m_Config.DocsByObjects Then
                        sqlCmd = " SELECT TOP 1 InvoiceNumber FROM documents " &
                        " WHERE (OperType = ? OR OperType = ?)" & filter
                        Dim invoiceNumber As String = CStr(dbApplication.ExecuteScalar(sqlCmd, parameters.ToArray))
                        If IsNumeric(invoiceNumber) Then
                            DeleteInvoiceFromOperations(invoiceNumber)
                        End If
                    End If
                    ' Read before the list is rebuilt, because the received-note statements below
                    ' filter by partner.
                    Dim PartID As Integer = CInt(CType(dgView.CurrentRow.DataBoundItem, DataRowView).Item("PartID"))
                    ' The received-note statements have a single "OperType = ?" placeholder, so
                    ' the list carries one type value, then the padded number, then the Serbian
                    ' raw text.
                    parameters = New ArrayList(New Object() {CInt(TOperType.ReceivedDebitNote),
                        num})
                    If m_Config.Country = TCountry.Serbia Then
                        parameters.Add(NumTXT)
                    End If
                    If m_Config.isRegulation18 Then
                        ' Same partner restriction as for received invoices, tied to the received
                        ' debit note type.
                        sqlCmd = "UPDATE documents SET Opertype = (Opertype + 2000) WHERE OperType = ?" + filter & " AND Acct IN (" &
                      "SELECT o.Acct " &
                      "FROM (SELECT OperType, Acct, InvoiceNumber FROM documents) d, operations o " &
                      "WHERE d.OperType = " & TOperType.ReceivedDebitNote & " " &
                      "AND d.Acct = o.Acct " &
                      "AND d.InvoiceNumber = documents.InvoiceNumber " &
                      "AND o.PartnerID = " & PartID & ")"
                    Else
                        sqlCmd = "DELETE FROM documents WHERE OperType = ?" + filter & " AND Acct IN (" &
                     "SELECT o.Acct " &
                     "FROM (SELECT OperType, Acct, InvoiceNumber FROM documents) d, operations o " &
                     "WHERE d.OperType = " & TOperType.ReceivedDebitNote & " " &
                     "AND d.Acct = o.Acct " &
                     "AND d.InvoiceNumber = documents.InvoiceNumber " &
                     "AND o.PartnerID = " & PartID & ")"
                    End If


                Case DocumentType.ReceiveCreditNoteCancel
                    parameters = New ArrayList(New Object() {CInt(TOperType.ReceivedCreditNote),
                        CInt(TOperType.ReceivedCreditNote),
                        num})
                    If m_Config.Country = TCountry.Serbia Then
                        parameters.Add(NumTXT)
                    End If
                    If m_Config.DocsByObjects Then
                        sqlCmd = " SELECT TOP 1 InvoiceNumber FROM documents " &
                        " WHERE (OperType = ? OR OperType = ?)" & filter
                        Dim invoiceNumber As String = CStr(dbApplication.ExecuteScalar(sqlCmd, parameters.ToArray))
                        If IsNumeric(invoiceNumber) Then
                            DeleteInvoiceFromOperations(invoiceNumber)
                        End If
                    End If
                    ' Same partner-restricted rebuild as for received debit notes, here for
                    ' received credit notes.
                    Dim PartID As Integer = CInt(CType(dgView.CurrentRow.DataBoundItem, DataRowView).Item("PartID"))
                    parameters = New ArrayList(New Object() {CInt(TOperType.ReceivedCreditNote),
                        num})
                    If m_Config.Country = TCountry.Serbia Then
                        parameters.Add(NumTXT)
                    End If
                    If m_Config.isRegulation18 Then
                        sqlCmd = "UPDATE documents SET Opertype = (Opertype + 2000) WHERE OperType = ?" + filter & " AND Acct IN (" &
                      "SELECT o.Acct " &
                      "FROM (SELECT OperType, Acct, InvoiceNumber FROM documents) d, operations o " &
                      "WHERE d.OperType = " & TOperType.ReceivedCreditNote & " " &
                      "AND d.Acct = o.Acct " &
                      "AND d.InvoiceNumber = documents.InvoiceNumber " &
                      "AND o.PartnerID = " & PartID & ")"
                    Else
                        sqlCmd = "DELETE FROM documents WHERE OperType = ?" + filter & " AND Acct IN (" &
                     "SELECT o.Acct " &
                     "FROM (SELECT OperType, Acct, InvoiceNumber FROM documents) d, operations o " &
                     "WHERE d.OperType = " & TOperType.ReceivedCreditNote & " " &
                     "AND d.Acct = o.Acct " &
                     "AND d.InvoiceNumber = documents.InvoiceNumber " &
                     "AND o.PartnerID = " & PartID & ")"
                    End If
            End Select
            ' A failure of the cancel statement is traced here and passed on to the outer handler,
            ' so the number below is not released.
            Try
                dbApplication.ExecuteNonQuery(sqlCmd, parameters.ToArray)
            Catch ex As Exception
                Debug.WriteLine(ex.StackTrace)
                Throw
            End Try
            ' The number is freed in both forms, for example "INV123" and "INV0000000123", because
            ' either may have been stored.
            Dim Prefix As String
            Prefix = "INV"
            ' Runs only after the cancel statement succeeds. A failure above skips straight to the
            ' outer handler.
            sqlCmd = "DELETE FROM nextacct WHERE NextAcct = ? OR NextAcct = ?"
            dbApplication.ExecuteNonQuery(sqlCmd, New Object() {Prefix & NumTXT, Prefix & num})
        Catch ex As Exception
            ErrorReport.ShowError(ex, "ChooseDocumentForm.DeleteInvoice", Dictionary.GetResource("strInvoiceCancelError"))
        End Try
    End Sub

    ''' <summary>
    ''' Removes, or under isRegulation18 retypes, the operations stored under account InvNum. InvNum
    ''' must convert with CLng, which callers ensure with IsNumeric.
    ''' </summary>
    Private Sub DeleteInvoiceFromOperations(ByVal InvNum As String, Optional ByVal selecteddocumentType As TDocumentType = TDocumentType.None)
        Dim sqlCmd As String
        Dim opertype As TOperType
        ' A delivery note targets ConsignationAccounting operations. No type, and any other type,
        ' targets Sale operations.
        Select Case selecteddocumentType
            Case TDocumentType.None
                opertype = TOperType.Sale
            Case TDocumentType.DeliveryNote
                opertype = TOperType.ConsignationAccounting
            Case Else
                opertype = TOperType.Sale
        End Select
        If m_Config.isRegulation18 Then
            ' Besides raising OperType by 2000, Sign is set to 0 on the kept rows.
            sqlCmd = " UPDATE operations " &
            " SET Opertype = (Opertype + 2000), Sign = 0" &
            " WHERE OperType=" & CInt(opertype).ToString & " AND Acct = " & CLng(InvNum).ToString
        Else
            sqlCmd = " DELETE FROM operations " &
           " WHERE OperType=" & CInt(opertype).ToString & " AND Acct=" & CLng(InvNum).ToString
        End If
        dbApplication.ExecuteNonQuery(sqlCmd)
    End Sub

    ''' <summary>
    ''' Merges every selected sale into the first selected one. That document's account and date
    ''' become the target for all moved operations and payments. Errors are shown under
    ''' "ChooseDocumentForm.UnionSales".
    ''' </summary>
    Private Sub UnionSales()
        Try
            Dim sqlCmd As String
            Dim parameters As Object()
            Dim Acct As Integer = CType(m_SelectedItems(0), Document).Acct
            Dim DocDate As String = CType(m_SelectedItems(0), Document).DocumentDate
            ' The payment dates are read once from the target account and copied onto every moved
            ' payment.
            parameters = New Object() {2, Acct}
            Dim PayDate As Date = CDate(dbApplication.ExecuteScalar("SELECT [Date] FROM payments WHERE OperType = ? AND Acct = ?", parameters))
            Dim EndPayDate As Date = CDate(dbApplication.ExecuteScalar("SELECT EndDate FROM payments WHERE OperType = ? AND Acct = ?", parameters))
            ' The log text collects each merged account. For target 15 with 16 and 17 merged it
            ' ends "No0000000015 (16,17)".
            Dim logMessage = Dictionary.GetResource("strSalesUnion") & " " & Dictionary.GetResource("strNo") & Acct.ToString("0000000000") & " ("
            ' The target's own operations only take the active user as UserID and OperatorID.
            parameters = New Object() {m_Config.ActiveUserID, m_Config.ActiveUserID, CInt(TOperType.Sale), Acct}
            sqlCmd = "UPDATE operations SET UserID=?, OperatorID=? WHERE OperType = ?  AND Acct = ?"
            dbApplication.ExecuteNonQuery(sqlCmd, parameters)
            For i As Integer = 1 To m_SelectedItems.Count - 1
                parameters = New Object() {CInt(TOperType.Sale), CType(m_SelectedItems(i), Document).Acct}
                ' Must run before the operations are moved, because it looks the sale up by its
                ' old account.
                Dim sourceDocID = dbApplication.ExecuteScalar("SELECT srcdocid FROM operations WHERE srcdocid <> 0 AND OperType = ? AND Acct = ?", parameters)
                ' A sale with a nonzero source document has Offer and Order operations whose note
                ' matches its account. Those notes are rewritten to the target account.
                If Not sourceDocID Is Nothing AndAlso CInt(sourceDocID) <> 0 Then
                    parameters = New Object() {Acct, CInt(TOperType.Offer), CInt(TOperType.Order), CType(m_SelectedItems(i), Document).Acct}
                    dbApplication.ExecuteNonQuery("UPDATE operations SET [note] = ? WHERE opertype IN (?, ?) AND [note] LIKE ?",
                                         parameters)
                End If

                parameters = New Object() {Acct, m_Config.ActiveUserID, m_Config.ActiveUserID,
                        CInt(TOperType.Sale), CType(m_SelectedItems(i), Document).Acct}
                ' The target's date is inlined as yyyy-MM-dd text, so moved operations take the
                ' first document's date.
                sqlCmd = "UPDATE operations SET Acct=?, UserID=?, OperatorID=?, [Date] = '" & CDate(DocDate).ToString("yyyy-MM-dd") & "' WHERE OperType = ?  AND Acct = ?"

                dbApplication.ExecuteNonQuery(sqlCmd, parameters)
                logMessage &= CType(m_SelectedItems(i), Document).Acct & ","

                ' Payments follow the operations to the target account and get the target's Date
                ' and EndDate.
                parameters = New Object() {Acct, PayDate, EndPayDate,
                        CInt(TOperType.Sale), CType(m_SelectedItems(i), Document).Acct}
                sqlCmd = "UPDATE payments SET Acct = ?, [Date] = ?, EndDate = ? WHERE OperType = ?  AND Acct = ?"

                dbApplication.ExecuteNonQuery(sqlCmd, parameters)

                ' The merged sale's "S" number is released in nextacct.
                parameters = New Object() {"S" & CType(m_SelectedItems(i), Document).Acct}
                sqlCmd = "DELETE FROM nextacct WHERE NextAcct = ?"
                dbApplication.ExecuteNonQuery(sqlCmd, parameters)
            Next
            ' Runs after every payment has moved, so the Mode -1 rows of all merged sales are
            ' folded together on the target account.
            UnionPayments(Acct, TOperType.Sale)

            ' Drops the trailing comma. With a single selection it drops the "(" instead and
            ' leaves "No… )".
            logMessage = logMessage.Substring(0, logMessage.Length - 1) & ")"
            dbApplication.ApplicationLog(logMessage, m_Config.ActiveUserID)
        Catch ex As Exception
            ErrorReport.ShowError(ex, "ChooseDocumentForm.UnionSales", Dictionary.GetResource("strUnionError"))
        End Try
    End Sub

    ''' <summary>
    ''' Joins the Note of each selected document for operType, in ascending account order, separated
    ''' by "; ". Notes "a" and "b" give "a; b". An empty selection gives an empty string.
    ''' </summary>
    Private Function GetMergedNote(ByVal operType As TOperType) As String
        Dim mergedNote = String.Empty
        Dim parameters As Object() = Nothing
        Dim sqlCmd = String.Empty
        For Each acct As Integer In GetSortedSelectedAccts()
            parameters = New Object() {acct, CInt(operType)}
            sqlCmd = "SELECT [Note] FROM operations WHERE Acct = ? AND OperType = ?"
            mergedNote &= dbApplication.ExecuteScalar(sqlCmd, parameters).ToString() & "; "
        Next

        If Not String.IsNullOrEmpty(mergedNote) Then
            ' Removes the final "; " added after the last note.
            mergedNote = mergedNote.Substring(0, mergedNote.Length - 2)
        End If

        Return mergedNote
    End Function

    ''' <summary>
    ''' Collects the Acct of every selected document and sorts the integers in ascending order,
    ''' whatever order they were selected in.
    ''' </summary>
    Private Function GetSortedSelectedAccts() As ArrayList
        Dim selectedAccts = New ArrayList

        For Each doc In m_SelectedItems
            selectedAccts.Add(CType(doc, Document).Acct)
        Next
        selectedAccts.Sort()

        Return selectedAccts
    End Function

    ''' <summary>
    ''' Merges the selected consignment documents into the first one. isConsignBySupplier chooses
    ''' the received types and the "CGS" prefix over the given types and "CG".
    ''' </summary>
    Private Sub UnionConsignations(ByVal isConsignBySupplier As Boolean)
        Try
            Dim sqlCmd As String
            Dim parameters As Object()

            Dim Acct As Integer = CType(m_SelectedItems(0), Document).Acct
            Dim DocDate As String = CType(m_SelectedItems(0), Document).DocumentDate

            Dim logMessage = Dictionary.GetResource(If(isConsignBySupplier, "strConsigBySupplierUnion", "strConsigUnion")) &
                " " & Dictionary.GetResource("strNo") & Acct.ToString("0000000000") & " ("
            parameters = New Object() {m_Config.ActiveUserID, m_Config.ActiveUserID,
                        If(isConsignBySupplier, CInt(TOperType.ReceiveConsignationGiving), CInt(TOperType.ConsignationGiving)), Acct}
            sqlCmd = "UPDATE operations SET UserID=?, OperatorID=? WHERE OperType = ? AND Acct = ?"
            dbApplication.ExecuteNonQuery(sqlCmd, parameters)

            For i As Integer = 1 To m_SelectedItems.Count - 1
                ' Moved operations also get SrcDocID set to the target, which links them to the
                ' merged document.
                parameters = New Object() {Acct, Acct, m_Config.ActiveUserID, m_Config.ActiveUserID,
                        If(isConsignBySupplier, CInt(TOperType.ReceiveConsignationGiving), CInt(TOperType.ConsignationGiving)),
                        CType(m_SelectedItems(i), Document).Acct}
                sqlCmd = "UPDATE operations SET Acct=?, SrcDocID=?, UserID=?, OperatorID=?, [Date] = '" & CDate(DocDate).ToString("yyyy-MM-dd") & "'WHERE OperType = ?  AND Acct = ?"
                dbApplication.ExecuteNonQuery(sqlCmd, parameters)

                logMessage &= CType(m_SelectedItems(i), Document).Acct & ","
                ' Accounting operations that pointed at the merged document through SrcDocID are
                ' repointed to the target. The same is done for return operations next.
                parameters = New Object() {Acct, If(isConsignBySupplier, CInt(TOperType.ReceiveConsignationAccounting), CInt(TOperType.ConsignationAccounting)),
                        CType(m_SelectedItems(i), Document).Acct}
                sqlCmd = "UPDATE operations SET SrcDocID=? WHERE OperType = ?  AND SrcDocID = ?"
                dbApplication.ExecuteNonQuery(sqlCmd, parameters)
                parameters = New Object() {Acct, If(isConsignBySupplier, CInt(TOperType.ReceiveConsignationReturn),
                                                    CInt(TOperType.ConsignationReturn)),
                        CType(m_SelectedItems(i), Document).Acct}
                sqlCmd = "UPDATE operations SET SrcDocID=? WHERE OperType = ?  AND SrcDocID = ?"
                dbApplication.ExecuteNonQuery(sqlCmd, parameters)
                ' Frees the merged document's number, prefixed "CGS" for supplier consignments and
                ' "CG" otherwise.
                parameters = New Object() {(If(isConsignBySupplier, "CGS", "CG")) &
                        CType(m_SelectedItems(i), Document).Acct}
                sqlCmd = "DELETE FROM nextacct WHERE NextAcct = ?"
                dbApplication.ExecuteNonQuery(sqlCmd, parameters)
            Next

            ' Same trailing-comma trim as in UnionSales.
            logMessage = logMessage.Substring(0, logMessage.Length - 1) & ")"
            dbApplication.ApplicationLog(logMessage, m_Config.ActiveUserID)

        Catch ex As Exception
            ErrorReport.ShowError(ex, "ChooseDocumentForm.UnionConsignations", Dictionary.GetResource("strUnionError"))
        End Try
    End Sub

    ''' <summary>
    ''' Folds the Mode -1 payments of one account and operation type into a single row. For example,
    ''' rows of 30 and 20 become one row of 50. Errors are shown here and do not reach the caller.
    ''' </summary>
    Private Sub UnionPayments(ByVal Acct As Integer, ByVal opertype As TOperType)
        Try
            Dim parameters = New Object() {Acct, CInt(opertype)}
            ' The total is taken before any rows are deleted. Reversing these steps would lose the
            ' deleted amounts.
            Dim sumVal As Double = dbApplication.ExecuteScalar("SELECT SUM(Qtty) FROM payments WHERE Mode=-1 AND Acct=? AND Opertype=? GROUP BY Acct, Opertype", parameters)
            ' The kept row is the first one the database returns, since the query has no ORDER BY.
            Dim selID As Integer = dbApplication.ExecuteScalar("SELECT TOP 1 ID FROM payments WHERE Mode=-1 AND Acct=? AND Opertype=?", parameters)
            parameters = New Object() {Acct, CInt(opertype), selID}
            ' Deletes every other Mode -1 row, then writes the saved total onto the kept row.
            dbApplication.ExecuteNonQuery("DELETE FROM payments WHERE Acct=? AND Opertype=? AND ID<>? AND Mode=-1", parameters)
            parameters = New Object() {sumVal, selID}
            dbApplication.ExecuteNonQuery("UPDATE payments SET Qtty=? WHERE ID=?", parameters)
        Catch ex As Exception
            ErrorReport.ShowError(ex, "ChooseDocumentForm.UnionPayments", Dictionary.GetResource("strUnionError"))
        End Try
    End Sub

#End Region

End Class
End Namespace
