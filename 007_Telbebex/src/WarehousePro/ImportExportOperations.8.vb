Imports Telbebex.Resources
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.Delegates
Imports Telbebex.Controls
Imports Telbebex.Controls.MIMessageBox

Namespace WarehousePro
Partial Public Class ImportExportOperations : Inherits MIForm
#Region "Form Global Variables"

#End Region

#Region "Form Methods"
    ''' <summary>
    ''' Shows all payment types for the operations from the import data
    ''' </summary>
    ''' <remarks>If the payment type already exists into the current DB, there aren't saved new record
    ''' If the payment type exists into the current DB but is in other group
    ''' it's name is appended with unique number
    ''' If the payment type doesn't exist into the current DB 
    ''' it's saved with its name and appropriate group</remarks>
    Private Sub ImportPaymentTypes(ByRef targetDataSet As System.Data.DataSet)
        ' Fills two parallel lists, arrPaymentTypesOldIDs and arrPaymentTypesNewIDs, with one
        ' entry per imported row in the same order. Index k of the first holds a source ID, and
        ' index k of the second holds the matching ID in this database. ImportInvoiceData later
        ' maps each document's payment type through them. When a name is renamed, the new name is
        ' written back into the row's paymentTypes_Name.
        Dim sql As String
        ' Shared across all rows. It is cleared again at the end of each row in the Else branch
        ' below, so every row starts its check with False.
        Dim exists As Boolean = False

        'Add the payment types
        If targetDataSet.Tables.Contains("PaymentTypes") Then
            Dim currentPaymentType As System.Data.DataRow
            ' Rows are handled in table order, each one checked against the database contents as
            ' they stand at that moment.
            For Each currentPaymentType In targetDataSet.Tables("PaymentTypes").Rows()
                Dim dataReader As System.Data.IDataReader
                Dim paymentTypesNames As New ArrayList
                Dim paymentTypesMethods As New ArrayList
                Dim paymentTypeName As String

                paymentTypeName = currentPaymentType("paymentTypes_Name").ToString()

                'save all current payment types from DB and
                'check for payment types with same name for different group
                dataReader = dbApplication.ExecuteReader("SELECT Name, PaymentMethod FROM paymentTypes")

                ' The name and method lists are re-read from the database for every imported row,
                ' so payment types inserted for earlier rows are seen when later rows are checked.
                Do While dataReader.Read()
                    paymentTypesNames.Add(dataReader(0).ToString())
                    paymentTypesMethods.Add(CInt(dataReader(1)))
                Loop
                dataReader.Close()
                dataReader.Dispose()

                ' The old ID is added before any matching, and the new ID is added at the end of
                ' the same iteration, which keeps both lists the same length.
                arrPaymentTypesOldIDs.Add(CInt(currentPaymentType("paymentTypes_ID")))

                ' The scan keeps going after a rename, so the remaining database names are
                ' compared against the renamed value, not the original.
                For i As Integer = 0 To paymentTypesNames.Count - 1
                    If paymentTypesNames(i).ToString() = paymentTypeName Then
                        'if the payment type exists into current DB as the same group
                        If CInt(paymentTypesMethods(i)) = CInt(currentPaymentType("paymentTypes_PaymentMethod")) Then
                            exists = True
                            Exit For
                        Else
                            'if the payment type exists into DB but is in other group
                            Dim strLength As Integer = 0
                            Dim Number As Integer = 0

                            ' Reads the run of trailing digits from right to left and rebuilds
                            ' their value. For "Cash12", the first pass reads '2', giving Number 2
                            ' and strLength 1. The second pass reads '1' and adds 10^1*1, giving
                            ' 12, and the loop stops at 'h'.
                            Do While strLength + 1 <= paymentTypeName.Length AndAlso _
                                    IsNumeric(paymentTypeName.Chars(paymentTypeName.Length - strLength - 1))
                                strLength = strLength + 1
                                Number += CInt(Math.Pow(10, (strLength - 1)) * Val(paymentTypeName.Chars(paymentTypeName.Length - strLength)))
                            Loop
                            ' With a numeric suffix the name is bumped until it is free or matches
                            ' a type with the same method. For example, "Card3" becomes "Card4",
                            ' and if "Card4" exists under another method, the Exit For restarts
                            ' the Do loop to try "Card5".
                            If Number <> 0 Then
                                Do While True
                                    strLength = Number.ToString.Length
                                    Number = Number + 1
                                    ' The old suffix is cut by the length of the previous number,
                                    ' so "Card9" turns into "Card10": strLength is 1, "Card"
                                    ' remains, and 10 is appended.
                                    paymentTypeName = paymentTypeName.Substring(0, paymentTypeName.Length - strLength) & Number
                                    For j As Integer = 0 To paymentTypesNames.Count - 1
                                        ' A hit with the same method marks the type as existing
                                        ' and keeps the renamed form, so the later ID lookup
                                        ' searches for the renamed name.
                                        If paymentTypeName = paymentTypesNames(j).ToString Then
                                            If CInt(paymentTypesMethods(j)) <> CInt(currentPaymentType("paymentTypes_PaymentMethod")) Then
                                                Exit For
                                            Else
                                                exists = True
                                                GoTo new_end
                                            End If
                                        ElseIf j = paymentTypesNames.Count - 1 Then
                                            currentPaymentType("paymentTypes_Name") = paymentTypeName
                                            GoTo new_end
                                        End If
                                    Next
                                Loop
                            Else
                                ' A name without trailing digits just gets "2" appended, e.g.
                                ' "Card" becomes "Card2". Here the new name is set directly; only
                                ' the names after index i in the continuing outer scan are
                                ' compared with it.
                                Number = 2
                                paymentTypeName &= Number
                                currentPaymentType("paymentTypes_Name") = paymentTypeName
                            End If
                        End If
new_end:
                    End If
                Next

                ' Only unmatched names are inserted, using the possibly renamed name and the
                ' source PaymentMethod.
                If Not exists Then
                    sql = "INSERT INTO paymentTypes (Name, PaymentMethod) VALUES (?, ?)"
                    dbApplication.ExecuteNonQuery(sql, paymentTypeName, CInt(currentPaymentType("paymentTypes_PaymentMethod")))
                Else
                    exists = False
                End If

                ' The new ID is found by name, which is why the renaming above keeps names with
                ' different methods apart.
                sql = "SELECT ID FROM paymentTypes WHERE Name = ?"
                arrPaymentTypesNewIDs.Add(CInt(dbApplication.ExecuteScalar(sql, paymentTypeName)))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Its column aliases and the table name "PaymentTypes" match exactly what ImportPaymentTypes
    ''' reads.
    ''' </summary>
    Private Function GetPaymentTypesDataSet() As DataSet
        Dim sql As String
        sql = "SELECT paymentTypes.ID AS paymentTypes_ID, " & _
                    "paymentTypes.Name AS paymentTypes_Name, " & _
                    "paymentTypes.PaymentMethod AS paymentTypes_PaymentMethod " & _
              "FROM paymentTypes"
        Return dbApplication.ExecuteDataset(sql, "PaymentTypes")
    End Function

    ''' <summary>
    ''' Import the Invoice Data
    ''' </summary>
    Private Function ImportInvoiceData() As Boolean
        ' Imports every row of OperationsRelated inside one database transaction. It resolves
        ' payment types, runs the Process* steps per row, assigns new account numbers per
        ' document, inserts operations and document headers, optionally copies prices, and changes
        ' store quantities. Returns False on a missing table, a store shortage or any exception,
        ' rolling back in the last two cases. Returns True without doing anything when
        ' invoicesLogExists is False.
        Dim sql As String

        If invoicesLogExists Then
            Busy(True)
            ' The lookup tables and ID lists are recreated on each call, so mappings from a
            ' previous import do not carry over.
            htGoods = New Hashtable
            htPartners = New Hashtable
            htObjects = New Hashtable
            htUsers = New Hashtable
            htCurrencies = New Hashtable
            htOperations = New Hashtable
            htLots = New Hashtable
            htObjectsInCashBook = New Hashtable
            arrExistingGoodsIDs = New ArrayList
            arrNonExistingGoodsIDs = New ArrayList
            arrNonExistingPartnersIDs = New ArrayList
            arrNonExistingObjectsIDs = New ArrayList
            arrNonExistingUsersIDs = New ArrayList
            arrPaymentTypesOldIDs = New ArrayList
            arrPaymentTypesNewIDs = New ArrayList

            ' Without OperationsRelated no transaction has been started yet, so returning here
            ' only needs the Busy state reset.
            If IsNothing(dsInvoices.Tables("OperationsRelated")) Then
                MIMessageBox.Show(Dictionary.GetResource("strImportImpossible1"), Dictionary.GetResource("strImportCaption"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
                Busy(False)
                Return False
            End If

            Dim varObject As Object
            ' invoiceNumber and currentOperType hold the previous row's source Acct and OperType.
            ' Both start at 0 and decide whether a new document header is written.
            Dim invoiceNumber As Integer
            Dim currentAcct As Integer
            Dim currentOperType As Integer

            Dim i As Integer = 0
            Dim docTypes As String
            Dim docTypeKey As String
            Dim dataColumn As DataColumn

            ' IsUpdated is created only if absent, defaults to False for rows added later, and is
            ' removed again after a successful commit. Every row is reset to False first, so
            ' values from an earlier run are not kept.
            If dsInvoices.Tables("OperationsRelated").Columns.Contains("IsUpdated") Then
                dataColumn = dsInvoices.Tables("OperationsRelated").Columns("IsUpdated")
            Else
                ' add isUpdated column for successful update
                dataColumn = dsInvoices.Tables("OperationsRelated").Columns.Add("IsUpdated", GetType(Boolean))
                dataColumn.DefaultValue = False
            End If

            ' initialize IsUpdated column
            For Each r As System.Data.DataRow In dsInvoices.Tables("OperationsRelated").Rows
                r("IsUpdated") = False
            Next

            ' All inserts and updates below share this transaction. Each return inside the Try
            ' follows a rollback, and the normal path commits.
            dbApplication.BeginTransaction()

            Try
                SetMDIStatus(Dictionary.GetResource("strImportData"))

                ' Payment types are imported first because the document inserts below map payment
                ' types through the ID lists this call fills.
                ImportPaymentTypes(dsInvoices)

                ' For each row, the Process* calls run before any of the row's values are read for
                ' the INSERT statements.
                For Each currentOperation As System.Data.DataRow In dsInvoices.Tables("OperationsRelated").Rows
                    ProcessGoods(currentOperation, True)
                    ProcessPartners(currentOperation, True)
                    ProcessObjects(currentOperation, True)
                    ProcessUsers(currentOperation, True)
                    ProcessCurrencies(currentOperation, True)

                    If config.Lot Then
                        ProcessLots(currentOperation, True)
                    End If

                    'If there were changes to the operations table,
                    'be sure to update the Invoices Table
                    Dim sign As Integer = CInt(currentOperation("Operations_Sign"))
                    ' Both remapping calls run on every row, before this row's OperType is read
                    ' for the account key below.
                    UpdateInvoicesTable("OperationsRelated", "operations_OperType", TOperType.ConsignationAccounting, TOperType.Sale)
                    UpdateInvoicesTable("OperationsRelated", "operations_OperType", TOperType.ReceiveConsignationAccounting, TOperType.Delivery)

                    'load currentAcct
                    docTypes = currentOperation("operations_OperType").ToString() & "_" & currentOperation("operations_Acct").ToString()

                    ' docTypes is the source "OperType_Acct", e.g. "2_15". Each distinct key gets
                    ' one new account number, and later rows with the same key reuse it from
                    ' htOperations.
                    If Not htOperations.Contains(docTypes) Then
                        Dim sqlDocTypes As String = String.Empty
                        Dim operType As Double = Val(currentOperation("operations_OperType"))
                        ' Paired types share one numbering: for 7 or 8 the next number is taken
                        ' over both types, and likewise for 2 with 16 and for 1 with 42. Any other
                        ' type is numbered alone.
                        If operType = 7 OrElse operType = 8 Then
                            ' Разходни протоколи с ДДС и Фактури към разходен протокол с дДС
                            sqlDocTypes = CStr(7) & "," & CStr(8)
                        ElseIf operType = 2 OrElse operType = 16 Then
                            ' Разходни фактури и Приходни към документ
                            sqlDocTypes = CStr(2) & "," & CStr(16)
                        ElseIf operType = 1 OrElse operType = 42 Then
                            ' Приходни фактури и Разходни към документ
                            sqlDocTypes = CStr(1) & "," & CStr(42)
                        Else
                            sqlDocTypes = currentOperation("operations_OperType").ToString()
                        End If
                        ' MAX(Acct)+1 is NULL when no matching rows exist, which gives 1. For
                        ' example, with a highest Acct of 40 for types 2 and 16, key "2_15" gets
                        ' 41. Once its rows are inserted, a later key "2_16" queries again and
                        ' gets 42.
                        sql = "SELECT MAX(Acct)+1 FROM operations WHERE OperType IN (" & sqlDocTypes & ")"
                        ' With DocsByObjects enabled, numbering is also kept separate per object.
                        If config.DocsByObjects Then sql &= " AND ObjectID=" & currentOperation("operations_ObjectID").ToString()
                        varObject = dbApplication.ExecuteScalar(sql)
                        If IsDBNull(varObject) Then
                            currentAcct = 1
                        Else
                            currentAcct = CInt(varObject)
                        End If

                        ' The new number, with the prefix GetPrefix returns for the row's type, is
                        ' recorded in nextacct.
                        docTypeKey = GetPrefix(CInt(currentOperation("operations_OperType")))
                        sql = "INSERT INTO nextacct (NextAcct) VALUES ('" & docTypeKey & currentAcct.ToString() & "')"
                        dbApplication.ExecuteNonQuery(sql)
                        'in case of multiple operTypes they add one for both of them,
                        'so when asked we pass either one and we return the one
                        If ((Val(currentOperation("operations_OperType")) = TOperType.Transfer) _
                           Or (Val(currentOperation("operations_OperType")) = TOperType.TransferOut)) Then

                            ' For Transfer and TransferOut both keys are stored with the same
                            ' number. The two sides of one source transfer then share one account,
                            ' even though only one of them triggered the query.
                            docTypes = Val(TOperType.Transfer) & "_" & currentOperation("operations_Acct").ToString()
                            htOperations.Add(docTypes, currentAcct)
                            docTypes = Val(TOperType.TransferOut) & "_" & currentOperation("operations_Acct").ToString()
                            htOperations.Add(docTypes, currentAcct)
                        Else
                            htOperations.Add(docTypes, currentAcct)
                        End If
                    Else
                        currentAcct = CInt(htOperations(docTypes))
                    End If

                    ' A type 2 row with Sign 0 is written with Sign -1, and a type 1 row with Sign
                    ' 0 with Sign 1. The local sign changes with it, so e.g. Qtty 5 on such a type
                    ' 2 row takes 5 from the store. All three INSERT texts stop after the date;
                    ' the remaining columns are appended below.
                    If (currentOperation("operations_OperType").ToString = "2") AndAlso (currentOperation("operations_Sign").ToString = "0") Then
                        sign = -1
                        sql = "INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], SrcDocID, UserID, UserRealTime)  " & _
                                                        "VALUES (" & currentOperation("operations_OperType").ToString() & ", " & currentAcct.ToString() & ", " & currentOperation("operations_GoodID").ToString() & ", " & currentOperation("operations_PartnerID").ToString() & ", " & currentOperation("operations_ObjectID").ToString() & ", " & currentOperation("operations_OperatorID").ToString() & ", " & currentOperation("operations_Qtty").ToString() & ", " & "-1" & ", " & currentOperation("operations_PriceIn").ToString() & ", " & currentOperation("operations_PriceOut").ToString() & ", " & currentOperation("operations_VATIn").ToString() & ", " & currentOperation("operations_VATOut").ToString() & ", " & currentOperation("operations_Discount").ToString() & ", " & currentOperation("operations_CurrencyID").ToString() & ", " & currentOperation("currencies_ExchangeRate").ToString() & ", " & "'" & Format(CDate(currentOperation("operations_Date")), "yyyy-MM-dd") & "',"
                    ElseIf (currentOperation("operations_OperType").ToString = "1") AndAlso (currentOperation("operations_Sign").ToString = "0") Then
                        sign = 1
                        sql = "INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], SrcDocID, UserID, UserRealTime)  " & _
                                                       "VALUES (" & currentOperation("operations_OperType").ToString() & ", " & currentAcct.ToString() & ", " & currentOperation("operations_GoodID").ToString() & ", " & currentOperation("operations_PartnerID").ToString() & ", " & currentOperation("operations_ObjectID").ToString() & ", " & currentOperation("operations_OperatorID").ToString() & ", " & currentOperation("operations_Qtty").ToString() & ", " & "1" & ", " & currentOperation("operations_PriceIn").ToString() & ", " & currentOperation("operations_PriceOut").ToString() & ", " & currentOperation("operations_VATIn").ToString() & ", " & currentOperation("operations_VATOut").ToString() & ", " & currentOperation("operations_Discount").ToString() & ", " & currentOperation("operations_CurrencyID").ToString() & ", " & currentOperation("currencies_ExchangeRate").ToString() & ", " & "'" & Format(CDate(currentOperation("operations_Date")), "yyyy-MM-dd") & "',"
                    Else
                        sql = "INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], SrcDocID, UserID, UserRealTime)  " & _
                                                        "VALUES (" & currentOperation("operations_OperType").ToString() & ", " & currentAcct.ToString() & ", " & _
                                                        currentOperation("operations_GoodID").ToString() & ", " & _
                                                        currentOperation("operations_PartnerID").ToString() & ", " & _
                                                        currentOperation("operations_ObjectID").ToString() & ", " & _
                                                        currentOperation("operations_OperatorID").ToString() & ", " & _
                                                        currentOperation("operations_Qtty").ToString() & ", " & _
                                                        currentOperation("operations_Sign").ToString() & ", " & _
                                                        currentOperation("operations_PriceIn").ToString() & ", " & _
                                                        currentOperation("operations_PriceOut").ToString() & ", " & _
                                                        currentOperation("operations_VATIn").ToString() & ", " & _
                                                        currentOperation("operations_VATOut").ToString() & ", " & _
                                                        currentOperation("operations_Discount").ToString() & ", " & _
                                                        currentOperation("operations_CurrencyID").ToString() & ", " & _
                                                        currentOperation("currencies_ExchangeRate").ToString() & ", " & _
                                                        "'" & Format(CDate(currentOperation("operations_Date")), "yyyy-MM-dd") & "',"
                    End If
                    ' Without lots, the Lot column gets a blank string and LotID gets 1. With
                    ' lots, both come from the row.
                    If config.Lot = False Then
                        sql += " ' ', 1, "
                    Else
                        sql += "'" & AvoidNullText(currentOperation("operations_Lot").ToString()) & "', "
                        sql += " " & currentOperation("operations_LotID").ToString() & ", "
                    End If
                    ' UserRealTime is the database server's current time from GETDATE(), not a
                    ' value from the source.
                    sql += "'" & AvoidNullText(currentOperation("operations_Note").ToString()) & "', " & currentOperation("operations_SrcDocID").ToString() & ", " & currentOperation("operations_UserID").ToString() & ", GETDATE())"

                    dbApplication.ExecuteNonQuery(sql)


                    ' Payment type values under 5 are kept unchanged. Larger values are mapped by
                    ' the position of the old ID, e.g. OldIDs(0)=7 with NewIDs(0)=12 turns 7 into
                    ' 12. "1" stays when either list is empty. An old ID missing from the list
                    ' makes IndexOf return -1, the list index throws, and the Catch rolls
                    ' everything back.
                    Dim newPaymentType As String = "1"

                    If CInt(currentOperation("documents_PaymentType")) < 5 Then
                        newPaymentType = currentOperation("documents_PaymentType").ToString()
                    Else
                        If arrPaymentTypesOldIDs.Count > 0 AndAlso arrPaymentTypesNewIDs.Count > 0 Then
                            newPaymentType = arrPaymentTypesNewIDs(arrPaymentTypesOldIDs.IndexOf(CInt(currentOperation("documents_PaymentType")))).ToString()
                        End If
                    End If
                    ' A header is written only when the invoice number is not null. It is written
                    ' only for the first of consecutive rows sharing the same source Acct and
                    ' OperType, so a document with several lines gets one documents row.
                    If currentOperation("documents_InvoiceNumber") IsNot System.DBNull.Value Then
                        If CInt(currentOperation("operations_Acct")) <> invoiceNumber Then
                            sql = "INSERT INTO documents (Acct, InvoiceNumber, OperType, InvoiceDate, DocumentType, PaymentType, Recipient, EGN, Provider, TaxDate, Reason, Description, Place) " & _
                                    "VALUES (" & _
                                        currentAcct.ToString() & ", " & _
                                        "'" & dbApplication.ParseInputParameter(currentOperation("documents_InvoiceNumber").ToString(), False) & "'," & _
                                        currentOperation("operations_OperType").ToString() & "," & _
                                        "'" & Format(CDate(currentOperation("documents_InvoiceDate")), "yyyy-MM-dd") & "'," & _
                                        currentOperation("documents_DocumentType").ToString() & "," & _
                                        newPaymentType & "," & _
                                        "'" & AvoidNullText(dbApplication.ParseInputParameter(currentOperation("documents_Recipient").ToString(), False)) & "'," & _
                                        "'" & AvoidNullText(dbApplication.ParseInputParameter(currentOperation("documents_EGN").ToString(), False)) & "'," & _
                                        "'" & AvoidNullText(dbApplication.ParseInputParameter(currentOperation("documents_Provider").ToString(), False)) & "'," & _
                                        "'" & Format(CDate(currentOperation("documents_TaxDate")), "yyyy-MM-dd") & "'," & _
                                         "'" & AvoidNullText(dbApplication.ParseInputParameter(currentOperation("documents_Reason").ToString(), False)) & "'," & _
                                        "'" & AvoidNullText(dbApplication.ParseInputParameter(currentOperation("documents_Description").ToString(), False)) & "'," & _
                                        "'" & AvoidNullText(dbApplication.ParseInputParameter(currentOperation("documents_Place").ToString(), False)) & "')"
                            dbApplication.ExecuteNonQuery(sql)
                        Else
                            If CInt(currentOperation("operations_OperType")) <> currentOperType Then
                                sql = "INSERT INTO documents (Acct, InvoiceNumber, OperType, InvoiceDate, DocumentType, PaymentType, Recipient, EGN, Provider, TaxDate, Reason, Description, Place) " & _
                                        "VALUES (" & _
                                            currentAcct.ToString() & ", " & _
                                            "'" & dbApplication.ParseInputParameter(currentOperation("documents_InvoiceNumber").ToString(), False) & "'," & _
                                            currentOperation("operations_OperType").ToString() & "," & _
                                            "'" & Format(CDate(currentOperation("documents_InvoiceDate")), "yyyy-MM-dd") & "'," & _
                                            currentOperation("documents_DocumentType").ToString() & "," & _
                                            newPaymentType & "," & _
                                            "'" & AvoidNullText(dbApplication.ParseInputParameter(currentOperation("documents_Recipient").ToString(), False)) & "'," & _
                                            "'" & AvoidNullText(dbApplication.ParseInputParameter(currentOperation("documents_EGN").ToString(), False)) & "'," & _
                                            "'" & AvoidNullText(dbApplication.ParseInputParameter(currentOperation("documents_Provider").ToString(), False)) & "'," & _
                                            "'" & Format(CDate(currentOperation("documents_TaxDate")), "yyyy-MM-dd") & "'," & _
                                            "'" & AvoidNullText(dbApplication.ParseInputParameter(currentOperation("documents_Reason").ToString(), False)) & "'," & _
                                            "'" & AvoidNullText(dbApplication.ParseInputParameter(currentOperation("documents_Description").ToString(), False)) & "'," & _
                                            "'" & AvoidNullText(dbApplication.ParseInputParameter(currentOperation("documents_Place").ToString(), False)) & "')"
                                dbApplication.ExecuteNonQuery(sql)
                            End If
                        End If
                    End If

                    ' Each row overwrites the good's PriceIn and the Price of all its store rows.
                    ' When several rows carry the same good, the last row's price remains.
                    If chbCopyPriceIn.Checked Then
                        ' update store with particular price
                        sql = "UPDATE goods " +
                              "SET PriceIn = " & currentOperation("operations_PriceIn").ToString() & " " +
                              "WHERE ID=" & CInt(currentOperation("operations_GoodID").ToString())
                        dbApplication.ExecuteNonQuery(sql)

                        sql = "UPDATE store " +
                              "SET Price = " & currentOperation("operations_PriceIn").ToString() & " " +
                              "WHERE GoodID = " & CInt(currentOperation("operations_GoodID").ToString())
                        dbApplication.ExecuteNonQuery(sql)
                    End If

                    ' PriceOut2 of the good is likewise overwritten by each row's PriceOut, so the
                    ' last row for a good wins.
                    If chbCopyPriceOut.Checked Then
                        'update goods with particular price
                        sql = "UPDATE goods " & _
                              "SET PriceOut2=" & currentOperation("operations_PriceOut").ToString() & _
                              " WHERE ID=" & currentOperation("operations_GoodID").ToString()
                        dbApplication.ExecuteNonQuery(sql)
                    End If

                    ' update StoreTable
                    Dim objectID As Integer = CInt(currentOperation("operations_ObjectID"))
                    Dim goodID As Integer = CInt(currentOperation("operations_GoodID"))
                    ' The quantity is signed here. With lots, the lot overload also receives the
                    ' lot name, purchase price and lot ID.
                    Dim qttySigned As Double = CDbl(currentOperation("operations_Qtty")) * sign

                    If config.Lot Then
                        Dim goodLot As String = String.Empty
                        Dim goodLotID As Integer
                        Dim goodPriceIn As Double

                        goodLot = currentOperation("operations_Lot").ToString()
                        goodPriceIn = CDbl(currentOperation("operations_PriceIn"))
                        goodLotID = CType(currentOperation("operations_LotID"), Integer)

                        ' A failed store update rolls back everything imported so far, clears
                        ' status and progress, and returns False. The Finally block still resets
                        ' Busy and disposes dsInvoices.
                        If Not UpdateQttyInStore(objectID, goodID, qttySigned, goodLot, goodPriceIn, goodLotID) Then
                            MIMessageBox.Show(String.Format(Dictionary.GetResource("strInvalidEnoughQttyLots"), CType(currentOperation("goods_Name"), String), CType(currentOperation("operations_Lot"), String)), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                            dbApplication.RollBackTransaction()
                            SetMDIStatus(String.Empty)
                            SetMDIPercent(-1)
                            Return False
                        End If
                    Else
                        If Not UpdateQttyInStore(objectID, goodID, qttySigned) Then
                            MIMessageBox.Show(String.Format(Dictionary.GetResource("strInvalidEnoughQtty"), CType(currentOperation("goods_Name"), String)), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                            dbApplication.RollBackTransaction()
                            SetMDIStatus(String.Empty)
                            SetMDIPercent(-1)
                            Return False
                        End If

                    End If

                    ' Saved after the row is fully processed, so the next row's header check
                    ' compares against it.
                    invoiceNumber = CInt(currentOperation("operations_Acct"))
                    currentOperType = CInt(currentOperation("operations_OperType"))

                    '   Progress bar
                    SetMDIPercent(CInt((100 / dsInvoices.Tables("OperationsRelated").Rows.Count) * (i + 1)))
                    ' The percentage is computed with i before this increment, so with 4 rows the
                    ' bar reaches 25, 50, 75 and 100.
                    i = i + 1


                Next
                ' After all rows, and with lots enabled, store rows without LotOrder get their own
                ' ID as order, and store rows left at zero quantity are deleted. Both steps run
                ' inside the same transaction.
                If config.Lot Then
                    sql = "UPDATE store SET LotOrder = ID WHERE LotOrder IS NULL"
                    dbApplication.ExecuteNonQuery(sql)
                    sql = "DELETE FROM store WHERE Qtty = 0"
                    dbApplication.ExecuteNonQuery(sql)
                End If

                ' The commit comes before logging and removing IsUpdated, so an exception in those
                ' two steps reaches the Catch with the data already committed.
                dbApplication.CommitTransaction()
                'write down the imported goods into the log file
                LogNomenclatureData()

                ' removing the column
                dsInvoices.Tables("OperationsRelated").Columns.Remove(dataColumn)
            Catch ex As Exception
                ' Any exception rolls back, is reported through ErrorReport, shows the import
                ' error message, and returns False.
                dbApplication.RollBackTransaction()
                SetMDIStatus("")

                ErrorReport.ShowError(ex, "ImportExportOperations.ImportInvoiceData", "")
                MIMessageBox.Show(Dictionary.GetResource("strImportError"), Dictionary.GetResource("strImportCaption"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
                Return False
            Finally
                Busy(False)
                ' dsInvoices is disposed on every path through the Try, including success, so
                ' callers hold a disposed dataset after this call.
                If Not (dsInvoices Is Nothing) Then
                    dsInvoices.Dispose()
                End If
            End Try

        End If
        ' Also reached when invoicesLogExists is False, so True means nothing failed, not that
        ' anything was imported.
        Return True
    End Function

    ''' <summary>
    ''' Update quantity in store after import of the current operation
    ''' </summary>
    Private Function UpdateQttyInStore(ByVal objectID As Integer, ByVal goodID As Integer, ByVal qttyToUpdate As Double) As Boolean

        ' A zero change returns True without touching the database.
        If qttyToUpdate = 0 Then
            Return True
        End If

        ' Only decreases are checked, and only when negative stock is disallowed. The current
        ' quantity plus the change is rounded to DecimalPlacesQuantity and must not drop below 0.
        ' For example, 3 in store and a change of -5 gives -2, and the method returns False
        ' without updating.
        If config.NegativeQtty = False AndAlso qttyToUpdate < 0 Then
            If MIRound(CDbl(dbApplication.ExecuteScalar("SELECT Qtty " & _
                                                        "FROM store " & _
                                                        "WHERE ObjectID = ? AND GoodID= ?", objectID, goodID)) + qttyToUpdate, config.DecimalPlacesQuantity) < 0 Then
                Return False
            End If
        End If

        ' The signed change is added in place through parameters. The number of updated rows is
        ' not checked, so True is returned even when no store row exists for that object and good.
        Dim sql As String = "UPDATE store " & _
                            "SET Qtty = Qtty + (?)" & vbNewLine & _
                            " WHERE ObjectID = ? AND GoodID = ?"
        dbApplication.ExecuteNonQuery(sql, qttyToUpdate, objectID, goodID)
        Return True
    End Function

    ''' <summary>
    ''' Fills the imports/exports/synchronize tree view
    ''' </summary>
    Private Sub FillOptionsTreeView()
        ' Each node's image index stays tied to its option, 0 to 5. The third node depends on
        ' FeatureIsAvailableInternal and the last on config.Country, so a node's position in Nodes
        ' can differ from its image index.
        TabItemsTree.Nodes.Add(New System.Windows.Forms.TreeNode(Dictionary.GetResource("tbpImport.Text"), 0, 0))
        TabItemsTree.Nodes.Add(New System.Windows.Forms.TreeNode(Dictionary.GetResource("tbpExport.Text"), 1, 1))
        If FeatureIsAvailableInternal() Then
            TabItemsTree.Nodes.Add(New System.Windows.Forms.TreeNode("Melsatix", 2, 2))
        End If
        TabItemsTree.Nodes.Add(New System.Windows.Forms.TreeNode(Dictionary.GetResource("tbpExportInvoices.Text"), 3, 3))
        TabItemsTree.Nodes.Add(New System.Windows.Forms.TreeNode(Dictionary.GetResource("tbpMWPLightExchange.Text"), 4, 4))
        If config.Country = TCountry.Bulgaria Then
            TabItemsTree.Nodes.Add(New System.Windows.Forms.TreeNode("Одиторски файл", 5, 5))
        End If
    End Sub

#End Region


End Class
End Namespace
