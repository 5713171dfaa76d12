' Restores and saves the form's filter, sort and column layout through _statePersistency, and
' checks and reverses production documents against stock. LoadControlsState and SaveControlsState
' use the same section and key pairs, so a key renamed in one must be renamed in the other.
' SaveControlsState writes nothing to disk until its final Save call. The three production
' routines pick the output operation type the same way: targetOut, or otCloseDay when
' isDeleteAutoProduce is set. ValidateProduction leaves the offending good in validatedGoodID when
' it fails.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls

Namespace Operations
    Partial Public Class ChooseDocumentForm
        Inherits MIForm

#Region "Fields"

#End Region

#Region "Name-Value pairs"

        ''' <summary>
        ''' Each ReadState call passes a default as its third argument, which is used when the key
        ''' was never saved.
        ''' </summary>
        Private Sub LoadControlsState()
            _statePersistency.ReadTypeProperties("ChooseDocumentForm", Me)

            ' The index defaults to 1 on first use, and a stored negative value is raised to 0.
            ' For example, -1 becomes 0, so the date filter always receives a non-negative index.
            Dim selectedIndex As Integer = CType(_statePersistency.ReadState("DateFilter", "SelectedIndex", 1), Integer)

            If selectedIndex < 0 Then selectedIndex = 0
            ucDateFilter.DateRangeSelectedIndex = selectedIndex

            ' Only when the selected range's value is 5 are the stored dates restored and the data
            ' loaded at once. Both dates default to the current time, and any other range skips
            ' LoadData here.
            If ucDateFilter.SelectedDateRange.Value = 5 Then
                ucDateFilter.DateFrom = CType(_statePersistency.ReadState("FilterByDate", "DateFrom", Date.Now), DateTime)
                ucDateFilter.DateTo = CType(_statePersistency.ReadState("FilterByDate", "DateTo", Date.Now), DateTime)

                ' The four database exception types are logged and shown as localized warnings,
                ' and anything else goes to ErrorReport. The general Exception handler must stay
                ' last, or it would catch the specific types first.
                Try
                    LoadData()
                Catch ex As DatabaseWrongLanguageException
                    WriteError(ex, "ChooseDocumentForm.LoadControlsState")
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strWrongServerLocalization"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Catch ex As DatabaseConnectionException
                    WriteError(ex, "ChooseDocumentForm.LoadControlsState")
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Catch ex As DatabaseNoSpaceException
                    WriteError(ex, "ChooseDocumentForm.LoadControlsState")
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Catch ex As DatabaseCorruptedException
                    WriteError(ex, "ChooseDocumentForm.LoadControlsState")
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Catch ex As Exception
                    ErrorReport.ShowError(ex, "ChooseDocumentForm.LoadControlsState", Resources.Dictionary.GetResource("strDocumentLoadError"))
                End Try
            End If

            ' Both checkboxes and the descending-sort flag default to unchecked.
            chbFilter.Checked = CType(_statePersistency.ReadState("chbFilter", "Checked", False), Boolean)
            chbOption.Checked = CType(_statePersistency.ReadState("chbOption", "Checked", False), Boolean)

            chbOrderDesc.Checked = CType(_statePersistency.ReadState("SortType", "IsDesc", False), Boolean)

            ' A stored True only ever sets a radio button; a stored False leaves the button as the
            ' designer set it.
            If CType(_statePersistency.ReadState("rdbByDocument", "Checked", False), Boolean) Then rdbByDocument.Checked = True
            If CType(_statePersistency.ReadState("rdbByCompany", "Checked", False), Boolean) Then rdbByCompany.Checked = True
            If CType(_statePersistency.ReadState("rdbByObject", "Checked", False), Boolean) Then rdbByObject.Checked = True
            If CType(_statePersistency.ReadState("rdbByDate", "Checked", False), Boolean) Then rdbByDate.Checked = True
            If CType(_statePersistency.ReadState("rdbByOperator", "Checked", False), Boolean) Then rdbByOperator.Checked = True
            ' The two invoice-number sorts are saved unconditionally, but they are restored only
            ' when isDeliveryForRomania is true.
            If CType(_statePersistency.ReadState("rdbByInvoiceNumber", "Checked", False), Boolean) AndAlso isDeliveryForRomania Then rdbByInvoiceNumber.Checked = True
            If CType(_statePersistency.ReadState("rdbByExternalInvoiceNumber", "Checked", False), Boolean) AndAlso isDeliveryForRomania Then rdbByExternalInvoiceNumber.Checked = True
        End Sub

        ''' <summary>
        ''' All values go into _statePersistency, and they reach m_SerializationStateFileName only
        ''' through the Save call at the end.
        ''' </summary>
        Private Sub SaveControlsState()
            _statePersistency.WriteTypeProperties("ChooseDocumentForm", Me)

            _statePersistency.WriteState("DateFilter", "SelectedIndex", ucDateFilter.DateRangeSelectedIndex)
            ' The dates are stored in their formatted form, and LoadControlsState reads them back
            ' through CType into DateTime.
            _statePersistency.WriteState("FilterByDate", "DateFrom", ucDateFilter.FormattedDateFrom)
            _statePersistency.WriteState("FilterByDate", "DateTo", ucDateFilter.FormattedDateTo)

            _statePersistency.WriteState("chbFilter", "Checked", chbFilter.Checked)
            _statePersistency.WriteState("chbOption", "Checked", chbOption.Checked)

            _statePersistency.WriteState("SortType", "IsDesc", chbOrderDesc.Checked)

            _statePersistency.WriteState("rdbByDocument", "Checked", rdbByDocument.Checked)
            _statePersistency.WriteState("rdbByCompany", "Checked", rdbByCompany.Checked)
            _statePersistency.WriteState("rdbByObject", "Checked", rdbByObject.Checked)
            _statePersistency.WriteState("rdbByDate", "Checked", rdbByDate.Checked)
            _statePersistency.WriteState("rdbByOperator", "Checked", rdbByOperator.Checked)
            _statePersistency.WriteState("rdbByInvoiceNumber", "Checked", rdbByInvoiceNumber.Checked)
            _statePersistency.WriteState("rdbByExternalInvoiceNumber", "Checked", rdbByExternalInvoiceNumber.Checked)

            ' Fill weights are keyed by each column's DataPropertyName, so columns without a bound
            ' property name are skipped.
            For Each column As DataGridViewColumn In dgView.Columns
                If Not String.IsNullOrEmpty(column.DataPropertyName) Then
                    _statePersistency.WriteState(column.DataPropertyName, "FillWeight", column.FillWeight)
                End If
            Next

            _statePersistency.Save(m_SerializationStateFileName)
        End Sub

#End Region

        ''' <summary>
        ''' Hides the company sort option and moves each option below it up one slot. Each line
        ''' reads a Top value before that control is moved, so reordering these lines would stack
        ''' two buttons in the same place. The group loses 15 in height and moves down 15, so its
        ''' bottom edge stays where it was.
        ''' </summary>
        Private Sub HideSorting()
            rdbByCompany.Visible = False
            rdbByOperator.Top = rdbByDate.Top
            rdbByDate.Top = rdbByObject.Top
            rdbByObject.Top = rdbByCompany.Top
            grpSortOrder.Height -= 15
            grpSortOrder.Top += 15
        End Sub
#Region "State"
        ''' <summary>
        ''' Returns False only when a lock mode is active, an operation with this type and number
        ''' exists, and its date is earlier than the lock date. A missing row gives Nothing, which
        ''' allows the deletion.
        ''' </summary>
        Private Function CanDeleteProductionDocument(ByVal docNumber As Integer, Optional ByVal isDeleteAutoProduce As Boolean = False) As Boolean
            Dim outOper As TOperType = targetOut
            If isDeleteAutoProduce Then outOper = TOperType.otCloseDay

            If m_Config.OperationsLockMode <> Setup.Configuration.EnumLockModes.None Then
                Dim query As String = "SELECT [Date] FROM operations WHERE OperType = ? AND Acct = ?"
                Dim result As Object = dbReplication.ExecuteScalar(query, CInt(outOper), docNumber)
                If Not IsNothing(result) AndAlso CDate(result) < m_Config.GetOperationsLockDate Then
                    Return False
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' A documentNo of 0 means the DocumentNo cell of the grid's current row is used, so the
        ''' grid must then have a current row. The result is True when every output line has enough
        ''' summed stock at its object.
        ''' </summary>
        Private Function ValidateProduction(Optional ByVal documentNo As Integer = 0, Optional ByVal isDeleteAutoProduce As Boolean = False) As Boolean
            Dim docNumber As Integer
            Dim query As String
            Dim outOper As TOperType = targetOut
            If isDeleteAutoProduce Then outOper = TOperType.otCloseDay

            docNumber = If(documentNo = 0, CType(dgView.CurrentRow.Cells("DocumentNo").Value, Integer), documentNo)

            Try
                ' With lots, stock rows must also match lot, price and lot ID. Without lots, only
                ' good and object must match, and the check is skipped entirely when negative
                ' quantities are allowed.
                If m_Config.Lot Then
                    query = "SELECT o.GoodID AS GoodID, o.ObjectID AS ObjectID, o.Qtty AS OperationQtty, SUM(s.Qtty) AS StoreQtty " & _
                    "FROM (operations o LEFT JOIN store s ON (o.ObjectID = s.ObjectID AND o.GoodID = s.GoodID AND o.Lot = s.Lot AND o.PriceIn = s.Price AND o.LotID = s.LotID)) " & _
                    "WHERE o.OperType = ? AND o.Acct = ? AND o.ObjectID = (SELECT TOP 1 ObjectID FROM operations WHERE OperType = " & CInt(outOper) & " AND Acct = " & docNumber & ") " & _
                    "GROUP BY o.GoodID, o.ObjectID, o.Qtty"

                    With dbReplication.ExecuteDataset(query, CInt(outOper), docNumber)
                        For Each row As DataRow In .Tables(0).Rows

                            ' For example, an operation quantity of 10 against a store sum of 7
                            ' fails on that good. If no store row matches, SUM yields NULL, the
                            ' Double conversion throws, and the catch below returns False.
                            If (CType(row.Item("OperationQtty"), Double) > CType(row.Item("StoreQtty"), Double)) Then
                                validatedGoodID = CType(row.Item("GoodID"), Integer)
                                Return False
                            End If
                        Next
                    End With

                Else
                    If Not m_Config.NegativeQtty Then
                        query = "SELECT o.GoodID AS GoodID, o.ObjectID AS ObjectID, o.Qtty AS OperationQtty, SUM(s.Qtty) AS StoreQtty " & _
                        "FROM (operations o LEFT JOIN store s ON o.GoodID = s.GoodID AND o.ObjectID = s.ObjectID) " & _
                        "WHERE o.OperType = ? AND o.Acct = ? AND o.ObjectID = (SELECT TOP 1 ObjectID FROM operations WHERE OperType = " & CInt(outOper) & " AND Acct = " & docNumber & ") " & _
                        "GROUP BY o.GoodID, o.ObjectID, o.Qtty"

                        With dbReplication.ExecuteDataset(query, CInt(outOper), docNumber)
                            For Each row As DataRow In .Tables(0).Rows
                                If (CType(row.Item("OperationQtty"), Double) > CType(row.Item("StoreQtty"), Double)) Then
                                    validatedGoodID = CType(row.Item("GoodID"), Integer)
                                    Return False
                                End If
                            Next
                        End With
                    End If
                End If

                Return True
            Catch ex As Exception
                ErrorReport.ShowError(ex, "ChooseDocumentForm.ValidateProduction", "")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Undoes both the input and output operations of a document in the store table. It then
        ''' removes those operations, or marks them when isRegulation18 is set, and deletes the
        ''' document's nextacct entry. It returns False after showing any exception.
        ''' </summary>
        Private Function DeleteProduction(Optional ByVal documentNo As Integer = 0, Optional ByVal isDeleteAutoProduce As Boolean = False) As Boolean
            Dim docNumber As Integer
            Dim query As String
            Dim operationParameters() As Object
            Dim parameters() As Object
            Dim dsResult As DataSet

            docNumber = If(documentNo = 0, CType(dgView.CurrentRow.Cells("DocumentNo").Value, Integer), documentNo)

            Dim nextAcctKey As String = String.Empty
            Dim inOper As TOperType = targetIn
            Dim outOper As TOperType = targetOut

            ' The key prefix is "PI" for auto-produce and simple production, and "PCI" for complex
            ' production. For example, complex document 42 clears "PCI42". Other document types
            ' leave the prefix empty, so only the bare number is matched.
            If isDeleteAutoProduce Then
                nextAcctKey = "PI"
                inOper = TOperType.otCloseDayB
                outOper = TOperType.otCloseDay
            Else
                Select Case m_ChosenDocumentType
                    Case DocumentType.EditSimpleProduction
                        nextAcctKey = "PI"
                    Case DocumentType.EditComplexProduction
                        nextAcctKey = "PCI"
                End Select
            End If

            Try
                operationParameters = New Object() {CInt(inOper), CInt(outOper), docNumber}
                query = "SELECT GoodID, ObjectID, Qtty, Sign, PriceIn, Lot, LotID FROM operations WHERE (OperType = ? OR OperType = ?) AND Acct = ?"
                ' The operation rows are read through dbReplication, while every change below goes
                ' through dbApplication.
                dsResult = dbReplication.ExecuteDataset(query, operationParameters)

                ' Each lot-mode row adds -(Qtty × Sign) to its exact store row. For example, Qtty
                ' 5 with Sign -1 returns 5 to stock. When no such row exists, a new one is
                ' inserted holding that negated quantity.
                If m_Config.Lot Then
                    For Each row As DataRow In dsResult.Tables(0).Rows

                        query = "SELECT ID FROM store WHERE ObjectID = ? AND GoodID = ? AND Price = ? AND Lot = ? AND LotID = ?"
                        parameters = New Object() {CInt(row("ObjectID")), CInt(row("GoodID")), CDbl(row("PriceIn")), CStr(row("Lot")), CInt(row("LotID"))}
                        Dim storeID As Object = dbApplication.ExecuteScalar(query, parameters)

                        If storeID IsNot Nothing Then
                            query = "UPDATE store SET Qtty = Qtty + ? WHERE ID = ?"
                            parameters = New Object() {-(CDbl(row("Qtty")) * CInt(row("Sign"))), CInt(storeID)}
                        Else    'Чтоб для идентичной накладной упали.
                            query = "INSERT INTO store (ObjectID, GoodID, Price, Qtty, Lot, LotID) VALUES (?,?,?,?,?,?)"
                            parameters = New Object() {CInt(row("ObjectID")), CInt(row("GoodID")), CDbl(row("PriceIn")), -(CDbl(row("Qtty")) * CInt(row("Sign"))), CStr(row("Lot")), CInt(row("LotID"))}
                        End If
                        dbApplication.ExecuteNonQuery(query, parameters)

                    Next

                    ' Store rows left at exactly zero are removed. Rows inserted above get
                    ' LotOrder set from their own ID.
                    query = "DELETE FROM store WHERE Qtty = 0"
                    dbApplication.ExecuteNonQuery(query)

                    query = "UPDATE store SET LotOrder = ID WHERE LotOrder IS NULL"
                    dbApplication.ExecuteNonQuery(query)
                Else
                    ' Without lots, Qtty × Sign is subtracted from every store row for the object
                    ' and good. No row is inserted when none matches.
                    For Each row As DataRow In dsResult.Tables(0).Rows
                        query = "UPDATE store SET Qtty = Qtty - (?) WHERE ObjectID = ? AND GoodID = ?"
                        parameters = New Object() {CDbl(row("Qtty")) * CInt(row("Sign")), CInt(row("ObjectID")), CInt(row("GoodID"))}
                        dbApplication.ExecuteNonQuery(query, parameters)
                    Next
                End If

                ' With isRegulation18, the rows stay in place with a shifted OperType and Sign 0
                ' instead of being deleted. The same three parameters serve both forms of the
                ' query.
                If m_Config.isRegulation18 Then
                    query = "UPDATE operations SET Opertype = (Opertype + 2000), Sign = 0 WHERE OperType IN (?, ?) AND Acct = ?"
                Else
                    query = "DELETE FROM operations WHERE (OperType = ? OR OperType = ?) AND Acct = ?"
                End If
                dbApplication.ExecuteNonQuery(query, operationParameters)

                ' The nextacct key is the prefix chosen above joined to the document number.
                query = "DELETE FROM nextacct WHERE NextAcct = ?"
                parameters = New Object() {nextAcctKey & docNumber}
                dbApplication.ExecuteNonQuery(query, parameters)
                Return True
            Catch ex As Exception
                ErrorReport.ShowError(ex, "ChooseDocumentForm.DeleteProduction", "")
                Return False
            End Try

        End Function
#End Region
    End Class
End Namespace
