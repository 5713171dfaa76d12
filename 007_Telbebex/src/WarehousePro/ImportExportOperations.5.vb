' Builds and inspects the XML transfer files that move warehouse operations between installations.
' CheckForLogFile reads an existing operations file and invoices file, either from the application
' data folder or from a removable drive, and summarises their Description rows in tbDescription.
' ExportData runs a joined operations query filtered by the form's number ranges, optionally
' recasts every operation as a delivery, adds payments, payment types and the description table,
' and writes the result with its schema. Both methods share the form fields dsImportExport,
' LogValid and the two file-exists flags.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports System.Collections.Generic
Imports Telbebex.Controls

Namespace WarehousePro
Partial Public Class ImportExportOperations
	Inherits MIForm

	''' <summary>
	''' Shows what the transfer files on disk contain. A file that fails to parse stops the method
	''' at once, so the invoices file is never looked at when the operations file is malformed.
	''' </summary>
	Private Sub CheckForLogFile()
		Dim strLogExportDescription As String
		' Starts in the application data folder. When copying from removable media is checked,
		' each drive found overwrites the path, so the last drive returned by GetRemovableDrives
		' is the one read.
		Dim ExportDataPath As String = GetApplicationDataPath()
		Dim objDrive As String
		' ExportDataPath may be changed if we are importing from usb
		If chbCopyFromRemovable.Checked Then
			For Each objDrive In GetRemovableDrives()
				ExportDataPath = objDrive & IO.Path.DirectorySeparatorChar
			Next
		End If

		' The exists flags and LogValid are only ever set here, never cleared, so their values
		' depend on what was set before this call.
		If IO.File.Exists(IO.Path.Combine(ExportDataPath, operationsFile)) Then
			operationsLogExists = True
			dsImportExport = New DataSet("Telbebex")
			Try
				' XmlReadMode.Auto lets the schema written by ExportData
				' (XmlWriteMode.WriteSchema) rebuild the column types, so the date columns read
				' below come back typed.
				dsImportExport.ReadXml(IO.Path.Combine(ExportDataPath, operationsFile), XmlReadMode.Auto)
			Catch ex As Xml.XmlException
				tbDescription.Text = Resources.Dictionary.GetResource("strInvalidLogFile")
				LogValid = False
				Return
			End Try
			Dim dtDescriptionOperations As DataTable = dsImportExport.Tables("Description")
			If Not IsNothing(dtDescriptionOperations) AndAlso dtDescriptionOperations.Rows.Count > 0 Then
				' Date, time and user name come from the first Description row only. Every row
				' then contributes its OperationRange line, so a file with three range rows lists
				' three lines under the "contains" text.
				strLogExportDescription = Resources.Dictionary.GetResource("strCreated") _
					& CDate(dtDescriptionOperations.Rows(0)("ExportDate")).ToString("d", SystemDTFI()) _
					& Resources.Dictionary.GetResource("strAt") _
					& CDate(dtDescriptionOperations.Rows(0)("ExportTime")).ToShortTimeString() & " " & Resources.Dictionary.GetResource("strFrom") & " " & dtDescriptionOperations.Rows(0)("UserName").ToString() & vbNewLine
				strLogExportDescription &= Resources.Dictionary.GetResource("strContains") & vbNewLine
				For Each row As DataRow In dtDescriptionOperations.Rows
					strLogExportDescription &= row("OperationRange").ToString() & vbNewLine
				Next row
			Else
				' A file that parses but has no Description table, or an empty one, is reported as
				' invalid without aborting, and its header block is still written below.
				strLogExportDescription = Resources.Dictionary.GetResource("strInvalidLogFile")
				LogValid = False
			End If
			' Assigns rather than appends, so this header replaces any earlier text and starts the
			' box with the operations summary.
			tbDescription.Text = "transfer.log" & vbNewLine
			tbDescription.Text &= "------------------------------------------------------------" & vbNewLine
			tbDescription.Text &= strLogExportDescription & vbNewLine
		End If

		' The invoices file goes through the same steps but in its own dataset, dsInvoices. Its
		' summary is appended after the operations block.
		If IO.File.Exists(IO.Path.Combine(ExportDataPath, invoicesFile)) Then
			invoicesLogExists = True
			dsInvoices = New DataSet("Invoices")
			Try
				dsInvoices.ReadXml(IO.Path.Combine(ExportDataPath, invoicesFile), XmlReadMode.Auto)
			Catch ex As Xml.XmlException
				tbDescription.Text = Resources.Dictionary.GetResource("strInvalidLogFile")
				LogValid = False
				Return
			End Try
			Dim dtDescriptionInvoices As DataTable = dsInvoices.Tables("Description")
			If Not IsNothing(dtDescriptionInvoices) AndAlso dtDescriptionInvoices.Rows.Count > 0 Then
				strLogExportDescription = Resources.Dictionary.GetResource("strCreated") _
					& CDate(dtDescriptionInvoices.Rows(0)("ExportDate")).ToString("d", SystemDTFI()) _
					& Resources.Dictionary.GetResource("strAt") _
						& CDate(dtDescriptionInvoices.Rows(0)("ExportTime")).ToShortTimeString() & " " & Resources.Dictionary.GetResource("strFrom") & " " & dtDescriptionInvoices.Rows(0)("UserName").ToString() & vbNewLine
				strLogExportDescription &= Resources.Dictionary.GetResource("strContains") & vbNewLine
				For Each row As DataRow In dtDescriptionInvoices.Rows
					strLogExportDescription &= row("OperationRange").ToString() & vbNewLine
				Next row
			Else
				strLogExportDescription = Resources.Dictionary.GetResource("strInvalidLogFile")
				LogValid = False
			End If
			' Appends, so when only this file exists the block follows whatever tbDescription
			' already held.
			tbDescription.Text &= "transferInvoices.log" & vbNewLine
			tbDescription.Text &= "------------------------------------------------------------" & vbNewLine
			tbDescription.Text &= strLogExportDescription
			If dtDescriptionInvoices IsNot Nothing Then
				dtDescriptionInvoices.Dispose()
			End If
		End If

		' A single message covers the case where neither file was found. It overwrites anything
		' written above, which can only be text left over from before.
		If Not operationsLogExists AndAlso Not invoicesLogExists Then
			tbDescription.Text = Resources.Dictionary.GetResource("strLogFileNotFound")
		End If
	End Sub

	''' <summary>
	''' Returns True only when the operations file was written and, if requested, moved to a
	''' removable drive. Every failure shows its own message and returns False. Busy is switched off
	''' and dsImportExport is disposed in Finally on every path, so the dataset cannot be reused
	''' after this call.
	''' </summary>
	Private Function ExportData() As Boolean
		Dim sqlString As String
		Dim ConditionString As String
		Busy(True)
		' Inner-join conditions linking each operation to its good, object, partner, currency,
		' operator user and lot. An operation missing any of these rows is left out of the export.
		Dim stringGoodsObjectsPartnersCurrenciesUsers As String _
			= "WHERE operations.GoodID = goods.ID AND operations.ObjectID = objects.ID " & _
			" AND operations.PartnerID = partners.ID AND operations.CurrencyID = currencies.ID " & _
			" AND operations.OperatorID = users.ID AND operations.LotID = lots.ID "

		' Each range pair adds a fragment only when filled in. The last four characters of the
		' joined text are then cut off, which relies on every non-empty fragment ending in a
		' four-character connector. The result is wrapped in parentheses so the ranges combine as
		' alternatives under the join conditions.
		ConditionString = GenerateWHEREClause(tbSaleFrom, tbSaleTo, True)
		ConditionString &= GenerateWHEREClause(tbDeliveryFrom, tbDeliveryTo, True)
		ConditionString &= GenerateWHEREClause(tbTransferFrom, tbTransferTo, True)
		ConditionString &= GenerateWHEREClause(tbWasteFrom, tbWasteTo, True)
		ConditionString &= GenerateWHEREClause(tbWriteOutFrom, tbWriteOutTo, True)
		ConditionString &= GenerateWHEREClause(tbOfferFrom, tbOfferTo, True)
		ConditionString &= GenerateWHEREClause(tbRequestFrom, tbRequestTo, True)
		ConditionString &= GenerateWHEREClause(tbProformFrom, tbProformTo, True)
		ConditionString &= GenerateWHEREClause(tbRefundFrom, tbRefundTo, True)
		If Trim(ConditionString) <> String.Empty Then
			ConditionString = ConditionString.Substring(0, ConditionString.Length - 4)
			stringGoodsObjectsPartnersCurrenciesUsers &= "AND (" & ConditionString & ")"
		End If

		' Column aliases follow the pattern table_column, so each source table's fields can be
		' told apart in the single flat OperationsRelated table.
		Dim chTransferInvoices As Boolean = chbTransferInvoices.Checked
		sqlString = "SELECT "
		sqlString &= "" _
			& "operations.ID AS operations_ID, " _
			& "operations.OperType AS operations_OperType, " _
			& "operations.Acct AS operations_Acct, " _
			& "operations.GoodID AS operations_GoodID, " _
			& "operations.PartnerID AS operations_PartnerID, " _
			& "operations.ObjectID AS operations_ObjectID, " _
			& "operations.OperatorID AS operations_OperatorID, " _
			& "operations.Qtty AS operations_Qtty, " _
			& "operations.Sign AS operations_Sign, " _
			& "operations.PriceIn AS operations_PriceIn, " _
			& "operations.PriceOut AS operations_PriceOut, " _
			& "operations.VATIn AS operations_VATIn, " _
			& "operations.VATOut AS operations_VATOut, " _
			& "operations.Discount AS operations_Discount, " _
			& "operations.CurrencyID AS operations_CurrencyID, " _
			& "operations.Date AS operations_Date, " _
			& "operations.Lot AS operations_Lot, " _
			& "operations.LotID AS operations_LotID, " _
			& "operations.Note AS operations_Note, " _
			& "operations.SrcDocID AS operations_SrcDocID, " _
			& "operations.UserID AS operations_UserID, " _
			& "operations.UserRealTime AS operations_UserRealTime, " _
			& ""
		sqlString &= "" _
			& "lots.ID AS lots_ID, " _
			& "lots.SerialNo AS lots_SerialNo, " _
			& "lots.Location AS lots_Location, " _
			& "lots.ProductionDate AS lots_ProductionDate, " _
			& "lots.EndDate AS lots_EndDate, " _
			& ""
		sqlString &= "" _
			& "goods.ID AS goods_ID, " _
			& "goods.Code AS goods_Code, " _
			& "goods.BarCode1 AS goods_BarCode1, " _
			& "goods.BarCode2 AS goods_BarCode2, " _
			& "goods.BarCode3 AS goods_BarCode3, " _
			& "goods.Catalog1 AS goods_Catalog1, " _
			& "goods.Catalog2 AS goods_Catalog2, " _
			& "goods.Catalog3 AS goods_Catalog3, " _
			& "goods.Name AS goods_Name, " _
			& "goods.Name2 AS goods_Name2, " _
			& "goods.Measure1 AS goods_Measure1, " _
			& "goods.Measure2 AS goods_Measure2, " _
			& "goods.Ratio AS goods_Ratio, " _
			& "goods.PriceIn AS goods_PriceIn, " _
			& "goods.PriceOut1 AS goods_PriceOut1, " _
			& "goods.PriceOut2 AS goods_PriceOut2, " _
			& "goods.PriceOut3 AS goods_PriceOut3, " _
			& "goods.PriceOut4 AS goods_PriceOut4, " _
			& "goods.PriceOut5 AS goods_PriceOut5, " _
			& "goods.PriceOut6 AS goods_PriceOut6, " _
			& "goods.PriceOut7 AS goods_PriceOut7, " _
			& "goods.PriceOut8 AS goods_PriceOut8, " _
			& "goods.PriceOut9 AS goods_PriceOut9, " _
			& "goods.PriceOut10 AS goods_PriceOut10, " _
			& "goods.MinQtty AS goods_MinQtty, " _
			& "goods.NormalQtty AS goods_NormalQtty, " _
			& " goods.Description AS goods_Description, " _
			& "goods.Type AS goods_Type, " _
			& "goods.IsRecipe AS goods_IsRecipe, " _
			& "goods.TaxGroup AS goods_TaxGroup, " _
			& "goods.IsVeryUsed AS goods_IsVeryUsed, " _
			& "goods.GroupID AS goods_GroupID, " _
			& "goods.Deleted AS goods_Deleted, " _
			& ""
		sqlString &= "" _
			& "objects.ID AS objects_ID, " _
			& "objects.Code AS objects_Code, " _
			& "objects.Name AS objects_Name, " _
			& "objects.Name2 AS objects_Name2, " _
			& "objects.IsVeryUsed AS objects_IsVeryUsed, " _
			& "objects.GroupID AS objects_GroupID, " _
			& "objects.PriceGroup AS objects_PriceGroup, " _
			& "objects.Deleted AS objects_Deleted, " _
			& ""
		sqlString &= "" _
			& "partners.ID AS partners_ID, " _
			& "partners.Code AS partners_Code, " _
			& "partners.Company AS partners_Company, " _
			& "partners.Company2 AS partners_Company2, " _
			& "partners.MOL AS partners_MOL, " _
			& "partners.MOL2 AS partners_MOL2, " _
			& "partners.City AS partners_City, " _
			& "partners.City2 AS partners_City2, " _
			& "partners.Address AS partners_Address, " _
			& "partners.Address2 AS partners_Address2, " _
			& "partners.Phone AS partners_Phone, " _
			& "partners.Phone2 AS partners_Phone2, " _
			& "partners.Fax AS partners_Fax, " _
			& "partners.eMail AS partners_eMail, " _
			& "partners.TaxNo AS partners_TaxNo, " _
			& "partners.Bulstat AS partners_Bulstat, " _
			& "partners.BankName AS Partners_BankName, " _
			& "partners.BankCode AS partners_BankCode, " _
			& "partners.BankAcct AS partners_BankAcct, " _
			& "partners.BankVATName AS partners_BankVATName, " _
			& "partners.BankVATCode AS partners_BankVATCode, " _
			& "partners.BankVATAcct AS partners_BankVATAcct, " _
			& "partners.PriceGroup AS partners_PriceGroup, " _
			& "partners.Discount AS partners_Discount, " _
			& "partners.Type AS partners_Type, " _
			& "partners.IsVeryUsed AS partners_IsVeryUsed, " _
			& "partners.UserID AS partners_UserID, " _
			& "partners.GroupID AS partners_GroupID, " _
			& "partners.UserRealTime AS partners_UserRealTime, " _
			& "partners.Deleted AS partners_Deleted, " _
			& ""
		' The password column is emitted as an empty literal, so users_Password is present in the
		' schema but carries no stored value.
		sqlString &= "" _
			& "users.ID AS users_ID, " _
			& "users.Code AS users_Code, " _
			& "users.Name AS users_Name, " _
			& "users.Name2 AS users_Name2, " _
			& "users.IsVeryUsed AS users_IsVeryUsed, " _
			& "users.GroupID AS users_GroupID, " _
			& "'' AS users_Password, " _
			& "users.UserLevel AS users_UserLevel, " _
			& "users.Deleted AS users_Deleted, " _
			& ""
		sqlString &= "" _
			& "currencies.ID AS currencies_ID, " _
			& "currencies.Currency AS currencies_Currency, " _
			& "currencies.Description AS currencies_Description, " _
			& "currencies.ExchangeRate AS currencies_ExchangeRate, " _
			& "currencies.Deleted AS currencies_Deleted " _
			& ""
		' When invoices are transferred, each document field comes from a separate correlated
		' subquery matched on OperType and Acct. These columns are added to every operation row
		' rather than exported as a separate table.
		If chTransferInvoices Then
			sqlString += "" _
				& ",(SELECT d.InvoiceNumber FROM documents d WHERE d.OperType = operations.OperType AND d.Acct = operations.Acct) AS documents_InvoiceNumber" _
				& ", (SELECT d.InvoiceDate FROM documents d WHERE d.OperType = operations.OperType AND d.Acct = operations.Acct) AS documents_InvoiceDate" _
				& ", (SELECT d.DocumentType FROM documents d WHERE d.OperType = operations.OperType AND d.Acct = operations.Acct) AS documents_DocumentType" _
				& ", (SELECT d.PaymentType FROM documents d WHERE d.OperType = operations.OperType AND d.Acct = operations.Acct) AS documents_PaymentType" _
				& ", (SELECT d.Recipient FROM documents d WHERE d.OperType = operations.OperType AND d.Acct = operations.Acct) AS documents_Recipient" _
				& ", (SELECT d.EGN FROM documents d WHERE d.OperType = operations.OperType AND d.Acct = operations.Acct) AS documents_EGN" _
				& ", (SELECT d.Provider FROM documents d WHERE d.OperType = operations.OperType AND d.Acct = operations.Acct) AS documents_Provider" _
				& ", (SELECT d.TaxDate FROM documents d WHERE d.OperType = operations.OperType AND d.Acct = operations.Acct) AS documents_TaxDate" _
				& ", (SELECT d.Reason FROM documents d WHERE d.OperType = operations.OperType AND d.Acct = operations.Acct) AS documents_Reason" _
				& ", (SELECT d.Description FROM documents d WHERE d.OperType = operations.OperType AND d.Acct = operations.Acct) AS documents_Description" _
				& ", (SELECT d.Place FROM documents d WHERE d.OperType = operations.OperType AND d.Acct = operations.Acct) AS documents_Place "
		End If

		' Ordering by OperType, Acct and ID keeps each document's rows together. It also fixes the
		' order in which the delivery conversion below hands out new account numbers.
		sqlString += "FROM operations, goods, objects, partners, users, currencies, lots " & stringGoodsObjectsPartnersCurrenciesUsers & _
			" ORDER BY operations.OperType, operations.Acct, operations.ID"

		Try
			dsImportExport = dbApplication.ExecuteDataset(sqlString, "OperationsRelated")
			dsImportExport.DataSetName = "Telbebex"
			If chbOperationsAsDeliveries.Checked Then 'Преобразува всички операции във внос (внасяне на стоката, чрез лесно!)
				' New account numbers start from the highest Acct among rows of type 1 or 42, or
				' from 1 when there are none (DBNull).
				Dim index As Object = dsImportExport.Tables("OperationsRelated").Compute("MAX(operations_Acct)", "operations_OperType = " & CStr(1) & " OR operations_OperType = " & CStr(42))
				Dim accountNumber As Integer
				If IsDBNull(index) Then
					accountNumber = 1
				Else
					accountNumber = CType(index, Integer)
				End If
				' Each distinct OperType|Acct pair bumps accountNumber once, including pairs
				' already of type 1, so numbers can be skipped. Example: with a maximum of 7 and
				' rows (1,3),(1,3),(2,5),(2,5),(4,9), pair 1|3 takes 8 and stays unchanged. Both
				' 2|5 rows become type 1, Acct 9, Sign 1, and 4|9 becomes type 1, Acct 10.
				Dim Ht As New Hashtable
				Ht.Clear()
				For Each relatedRow As DataRow In dsImportExport.Tables("OperationsRelated").Rows
					Dim keyDocs As String = relatedRow("operations_OperType").ToString & "|" & relatedRow("operations_Acct").ToString
					If Not Ht.Contains(keyDocs) Then
						Ht.Add(keyDocs, keyDocs)
						accountNumber += 1
					End If
					If CType(relatedRow("operations_OperType"), Integer) = 1 Then
						Continue For
					Else
						relatedRow("operations_OperType") = 1
						relatedRow("operations_Acct") = accountNumber
						relatedRow("operations_Sign") = 1
					End If
				Next relatedRow
				' Records in the description that operations were converted, so the note travels
				' with the exported file.
				AddRowToDescription(Resources.Dictionary.GetResource("strOperationsAsDeliveries"))
			End If

			GenerateCashBookTable()

			' Export is abandoned only when both operations and cash book are empty. This expects
			' GenerateCashBookTable to have left a cashbook table in dsImportExport.
			If dsImportExport.Tables("OperationsRelated").Rows.Count = 0 _
				AndAlso dsImportExport.Tables("cashbook").Rows.Count = 0 Then
				MIMessageBox.Show(Resources.Dictionary.GetResource("strNoRows"), Resources.Dictionary.GetResource("strExportError"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
				Return False
			End If

			' Payments are filtered only by the sale and delivery ranges, passing False as the
			' third argument instead of True. The WHERE text is rebuilt from scratch, reusing the
			' same variables.
			stringGoodsObjectsPartnersCurrenciesUsers = "WHERE operations.OperType = payments.OperType AND operations.Acct = payments.Acct"
			ConditionString = GenerateWHEREClause(tbSaleFrom, tbSaleTo, False)
			ConditionString &= GenerateWHEREClause(tbDeliveryFrom, tbDeliveryTo, False)
			If Trim(ConditionString) <> String.Empty Then
				ConditionString = ConditionString.Substring(0, ConditionString.Length - 4)
				stringGoodsObjectsPartnersCurrenciesUsers &= " AND (" & ConditionString & ")"
			End If

			sqlString = "SELECT "
			sqlString &= "payments.ID AS payments_ID, " _
				& "payments.Acct AS payments_Acct, " _
				& "payments.OperType AS payments_OperType, " _
				& "payments.PartnerID AS payments_PartnerID, " _
				& "payments.Qtty AS payments_Qtty, " _
				& "payments.Mode AS payments_Mode, " _
				& "payments.Date AS payments_Date, " _
				& "payments.UserID AS payments_UserID, " _
				& "payments.UserRealTime AS payments_UserRealTime, " _
				& "payments.Type AS payments_Type, " _
				& "payments.ObjectID AS payments_ObjectID, " _
				& "payments.TransactionNumber AS payments_TransactionNumber, " _
				& "payments.EndDate AS payments_EndDate " _
				& "FROM payments, " _
					& "(SELECT OperType, Acct, [Date] FROM operations GROUP BY OperType, Acct, [Date]) operations " _
				& stringGoodsObjectsPartnersCurrenciesUsers
			dsTemp = dbApplication.ExecuteDataset(sqlString, "Payments")
			' Merging payments, payment types and the description table into dsImportExport puts
			' every table into the one XML file that CheckForLogFile later reads.
			dsImportExport.Merge(dsTemp)
			dsImportExport.Merge(GetPaymentTypesDataSet())
			dsImportExport.Merge(dtDescription)
			' The file is always written to the application data folder first. Declining the
			' removable-drive prompt returns False even though this file already exists.
			dsImportExport.WriteXml(IO.Path.Combine(GetApplicationDataPath(), operationsFile), XmlWriteMode.WriteSchema)
			If chbCopyToRemovable.Checked Then
				If MIMessageBox.Show(Resources.Dictionary.GetResource("strCopyToConfirmation"), Resources.Dictionary.GetResource("strImportCaption"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then
					DoEvents()
					Dim removableDisks As ArrayList = GetRemovableDrives()
					' After sorting and reversing, the drive whose path sorts last is the one
					' chosen.
					removableDisks.Sort()
					removableDisks.Reverse()
					Try
						If removableDisks.Count > 0 AndAlso IO.Directory.Exists(removableDisks(0).ToString()) Then
							Dim fileToCopy As String = IO.Path.Combine(removableDisks(0).ToString(), operationsFile)
							If IO.File.Exists(fileToCopy) Then
								' Any old file on the drive is deleted first so the move does not
								' fail on an existing target. Moving rather than copying leaves no
								' local file behind.
								IO.File.Delete(fileToCopy)
							End If
							IO.File.Move(IO.Path.Combine(GetApplicationDataPath(), operationsFile), fileToCopy)
						Else
							' If no drive is ready, the tables and the description are cleared
							' before reporting, so a later export starts from an empty
							' description.
							dsImportExport.Tables.Clear()
							dtDescription.Clear()
							MIMessageBox.Show(Resources.Dictionary.GetResource("strDriveNotReady"), Resources.Dictionary.GetResource("strErrorCaption"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
							Return False
						End If
					Catch ex As Exception
						dsImportExport.Tables.Clear()
						ErrorReport.ShowError(ex, "ImportExportOperations.ExportData", Resources.Dictionary.GetResource("strCopyToError"))
						Return False
					End Try
				Else
					Return False
				End If
			End If
		Catch ex As DatabaseConnectionException
			WriteError(ex, "ImportExportOperations.btnOK_Click")
			MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
			Return False
		Catch ex As DatabaseNoSpaceException
			WriteError(ex, "ImportExportOperations.btnOK_Click")
			MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
			Return False
		Catch ex As DatabaseCorruptedException
			WriteError(ex, "ImportExportOperations.btnOK_Click")
			MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
			Return False
		Catch ex As Exception
			ErrorReport.ShowError(ex, "ImportExportOperations.btnOK_Click", Resources.Dictionary.GetResource("strExportError"))
			Return False
		Finally
			' Runs on every Return inside the Try as well as on normal exit, so the busy state is
			' always released.
			Busy(False)
			If dsImportExport IsNot Nothing Then
				dsImportExport.Dispose()
			End If
		End Try

		Return True
	End Function

End Class
End Namespace
