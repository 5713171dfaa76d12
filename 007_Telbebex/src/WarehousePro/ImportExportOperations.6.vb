Imports System.Data.SqlClient
Imports System.IO
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.Direction
Imports Telbebex.Controls
Imports Telbebex.Controls.MIMessageBox
Imports Telbebex.Data
Imports Telbebex.Resources

Namespace WarehousePro
Partial Public Class ImportExportOperations
    Inherits Telbebex.Controls.MIForm

#Region "Documents exporting"

    ''' <summary>
    ''' Export documents from the dipazone
    ''' </summary>
    Private Function ExportTaxDocuments() As Boolean
        ' Exports the operations behind tax documents (sale invoices, delivery invoices, debit
        ' notes and credit notes) to an XML file. The function builds one joined SQL query over
        ' operations and seven related tables, narrowed by the document number ranges typed into
        ' four pairs of text boxes. It runs the query with the parameters gathered in
        ' m_documentsParameters and adds payment types and dtDescription to the result. It then
        ' writes everything, schema included, to invoicesFile under the application data path, and
        ' can optionally move that file to a removable drive. It returns True only when the export
        ' (and any requested move) finishes, and False on an empty result, a declined confirmation
        ' or any error.
        Busy(True)
        'WHERE Clause in beginnig
        Dim whereClause As String = "WHERE " & "operations.GoodID = goods.ID AND " & _
                                    "operations.ObjectID = objects.ID AND " & _
                                    "operations.PartnerID = partners.ID AND " & _
                                    "operations.CurrencyID = currencies.ID AND " & _
                                    "operations.OperatorID = users.ID AND " & _
                                    "operations.LotID = lots.ID AND " & _
                                    "documents.OperType = operations.OperType AND " & _
                                    "documents.Acct = operations.Acct "
        ' The four range fragments are appended one after another, so the order of the calls below
        ' sets the order of the alternatives inside the final parenthesised group.
        Dim documentsWhere As String
        ' Cleared first so that parameters from an earlier export are not sent to ExecuteDataset
        ' along with the ones gathered for this run's ranges.
        m_documentsParameters.Clear()
        documentsWhere = GenerateDocumentsWHERE(tbSaleInvoiceFrom, tbSaleInvoiceTo)
        documentsWhere &= GenerateDocumentsWHERE(tbDeliveryInvoiceFrom, tbDeliveryInvoiceTo)
        documentsWhere &= GenerateDocumentsWHERE(tbDebitNoteFrom, tbDebitNoteTo)
        documentsWhere &= GenerateDocumentsWHERE(tbCreditNoteFrom, tbCreditNoteTo)
        ' The trim check keeps a blank result from adding an empty group. With no range filled in,
        ' no document filter is added and every operation that joins to all the tables is
        ' exported.
        If documentsWhere.Trim <> String.Empty Then
            ' The combined fragment loses its last four characters before it is wrapped in
            ' parentheses and appended with AND. Dropping them is what keeps a dangling connector
            ' out of the group.
            documentsWhere = documentsWhere.Substring(0, documentsWhere.Length - 4)
            whereClause += "AND (" & documentsWhere & ")"
        End If

        ' Every column is aliased as table_column, so one flat table can hold the fields of all
        ' eight tables without name clashes. Changing an alias changes the element names in the
        ' written XML.
        Dim select_operations As String = "SELECT operations.ID AS operations_ID, " & _
                        "operations.OperType AS operations_OperType, " & _
                        "operations.Acct AS operations_Acct, " & _
                        "operations.GoodID AS operations_GoodID, " & _
                        "operations.PartnerID AS operations_PartnerID, " & _
                        "operations.ObjectID AS operations_ObjectID, " & _
                        "operations.OperatorID AS operations_OperatorID, " & _
                        "operations.Qtty AS operations_Qtty, " & _
                        "operations.Sign AS operations_Sign, " & _
                        "operations.PriceIn AS operations_PriceIn, " & _
                        "operations.PriceOut AS operations_PriceOut, " & _
                        "operations.VATIn AS operations_VATIn, " & _
                        "operations.VATOut AS operations_VATOut, " & _
                        "operations.Discount AS operations_Discount, " & _
                        "operations.CurrencyID AS operations_CurrencyID, " & _
                        "operations.Date AS operations_Date, " & _
                        "operations.Lot AS operations_Lot, " & _
                        "operations.LotID AS operations_LotID, " & _
                        "operations.Note AS operations_Note, " & _
                        "operations.SrcDocID AS operations_SrcDocID, " & _
                        "operations.UserID AS operations_UserID, " & _
                        "operations.UserRealTime AS operations_UserRealTime, " & _
                        "lots.ID AS lots_ID, " & _
                        "lots.SerialNo AS lots_SerialNo, " & _
                        "lots.Location AS lots_Location, " & _
                        "lots.ProductionDate AS lots_ProductionDate, " & _
                        "lots.EndDate AS lots_EndDate, " & _
                        "goods.ID AS goods_ID, " & _
                        "goods.Code AS goods_Code, " & _
                        "goods.BarCode1 AS goods_BarCode1, " & _
                        "goods.BarCode2 AS goods_BarCode2, " & _
                        "goods.BarCode3 AS goods_BarCode3, " & _
                        "goods.Catalog1 AS goods_Catalog1, " & _
                        "goods.Catalog2 AS goods_Catalog2, " & _
                        "goods.Catalog3 AS goods_Catalog3, " & _
                        "goods.Name AS goods_Name, " & _
                        "goods.Name2 AS goods_Name2, " & _
                        "goods.Measure1 AS goods_Measure1, " & _
                        "goods.Measure2 AS goods_Measure2, " & _
                        "goods.Ratio AS goods_Ratio, " & _
                        "goods.PriceIn AS goods_PriceIn, " & _
                        "goods.PriceOut1 AS goods_PriceOut1, " & _
                        "goods.PriceOut2 AS goods_PriceOut2, " & _
                        "goods.PriceOut3 AS goods_PriceOut3, " & _
                        "goods.PriceOut4 AS goods_PriceOut4, " & _
                        "goods.PriceOut5 AS goods_PriceOut5, " & _
                        "goods.PriceOut6 AS goods_PriceOut6, " & _
                        "goods.PriceOut7 AS goods_PriceOut7, " & _
                        "goods.PriceOut8 AS goods_PriceOut8, " & _
                        "goods.PriceOut9 AS goods_PriceOut9, " & _
                        "goods.PriceOut10 AS goods_PriceOut10, " & _
                        "goods.MinQtty AS goods_MinQtty, " & _
                        "goods.NormalQtty AS goods_NormalQtty,  " & _
                        "goods.Description AS goods_Description, " & _
                        "goods.Type AS goods_Type, " & _
                        "goods.IsRecipe AS goods_IsRecipe, " & _
                        "goods.TaxGroup AS goods_TaxGroup, " & _
                        "goods.IsVeryUsed AS goods_IsVeryUsed, " & _
                        "goods.GroupID AS goods_GroupID, " & _
                        "goods.Deleted AS goods_Deleted, "
        ' The goods list ends with a comma and the objects, partners, users and currencies lists
        ' each do too. Only the final documents column has no trailing comma, so the comma pattern
        ' must be kept when columns are added or moved.
        select_operations &= "objects.ID AS objects_ID, " & _
                             "objects.Code AS objects_Code, " & _
                             "objects.Name AS objects_Name, " & _
                             "objects.Name2 AS objects_Name2, " & _
                             "objects.IsVeryUsed AS objects_IsVeryUsed, " & _
                             "objects.GroupID AS objects_GroupID, " & _
                             "objects.PriceGroup AS objects_PriceGroup, " & _
                             "objects.Deleted AS objects_Deleted, "
        select_operations &= "partners.ID AS partners_ID, " & _
                             "partners.Code AS partners_Code, " & _
                             "partners.Company AS partners_Company, " & _
                             "partners.Company2 AS partners_Company2, " & _
                             "partners.MOL AS partners_MOL, " & _
                             "partners.MOL2 AS partners_MOL2, " & _
                             "partners.City AS partners_City, " & _
                             "partners.City2 AS partners_City2, " & _
                             "partners.Address AS partners_Address, " & _
                             "partners.Address2 AS partners_Address2, " & _
                             "partners.Phone AS partners_Phone, " & _
                             "partners.Phone2 AS partners_Phone2, " & _
                             "partners.Fax AS partners_Fax, " & _
                             "partners.eMail AS partners_eMail, " & _
                             "partners.TaxNo AS partners_TaxNo, " & _
                             "partners.Bulstat AS partners_Bulstat, " & _
                             "partners.BankName AS Partners_BankName, " & _
                             "partners.BankCode AS partners_BankCode, " & _
                             "partners.BankAcct AS partners_BankAcct, " & _
                             "partners.BankVATName AS partners_BankVATName, " & _
                             "partners.BankVATCode AS partners_BankVATCode, " & _
                             "partners.BankVATAcct AS partners_BankVATAcct, " & _
                             "partners.PriceGroup AS partners_PriceGroup, " & _
                             "partners.Discount AS partners_Discount, " & _
                             "partners.Type AS partners_Type, " & _
                             "partners.IsVeryUsed AS partners_IsVeryUsed, " & _
                             "partners.UserID AS partners_UserID, " & _
                             "partners.GroupID AS partners_GroupID, " & _
                             "partners.UserRealTime AS partners_UserRealTime, " & _
                             "partners.Deleted AS partners_Deleted, "
        ' users_Password is selected as an empty string literal. The column still exists in the
        ' export but carries no stored value from the users table.
        select_operations &= "users.ID AS users_ID, " & _
                             "users.Code AS users_Code, " & _
                             "users.Name AS users_Name, " & _
                             "users.Name2 AS users_Name2, " & _
                             "users.IsVeryUsed AS users_IsVeryUsed, " & _
                             "users.GroupID AS users_GroupID, " & _
                             "'' AS users_Password, " & _
                             "users.UserLevel AS users_UserLevel, " & _
                             "users.Deleted AS users_Deleted, "
        select_operations &= "currencies.ID AS currencies_ID, " & _
                             "currencies.Currency AS currencies_Currency, " & _
                             "currencies.Description AS currencies_Description, " & _
                             "currencies.ExchangeRate AS currencies_ExchangeRate, " & _
                             "currencies.Deleted AS currencies_Deleted, "
        ' Documents are matched to operations only by OperType and Acct. An operation with no
        ' document row of the same type and account is therefore dropped by the join.
        select_operations &= "documents.InvoiceNumber AS documents_InvoiceNumber, " & _
                             "documents.InvoiceDate AS documents_InvoiceDate, " & _
                             "documents.DocumentType AS documents_DocumentType, " & _
                             "documents.PaymentType AS documents_PaymentType, " & _
                             "documents.Recipient AS documents_Recipient, " & _
                             "documents.EGN AS documents_EGN, " & _
                             "documents.Provider AS documents_Provider, " & _
                             "documents.TaxDate AS documents_TaxDate, " & _
                             "documents.Reason AS documents_Reason, " & _
                             "documents.Description AS documents_Description, " & _
                             "documents.Place AS documents_Place "

        ' This is an old-style comma join, and the WHERE clause supplies every join condition. An
        ' operation lacking a matching good, object, partner, currency, user, lot or document row
        ' is excluded from the export.
        select_operations &= "FROM operations, goods, objects, partners, users, currencies, lots, documents "

        'WHERE Clause in middle
        select_operations &= whereClause
        'Order by the ending
        select_operations &= " ORDER BY operations.OperType, operations.Acct, operations.ID"
        ' Any Return inside this Try still runs the Finally block, so the busy state is reset and
        ' the dataset disposed on every path out.
        Try
            ' The result goes into a table named OperationsRelated, which the row check below
            ' reads by that name.
            dsImportExport = dbApplication.ExecuteDataset(select_operations, "OperationsRelated", m_documentsParameters.ToArray())
            ' The DataSetName becomes the root element name of the written XML.
            dsImportExport.DataSetName = "Telbebex"

            ' When no operation matches, no file is written. The user sees an error and the
            ' function returns False.
            If dsImportExport.Tables("OperationsRelated").Rows.Count = 0 Then
                MIMessageBox.Show(Dictionary.GetResource("strNoRows"), _
                                  Dictionary.GetResource("strExportError"), _
                                  MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
                Return False
            End If
            ' Payment types and the description table are merged in before writing, so one file
            ' carries them alongside the operations.
            dsImportExport.Merge(GetPaymentTypesDataSet())
            dsImportExport.Merge(dtDescription)
            ' WriteSchema embeds the schema, so a reader can rebuild column types from the file
            ' itself. Any existing file at this path is replaced.
            dsImportExport.WriteXml(Path.Combine(GetApplicationDataPath(), invoicesFile), XmlWriteMode.WriteSchema)

            ' The local file has already been written at this point. Declining or failing the copy
            ' below leaves it in place but still returns False.
            If chbCopyToRemovableInvoice.Checked Then
                If MIMessageBox.Show(Dictionary.GetResource("strCopyToConfirmation"), Dictionary.GetResource("strImportCaption"), MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Asterisk) = MIMessageBox.DialogResult.Yes Then
                    DoEvents()
                    Dim removableDrivesList As ArrayList = GetRemovableDrives()
                    ' Sorting and then reversing puts the entry that sorts last first. With E:\
                    ' and F:\ present, F:\ is chosen.
                    removableDrivesList.Sort()
                    removableDrivesList.Reverse()
                    Try
                        ' An empty list or a drive path that does not exist as a directory falls
                        ' to the Else branch, which reports that the drive is not ready.
                        If removableDrivesList.Count > 0 AndAlso Directory.Exists(removableDrivesList(0).ToString) Then
                            Dim destinationSha As String = Path.Combine(removableDrivesList(0).ToString, invoicesFile)
                            ' An existing file at the destination is deleted first, because
                            ' File.Move throws when the target already exists.
                            If File.Exists(destinationSha) Then
                                File.Delete(destinationSha)
                            End If
                            ' Move rather than copy: after success, invoicesFile no longer exists
                            ' under the application data path.
                            File.Move(Path.Combine(GetApplicationDataPath(), invoicesFile), destinationSha)
                        Else
                            ' This branch clears both the dataset tables and dtDescription before
                            ' reporting the drive as not ready.
                            dsImportExport.Tables.Clear()
                            dtDescription.Clear()
                            MIMessageBox.Show(Dictionary.GetResource("strDriveNotReady"), _
                                 Dictionary.GetResource("strErrorCaption"), _
                                 MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
                            Return False
                        End If
                    Catch ex As Exception
                        ' A failure while deleting or moving is reported through ErrorReport with
                        ' the copy error text, and the export counts as failed.
                        dsImportExport.Tables.Clear()
                        ErrorReport.ShowError(ex, "ImportExportOperations.ExportData", Dictionary.GetResource("strCopyToError"))
                        Return False
                    End Try
                Else
                    ' Answering No to the copy confirmation returns False even though the local
                    ' export file was written.
                    Return False
                End If
            End If
        Catch dbException As DatabaseConnectionException
            ' Each known database exception is logged with WriteError and shown as a warning with
            ' its own message. These specific Catch blocks must stay above the general Exception
            ' handler, since the first matching Catch wins.
            WriteError(dbException, "ExportTaxDocuments")
            MIMessageBox.Show(Dictionary.GetResource("strNoConnection"), _
                              Dictionary.GetResource("strWarning"), _
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            Return False
        Catch dbException As DatabaseNoSpaceException
            WriteError(dbException, "ExportTaxDocuments")
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"), _
                              Dictionary.GetResource("strWarning"), _
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            Return False
        Catch dbException As DatabaseCorruptedException
            WriteError(dbException, "ExportTaxDocuments")
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"), _
                              Dictionary.GetResource("strWarning"), _
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            Return False
        Catch ex As Exception
            ' Any other failure, including one while writing the XML, goes through ErrorReport
            ' with the generic export error text.
            ErrorReport.ShowError(ex, "ExportTaxDocuments", Dictionary.GetResource("strExportError"))
            Return False
        Finally
            Busy(False)
            ' dsImportExport is disposed after every run, whether it succeeded or failed. It is
            ' only usable again after the next ExecuteDataset call assigns a fresh dataset.
            If Not dsImportExport Is Nothing Then
                dsImportExport.Dispose()
            End If
        End Try

        ' Reached when the file was written and either no copy was requested or the move to the
        ' removable drive succeeded.
        Return True

    End Function


#End Region

End Class
End Namespace
