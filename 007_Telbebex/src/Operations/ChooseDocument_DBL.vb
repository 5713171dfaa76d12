' Builds and runs the SQL behind document-selection lists. For a requested document type it picks
' one of many query builders, runs the text through the Database object and returns the default
' view of the first result table. Both public methods first store the caller's date bounds in two
' fields. Every builder then appends a filter from GetDynamicFilter, GetTransformationFilter or
' GetDocumentsFilter, and those filters read the two fields and the configured object id, so the
' fields must be set before any builder runs. Builders differ in the oper types they select, in
' whether totals add the VAT column to the price (per config.VATPrice), and in whether rows are
' keyed on operations (Acct, o.Date) or on documents (InvoiceNumber, d.InvoiceDate).
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data

Namespace Operations
Public Class ChooseDocument_DBL
	''' <summary>
	''' Supplies VATPrice, Country and ColoredInvalidQtty to the builders, and the object id that
	''' every filter helper reads through GetObjectID.
	''' </summary>
	Private config As Setup.Configuration
	''' <summary>
	''' Runs every query. It is also passed to config.GetObjectID, and its DatabaseType picks the
	''' join syntax in the input-control query.
	''' </summary>
	Private dbReplication As Database

	' Add formatted date from and date to values
	Private formattedDateFrom As String
	''' <summary>
	''' These hold the date bounds exactly as the caller passed them, without reformatting, and
	''' Nothing leaves that side of the range open. The values stay on the instance between calls,
	''' and each public method overwrites both before it builds any SQL.
	''' </summary>
	Private formattedDateTo As String

	''' <summary>
	''' Neither argument is checked here. Both are used on every list request.
	''' </summary>
	Public Sub New(ByVal db As Database, ByVal cfg As Setup.Configuration)
		dbReplication = db
		config = cfg
	End Sub


	''' <summary>
	''' Maps a document type to one builder, runs the resulting text and returns the view of the
	''' first table. listFilterOperationAccts is read only for PrintAgainSale, EditSale and
	''' IssueRefund, where a non-empty list limits rows to those accts. Every other type ignores it.
	''' </summary>
	Public Function GetDocumentsList(ByVal docType As DocumentType, ByVal dateFrom As String,
	 ByVal dateTo As String, listFilterOperationAccts As List(Of Integer)) As DataView


		' Set the formatted date from and date to values
		formattedDateFrom = dateFrom
		' This must happen before the Select Case, because each builder reads these fields through
		' its filter helper while it is constructing the text.
		formattedDateTo = dateTo

		Dim sqlString As String

		' Several document types share one builder, often differing only in the TOperType passed.
		' Any type not listed falls to Case Else and throws.
		Select Case docType
			Case docType.Invoice '2
				sqlString = GetSalesToBeInvoicedSQL()
			Case docType.DeliveryInvoice '1
				sqlString = GetPurchaseInvoiceSQL()
            ' All three delivery types go through the default builder. Inside it, only
            ' EditDelivery (or either delivery type when the country is Albania) gets a DocTotal
            ' column.
            Case docType.EditDelivery, docType.PrintAgainDelivery, docType.RecalculatePriceIn '1
				sqlString = GetOperationDefaultSQL(TOperType.Delivery, docType)
            Case docType.PrintAgainSale, docType.EditSale '2
                sqlString = GetSalesSQL(listFilterOperationAccts)
            Case docType.EditTransfer '8
				sqlString = GetTransferSQL()
			Case docType.PrintAgainTransfer
				sqlString = GetPrintAgainTransferSQL()
            Case docType.EditOffer, docType.PrintAgainOffer '13
                sqlString = GetOperationDefaultSQL(TOperType.Offer, docType)
            Case docType.EditRequest, docType.PrintAgainRequest '12
                sqlString = GetOperationDefaultSQL(TOperType.Request, docType)
            Case docType.EditProform
                ' For Bulgaria, Macedonia and Kosovo, proformas are listed by invoice number from
                ' the documents table, using the Invoice document type. Every other country lists
                ' them per operation acct.
                If config.Country = TCountry.Bulgaria Or config.Country = TCountry.Macedonia Or config.Country = TCountry.Kosovo Then
                    sqlString = GetIssuedNotesSQL(TOperType.ProformaInvoice, TDocumentType.Invoice)
                Else
                    sqlString = GetOperationDefaultSQL(TOperType.ProformaInvoice, docType)
                End If
            ' This is the same country split as EditProform, so printing again and editing show
            ' the same list.
            Case docType.PrintAgainProform
                If config.Country = TCountry.Bulgaria Or config.Country = TCountry.Macedonia Or config.Country = TCountry.Kosovo Then
                    sqlString = GetIssuedNotesSQL(TOperType.ProformaInvoice, TDocumentType.Invoice)
                Else
                    sqlString = GetOperationDefaultSQL(TOperType.ProformaInvoice, docType)
                End If
            Case docType.EditOrder, docType.PrintAgainOrder '19
                sqlString = GetOperationDefaultSQL(TOperType.Order, docType)
            Case docType.EditGuarantee, docType.PrintAgainGuarantee '28
                sqlString = GetOperationDefaultSQL(TOperType.WarrantyCard, docType)
			' Client-side consignation accounting and return both pick from consignations that
			' still have an open quantity. Passing False selects the client oper types.
			Case docType.ConsigAccounting, docType.ConsigReturn '15, 16, 17
				sqlString = GetConsignationsSQL(False)
			' Passing True switches the open-consignation query to the supplier-side oper types.
			Case docType.ConsigAccountingBySupplier, docType.ConsigReturnBySupplier
				sqlString = GetConsignationsSQL(True)
			Case docType.EditConsigGive, docType.PrintAgainConsigGive '15
				sqlString = GetOperationDefaultSQL(TOperType.ConsignationGiving, docType)
			Case docType.EditConsigGiveBySupplier, docType.PrintAgainConsigGiveBySupplier
				sqlString = GetOperationDefaultSQL(TOperType.ReceiveConsignationGiving, docType)
			Case docType.EditConsigAcct, docType.PrintAgainConsigAcct '16
				sqlString = GetOperationDefaultSQL(TOperType.ConsignationAccounting, docType)
			Case docType.EditConsigAcctBySupplier, docType.PrintAgainConsigAcctBySupplier '42
				sqlString = GetOperationDefaultSQL(TOperType.ReceiveConsignationAccounting, docType)
			Case docType.EditConsigReturn, docType.PrintAgainConsigReturn '17
				sqlString = GetOperationDefaultSQL(TOperType.ConsignationReturn, docType)
			Case docType.EditConsigReturnBySupplier, docType.PrintAgainConsigReturnBySupplier '43
				sqlString = GetOperationDefaultSQL(TOperType.ReceiveConsignationReturn, docType)
			Case docType.EditRevision, docType.PrintAgainRevision '4
				sqlString = GetOperationDefaultSQL(TOperType.Revision, docType)
			Case docType.EditWaste, docType.PrintAgainWaste '3
				sqlString = GetOperationDefaultSQL(TOperType.Waste, docType)
			Case docType.EditWriteOut, docType.PrintAgainWriteOut '11
				sqlString = GetOperationDefaultSQL(TOperType.WriteOut, docType)
			Case docType.EditDebitNote '26
				sqlString = GetOperationDefaultSQL(TOperType.DebitNote, docType)
			Case docType.EditCreditNote '27
				sqlString = GetOperationDefaultSQL(TOperType.CreditNote, docType)
			Case docType.EditSupplierDebitNote, docType.PrintAgainSupplierDebitNote '37
				sqlString = GetOperationDefaultSQL(TOperType.ReceivedDebitNote, docType)
			Case docType.EditSupplierCreditNote, docType.PrintAgainSupplierCreditNote '38
				sqlString = GetOperationDefaultSQL(TOperType.ReceivedCreditNote, docType)
			' EditInvoice and InvoicePublishCancel both list issued invoices through the same
			' query.
			Case docType.EditInvoice
				sqlString = GetIssuedInvoicesSQL()
			Case docType.PrintAgainCreditNote
				sqlString = GetIssuedNotesSQL(TOperType.CreditNote, TDocumentType.CreditNote)
            Case docType.PrintAgainDebitNote
                sqlString = GetIssuedNotesSQL(TOperType.DebitNote, TDocumentType.DebitNote)
            Case docType.EditSimpleProduction, docType.PrintSimpleProduction
                sqlString = GetProductionSQL(TOperType.Production)
            Case docType.EditComplexProduction, docType.PrintComplexProduction
                sqlString = GetProductionSQL(TOperType.AssemblyComplexProduct)
            Case docType.InvoicePublishCancel
                sqlString = GetIssuedInvoicesSQL()
            ' Cancelling a received invoice and selecting a supplier invoice share one
            ' invoice-number list.
            Case docType.InvoiceReceiveCancel, docType.SelectSupplierInvoice
                sqlString = GetReceivedInvoicesSQL()
            Case docType.CreditNoteCancel
                sqlString = GetIssuedNotesSQL(TOperType.CreditNote, TDocumentType.CreditNote)
            Case docType.DebitNoteCancel
                sqlString = GetIssuedNotesSQL(TOperType.DebitNote, TDocumentType.DebitNote)
			' The union types list candidate operations for merging, with ObjectID and PartnerID
			' returned so that compatible rows can be matched.
			Case docType.UnionSales
				sqlString = GetSalesForMergeSQL()
			Case docType.UnionConsignations
				sqlString = GetConsignsForMergeSQL(False)
			Case docType.UnionConsignationsBySupplier
				sqlString = GetConsignsForMergeSQL(True)
            Case docType.PrintDebitNote '26
                sqlString = GetNotesSQL(TOperType.DebitNote)
            Case docType.PrintCreditNote '27
                sqlString = GetNotesSQL(TOperType.CreditNote)
			Case docType.EditRefund, docType.PrintAgainRefund
                sqlString = GetOperationDefaultSQL(TOperType.Refund, docType) '34

            ' Invoicing a received note lists operations by acct. Cancelling one, a few lines
            ' below, lists by invoice number from documents instead.
            Case docType.InvoicingReceiveDebitNote
                sqlString = GetReceivedNotesSQL(TOperType.ReceivedDebitNote)
            Case docType.InvoicingReceiveCreditNote
                sqlString = GetReceivedNotesSQL(TOperType.ReceivedCreditNote)
            Case docType.ReceiveDebitNoteCancel
                sqlString = GetReceivedTaxNotesSQL(TOperType.ReceivedDebitNote)
            Case docType.ReceiveCreditNoteCancel
                sqlString = GetReceivedTaxNotesSQL(TOperType.ReceivedCreditNote)
            Case docType.DeliveryForInputControl ' 1, 42, 40
                sqlString = GetDeliveryForInputControlSQL()
            Case docType.EditInputControl, docType.PrintAgainInputControl
                sqlString = GetOperationDefaultSQL(TOperType.InputControl, docType) '40
            Case docType.IssueRefund
                sqlString = GetIssueRefundSQL(listFilterOperationAccts)
			' Renewing a consignment reuses the client-side open-consignation list.
			Case docType.RenewConsignment
				sqlString = GetConsignationsSQL(False)
			Case Else
                ' Unlisted types fail here, before any SQL is built or executed.
                Throw New ApplicationException("Unknown document type")
        End Select

        Dim ds As DataSet
        ' Only the text is passed, because every value (oper types, accts, dates, object id) is
        ' already inlined in the SQL.
        ds = dbReplication.ExecuteDataset(sqlString)
        ' Only the first table of the dataset is used. The caller receives its DefaultView, so
        ' sorting and filtering apply to that view.
        Return (ds.Tables(0)).DefaultView
    End Function

    ''' <summary>
    ''' Lists documents of one oper type with a quantity-times-price total, where strPrice names the
    ''' operations column to multiply. For example, "PriceOut" yields SUM(operations.Qtty *
    ''' operations.PriceOut) per Acct. The date bounds are stored first because
    ''' GetTransformationFilter reads them.
    ''' </summary>
    Public Function GetTransformationDocumentsList(ByVal operType As TOperType, strPrice As String, ByVal dateFrom As String, ByVal dateTo As String) As DataView

        ' Set the formatted date from and date to values
        formattedDateFrom = dateFrom
        formattedDateTo = dateTo

        ' Tables are not aliased here, which is why GetTransformationFilter qualifies columns with
        ' "operations." instead of "o.". OperType is returned as the constant 0. IsDefault is the
        ' lowest transformations.ID whose source is this operation, or 0 when none exists.
        Dim sqlSelect As String = "SELECT " +
         "operations.Acct AS Acct, " +
        "0 AS OperType, " +
        " partners.Company AS Company, " +
        "objects.Name AS ObjectName, " +
        "operations.Date AS DocDate, " +
        " users.Name AS OperatorName, " +
        " ISNULL((SELECT MIN(t.ID) FROM transformations t WHERE t.FromOperType = operations.OperType AND t.FromAcct = operations.Acct), 0) AS IsDefault, " +
        " SUM(operations.Qtty * operations." + strPrice + ") AS Total " +
        " FROM partners, operations, objects, users" +
        " WHERE partners.ID = operations.PartnerID AND objects.ID = operations.ObjectID AND" +
        " operations.OperatorID = users.ID AND OperType= ?" + GetTransformationFilter() +
        " GROUP BY operations.Acct, partners.Company, operations.Date," +
        " operations.OperType, objects.Name, users.Name"

        Dim ds As DataSet
        ' The query holds a single ? placeholder at OperType, and the oper type is passed to
        ' ExecuteDataset alongside the "Transformation" argument.
        ds = dbReplication.ExecuteDataset(sqlSelect, "Transformation", CInt(operType))
        Return (ds.Tables(0)).DefaultView
    End Function

	''' <summary>
	''' Lists sale-side operations for invoicing, one row per acct and partner, with the line total
	''' summed into DocTotal. The oper types are the literals 2 and 16.
	''' </summary>
	Private Function GetSalesToBeInvoicedSQL() As String
		Dim sqlSelect As String
		Dim prices As String

		' When VATPrice is set, PriceOut is summed alone. Otherwise VatOut is added to each line,
		' so a line of Qtty 2, PriceOut 10, VatOut 2 contributes 24 instead of 20.
		If config.VATPrice Then
			prices = "SUM(o.Qtty * o.PriceOut)"
		Else
			prices = "SUM(o.Qtty * (o.PriceOut + o.VatOut))"
		End If

		' IsDefault is the lowest documents.ID for the same oper type and acct, or 0 when no
		' document row exists yet.
		sqlSelect = "SELECT o.Acct AS Document, " +
		 "o.Opertype, " +
		 "p.Company AS Company, " +
		 "p.Company2 AS DisplayCompany, " +
		 "o.partnerID AS PartID, " +
		 "o.ObjectID, " +
		 "o.Date AS DocDate, " +
		 "o.OperType AS OperType, " +
		 "u.Name AS OperatorName, " +
		 "ISNULL((SELECT MIN(d.ID) FROM documents d WHERE d.OperType = o.OperType AND d.Acct = o.Acct), 0) AS IsDefault, " +
		 "obj.Name AS ObjectName, " +
		"{2} AS DocTotal " +
		"FROM operations o, partners p, objects obj, users u" +
		" WHERE (o.OperType = {0} OR o.OperType = {1})" +
		" AND o.PartnerID = p.ID AND o.ObjectID = obj.ID AND o.OperatorID = u.ID" +
		GetDynamicFilter() +
		" GROUP BY o.Acct, o.Opertype, p.Company, p.Company2, o.partnerID, o.ObjectID, o.Date, o.OperType, obj.Name, u.Name" +
		" ORDER BY o.Date DESC"

		' String.Format runs over the whole text, dynamic filter included: {0}=2, {1}=16 and {2}
		' receives the price expression.
		Return String.Format(sqlSelect, 2, 16, prices)
	End Function

	''' <summary>
	''' Lists deliveries and supplier consignation accountings for input control, with their invoice
	''' number and date taken from documents when one exists.
	''' </summary>
	Private Function GetDeliveryForInputControlSQL() As String
		Dim sqlSelect As String
		Dim prices As String

		' This is the same price choice as the sales builders, but it uses PriceIn and VatIn.
		If config.VATPrice Then
			prices = "SUM(o.Qtty * o.PriceIn)"
		Else
			prices = "SUM(o.Qtty * (o.PriceIn + o.VatIn))"
		End If

		' Access requires each additional JOIN to be wrapped in parentheses, so the Access text
		' nests the three LEFT JOINs. Both variants still require a matching partner and object
		' through their WHERE clause.
		If dbReplication.DatabaseType = Data.Database.DatabaseTypes.MSAccess Then
			' IsDefault is 1 when some InputControl operation names this acct as its SrcDocID, and
			' 0 otherwise.
			sqlSelect = "SELECT o.Acct AS Document, " +
			 "o.Opertype, " +
			 "p.Company AS Partner, " +
			 "o.partnerID AS PartID, " +
			 "o.Date AS DocumentDate, " +
			 "o.OperType, " +
			 "ISNULL((SELECT MIN(1) FROM operations op WHERE op.OperType = {3} AND op.SrcDocID = o.Acct), 0) AS IsDefault, " +
			 "d.InvoiceNumber AS InvoiceNumber, " +
			 "d.InvoiceDate AS InvoiceDate, " +
			 "obj.Name AS ObjectName, " + prices + " AS DocTotal " +
			 "FROM ((operations o LEFT JOIN documents d " +
			 "ON o.OperType = d.OperType AND o.Acct = d.Acct) " +
			 "LEFT JOIN objects obj ON o.ObjectID = obj.ID) " +
			 "LEFT JOIN partners p " +
			 "ON o.PartnerID = p.ID " +
			 "WHERE o.OperType IN ({0}, {1}) AND o.PartnerID = p.ID AND o.ObjectID = obj.ID" +
			 GetDynamicFilter() +
			 " GROUP BY o.Acct, o.Opertype, d.InvoiceNumber, " +
			 "d.InvoiceDate, p.Company, o.partnerID, o.Date, " +
			 "o.OperType, obj.Name " +
			 "ORDER BY o.Date DESC"

		Else
			' Outside Access, only documents is left-joined, so an operation without a documents
			' row is still listed, with null invoice fields. Objects and partners are joined by
			' comma.
			sqlSelect = "SELECT o.Acct AS Document, " +
			 "o.Opertype, " +
			 "p.Company AS Partner, " +
			 "o.partnerID AS PartID, " +
			 "o.Date AS DocumentDate, " +
			 "o.OperType, " +
			 "ISNULL((SELECT MIN(1) FROM operations op WHERE op.OperType = {3} AND op.SrcDocID = o.Acct), 0) AS IsDefault, " +
			 "d.InvoiceNumber AS InvoiceNumber, " +
			 "d.InvoiceDate AS InvoiceDate, " +
			 "obj.Name AS ObjectName, " + prices + " AS DocTotal " +
			 "FROM operations o LEFT JOIN documents d " +
			 "ON o.OperType = d.OperType AND o.Acct = d.Acct, " +
			 "objects obj, partners p " +
			 "WHERE o.OperType IN ({0}, {1}) AND o.PartnerID = p.ID AND o.ObjectID = obj.ID" +
			 GetDynamicFilter() +
			 " GROUP BY o.Acct, o.Opertype, d.InvoiceNumber, " +
			 "d.InvoiceDate, p.Company, o.partnerID, o.Date, " +
			 "o.OperType, obj.Name " +
			 "ORDER BY o.Date DESC"

		End If

		' {0} and {1} are the two source oper types and {3} is the InputControl type. The text
		' contains no {2}, because prices was concatenated directly.
		Return String.Format(sqlSelect, CInt(TOperType.Delivery), CInt(TOperType.ReceiveConsignationAccounting), prices, CInt(TOperType.InputControl))

	End Function

	''' <summary>
	''' Lists deliveries and supplier consignation accountings by acct for purchase invoicing, with
	''' an operator name and an IsDefault of 1 or 0.
	''' </summary>
	Private Function GetPurchaseInvoiceSQL() As String
		Dim sqlSelect As String
		Dim prices As String

		If config.VATPrice Then
			prices = "SUM(o.Qtty * o.PriceIn)"
		Else
			prices = "SUM(o.Qtty * (o.PriceIn + o.VatIn))"
		End If

		sqlSelect = "SELECT o.Acct AS Document, " +
		 "o.Opertype, " +
		 "p.Company AS Company, " +
		 "o.partnerID AS PartID, " +
		 "o.Date AS DocDate, " +
		 "o.OperType, " +
		 "u.Name AS OperatorName, " +
		 "ISNULL((SELECT MIN(1) FROM documents d WHERE d.OperType = o.OperType AND d.Acct = o.Acct), 0) AS IsDefault, " +
		 "obj.Name AS ObjectName, " + prices + " AS DocTotal " +
		 "FROM operations o, objects obj, partners p, users u " +
		 "WHERE (o.OperType = {1} OR o.OperType = {2})" +
		 " AND o.PartnerID = p.ID AND o.ObjectID = obj.ID AND o.OperatorID = u.ID" +
		GetDynamicFilter() +
		 " GROUP BY o.Acct, o.Opertype, p.Company, o.partnerID, o.Date, o.OperType, obj.Name, u.Name ORDER BY o.Date DESC"

        ' The text uses {1} and {2} for the oper types. Argument {0} is unused, because prices is
        ' already part of the string.
        Return String.Format(sqlSelect, prices, CInt(TOperType.Delivery), CInt(TOperType.ReceiveConsignationAccounting))
    End Function

    ''' <summary>
    ''' This is the single-oper-type counterpart of GetPurchaseInvoiceSQL, used for received debit
    ''' and credit notes.
    ''' </summary>
    Private Function GetReceivedNotesSQL(ByVal operType As TOperType) As String
        Dim sqlSelect As String
        Dim prices As String

        If config.VATPrice Then
            prices = "SUM(o.Qtty * o.PriceIn)"
        Else
            prices = "SUM(o.Qtty * (o.PriceIn + o.VatIn))"
        End If

        sqlSelect = "SELECT o.Acct AS Document, " +
         "o.Opertype, " +
         "p.Company AS Company, " +
         "o.partnerID AS PartID, " +
         "o.Date AS DocDate, " +
         "o.OperType, " +
         "u.Name AS OperatorName, " +
         "ISNULL((SELECT MIN(1) FROM documents d WHERE d.OperType = o.OperType AND d.Acct = o.Acct), 0) AS IsDefault, " +
         "obj.Name AS ObjectName, " + prices + " AS DocTotal " +
         "FROM operations o, objects obj, partners p, users u " +
         "WHERE o.OperType = {0}" +
         " AND o.PartnerID = p.ID AND o.ObjectID = obj.ID AND o.OperatorID = u.ID" +
        GetDynamicFilter() +
         " GROUP BY o.Acct, o.Opertype, p.Company, o.partnerID, o.Date, o.OperType, obj.Name, u.Name ORDER BY o.Date DESC"

        ' Only {0} appears in the text. The prices argument is left over, because the price
        ' expression is already concatenated.
        Return String.Format(sqlSelect, CInt(operType), prices)
    End Function

    ''' <summary>
    ''' Generic per-acct list for one oper type. Totals, where present, always use PriceIn, whatever
    ''' the oper type. The column set depends on the document type and the country.
    ''' </summary>
    Private Function GetOperationDefaultSQL(ByVal operType As TOperType, ByVal docType As DocumentType) As String
        Dim sqlSelect As String
        Dim prices As String

        If config.VATPrice Then
            prices = "SUM(o.Qtty * o.PriceIn)"
        Else
            prices = "SUM(o.Qtty * (o.PriceIn + o.VatIn))"
        End If

        ' For either delivery document type in Albania, every join is a LEFT JOIN, so operations
        ' without a partner, object or user are still listed. Missing invoice numbers come back as
        ' empty strings instead of null.
        If (docType = DocumentType.EditDelivery Or docType = DocumentType.PrintAgainDelivery) AndAlso config.Country = TCountry.Albania Then
            ' Add external number to the grid for Albanian country
            sqlSelect = "SELECT o.Acct AS Document, " +
                        "o.Opertype, " +
                        "p.Company AS Company, " +
                        "obj.Name AS ObjectName, " +
                        "o.Date AS DocDate, " +
                        prices + " AS DocTotal, " +
                        "u.Name AS OperatorName, " +
                        "ISNULL((SELECT MIN(1) FROM documents d WHERE d.OperType = o.OperType AND d.Acct = o.Acct), 0) AS IsDefault, " +
                        "ISNULL(d.InvoiceNumber,'') AS InvoiceNumber, " +
                        "ISNULL(d.ExternalInvoiceNumber,'') AS ExternalInvoiceNumber " +
                        "FROM (((operations o LEFT JOIN documents d ON d.Acct = o.Acct AND d.OperType = o.OperType) LEFT JOIN partners p ON p.ID = o.PartnerID) LEFT JOIN objects obj ON obj.ID = o.ObjectID) LEFT JOIN users u ON o.OperatorID = u.ID " +
                        "WHERE o.OperType = {0}" +
                        GetDynamicFilter() +
                        " GROUP BY o.Acct, o.Opertype, d.InvoiceNumber, d.ExternalInvoiceNumber, p.Company, obj.Name, o.Date, o.OperType, u.Name ORDER BY o.Date DESC"
        Else

            ' EditDelivery in any other country keeps DocTotal. The joins are inner, so rows need
            ' a partner, an object and a user.
            If docType = DocumentType.EditDelivery Then
                sqlSelect = "SELECT o.Acct AS Document, " +
                            "o.Opertype, " +
                            "p.Company AS Company, " +
                            "obj.Name AS ObjectName, " +
                            "o.Date AS DocDate, " +
                            prices + " AS DocTotal, " +
                            "u.Name AS OperatorName, " +
                            "ISNULL((SELECT MIN(1) FROM documents d WHERE d.OperType = o.OperType AND d.Acct = o.Acct), 0) AS IsDefault " +
                            "FROM operations o, partners p, objects obj, users u " +
                            "WHERE o.OperType = {0}" +
                            " AND o.PartnerID = p.ID AND o.ObjectID = obj.ID AND o.OperatorID = u.ID" +
                            GetDynamicFilter() +
                            " GROUP BY o.Acct, o.Opertype, p.Company, obj.Name, o.Date, o.OperType, u.Name ORDER BY o.Date DESC"
            Else
                ' Every other document type gets the same shape without DocTotal.
                sqlSelect = "SELECT o.Acct AS Document, " +
                            "o.Opertype, " +
                            "p.Company AS Company, " +
                            "obj.Name AS ObjectName, " +
                            "o.Date AS DocDate, " +
                            "u.Name AS OperatorName, " +
                            "ISNULL((SELECT MIN(1) FROM documents d WHERE d.OperType = o.OperType AND d.Acct = o.Acct), 0) AS IsDefault " +
                            "FROM operations o, partners p, objects obj, users u " +
                            "WHERE o.OperType = {0}" +
                            " AND o.PartnerID = p.ID AND o.ObjectID = obj.ID AND o.OperatorID = u.ID" +
                            GetDynamicFilter() +
                            " GROUP BY o.Acct, o.Opertype, p.Company, obj.Name, o.Date, o.OperType, u.Name ORDER BY o.Date DESC"
            End If

        End If

        ' Only {0} is substituted, and it is the oper type passed in.
        Return String.Format(sqlSelect, CInt(operType))

    End Function

    ''' <summary>
    ''' Lists notes by acct without totals. It returns DisplayCompany, PartID and ObjectID for the
    ''' caller.
    ''' </summary>
    Private Function GetNotesSQL(ByVal operType As TOperType) As String
        Dim sqlSelect As String

        sqlSelect = "SELECT o.Acct AS Document, " +
                    "o.Opertype, " +
                    "p.Company AS Company, " +
                    "p.Company2 AS DisplayCompany, " +
                    "o.partnerID AS PartID, " +
                    "o.ObjectID, " +
                    "o.Date AS DocDate, " +
                    "o.OperType, " +
                    "u.Name AS OperatorName, " +
                    "ISNULL((SELECT MIN(1) FROM documents d WHERE d.OperType = o.OperType AND d.Acct = o.Acct), 0) AS IsDefault, " +
                    "obj.Name AS ObjectName " +
                    "FROM operations o, partners p, objects obj, users u " +
                    "WHERE o.OperType = {0}" +
                    " AND o.PartnerID = p.ID AND o.ObjectID = obj.ID AND o.OperatorID = u.ID" +
                    GetDynamicFilter() +
                    " GROUP BY o.Acct, o.Opertype, p.Company, p.Company2, o.partnerID, o.ObjectID, o.Date, o.OperType, obj.Name, u.Name ORDER BY o.Date DESC"

        Return String.Format(sqlSelect, CInt(operType))
    End Function

    ''' <summary>
    ''' Lists sale operations (oper type literal 2), optionally restricted to the given accts, with
    ''' a summed DocTotal.
    ''' </summary>
    Private Function GetSalesSQL(listFilterOperationAccts As List(Of Integer)) As String
        Dim sqlSelect As String
        Dim filterOperations As String = String.Empty
        Dim filterValue As String = String.Empty

        ' A null or empty list adds no restriction. For the list 5, 9 the loop builds " AND o.Acct
        ' IN (5, 9, " and the next step trims it to " AND o.Acct IN (5, 9)".
        If Not (listFilterOperationAccts Is Nothing) AndAlso listFilterOperationAccts.Count > 0 Then
            filterOperations = " AND o.Acct IN ("
            For Each opAcct As Integer In listFilterOperationAccts
                filterOperations = filterOperations + opAcct.ToString() + ", "
            Next
            ' This drops the trailing ", " left by the last loop pass. It is reached only when at
            ' least one acct was appended.
            filterOperations = filterOperations.Substring(0, (filterOperations.Length - 2)) + ")"
        End If

        If config.VATPrice Then
            filterValue = "SUM(o.Qtty * o.PriceOut)"
        Else
            filterValue = "SUM(o.Qtty * (o.PriceOut + o.VatOut))"
        End If

        ' With ColoredInvalidQtty set, an IsDefault column is added: the lowest matching
        ' documents.ID, or 0 when none exists.
        If config.ColoredInvalidQtty Then
            sqlSelect = String.Format("SELECT o.Acct AS Document, o.Opertype, p.Company AS Company, obj.Name AS ObjectName, " +
                   "o.Date AS DocDate, {1} AS DocTotal, u.Name AS OperatorName, " +
                   "ISNULL((SELECT MIN(d.ID) FROM documents d WHERE d.OperType = o.OperType AND d.Acct = o.Acct), 0) AS IsDefault " +
                   "FROM operations o, partners p, objects obj, users u " +
                   "WHERE o.OperType = {0}" + filterOperations +
                   " AND o.PartnerID = p.ID AND o.ObjectID = obj.ID AND o.OperatorID = u.ID" +
                   GetDynamicFilter() +
                   " GROUP BY o.Acct, o.Opertype, p.Company, o.Date, obj.Name, u.Name, o.OperType ORDER BY o.Date DESC", 2, filterValue)
        Else
            sqlSelect = String.Format("SELECT o.Acct AS Document, o.Opertype, p.Company AS Company, obj.Name AS ObjectName, " +
                "o.Date AS DocDate, {1} AS DocTotal, u.Name AS OperatorName " +
                "FROM operations o, partners p, objects obj, users u " +
                "WHERE o.OperType = {0}" + filterOperations +
                " AND o.PartnerID = p.ID AND o.ObjectID = obj.ID AND o.OperatorID = u.ID" +
                GetDynamicFilter() +
                " GROUP BY o.Acct, o.Opertype, p.Company, obj.Name, u.Name, o.Date ORDER BY o.Date DESC", 2, filterValue)
        End If


        ' The text is already formatted in both branches, so it is returned as is.
        Return sqlSelect
    End Function

    ''' <summary>
    ''' Lists outgoing transfers by acct. OperType is reported as 0 and Company as a single space,
    ''' because the partner table is not joined.
    ''' </summary>
    Private Function GetTransferSQL() As String
        Dim sqlSelect As String

        sqlSelect = "SELECT o.Acct AS Document, 0 AS Opertype, obj.Name AS ObjectName, ' ' AS Company, o.Date AS DocDate, u.Name AS OperatorName " +
                "FROM operations o, objects obj, users u " +
                "WHERE o.OperType = {0}" +
                " AND o.ObjectID = obj.ID AND o.PartnerID <> 0 AND o.OperatorID = u.ID" +
                GetDynamicFilter() +
                " GROUP BY o.Acct, obj.Name, o.Date, u.Name ORDER BY o.Date DESC"

        ' TransferOut is the only oper type in this list.
        Return String.Format(sqlSelect, CInt(TOperType.TransferOut))
    End Function

    ''' <summary>
    ''' This is like GetTransferSQL, but it also includes Transfer operations when an object id is
    ''' configured.
    ''' </summary>
    Private Function GetPrintAgainTransferSQL() As String
        Dim sqlSelect As String
        Dim intObjectId As Integer
        Dim objectsSQL As String

        objectsSQL = "o.OperType = " & CInt(TOperType.TransferOut)

        ' A positive object id adds the Transfer oper type with OR. GetDynamicFilter, called
        ' below, also restricts the rows to that object.
        intObjectId = config.GetObjectID(dbReplication, True)
        If intObjectId > 0 Then
            objectsSQL &= " OR o.OperType = " & CInt(TOperType.Transfer)
        End If

        ' objectsSQL is wrapped in parentheses so that its OR does not escape the surrounding AND
        ' conditions.
        sqlSelect = "SELECT o.Acct AS Document, 0 AS Opertype, obj.Name AS ObjectName, ' ' AS Company, o.Date AS DocDate, u.Name AS OperatorName " +
                "FROM operations o, objects obj, users u " +
                "WHERE o.ObjectID = obj.ID AND o.PartnerID <> 0" +
                " AND o.OperatorID = u.ID" +
                " AND (" + objectsSQL + ")" +
                GetDynamicFilter() +
                " GROUP BY o.Acct, obj.Name, o.Date, u.Name ORDER BY o.Date DESC"

        ' No String.Format is used here, because the oper types are already concatenated as
        ' numbers.
        Return sqlSelect
    End Function

    ''' <summary>
    ''' Lists consignations whose given quantity is not yet fully accounted or returned, one row per
    ''' source document. The flag picks the supplier-side or the client-side triple of oper types.
    ''' </summary>
    Private Function GetConsignationsSQL(isConsignBySupplier As Boolean) As String
        Dim sqlSelect As String
        Dim consignOperType1, consignOperType2, consignOperType3 As TOperType
        Dim intObjectId As Integer
        Dim objectsSQL As String

        If isConsignBySupplier Then
            consignOperType1 = TOperType.ReceiveConsignationGiving
            consignOperType2 = TOperType.ReceiveConsignationAccounting
            consignOperType3 = TOperType.ReceiveConsignationReturn
        Else
            consignOperType1 = TOperType.ConsignationGiving
            consignOperType2 = TOperType.ConsignationAccounting
            consignOperType3 = TOperType.ConsignationReturn
        End If

        ' The object id is read again here because the object condition has to be present exactly
        ' once in objectsSQL.
        intObjectId = config.GetObjectID(dbReplication, True)
        objectsSQL = String.Empty

        ' This replaces the empty string assigned just above, and it also carries the date bounds.
        objectsSQL = GetDynamicFilter()

        ' GetDynamicFilter already appends the same " AND o.ObjectID = N" text when the id is
        ' positive, so the Contains check keeps the condition from being added twice.
        If intObjectId > 0 AndAlso Not objectsSQL.Contains(" AND o.ObjectID = " & intObjectId) Then
            objectsSQL &= " AND o.ObjectID = " & intObjectId
        End If

        ' The unfinished subquery keeps each SrcDocID whose signed quantity is non-zero. OperType
        ' minus (giving type - 1) is 1 for the giving type, which counts +1, and 2 or 3 for the
        ' two types above it, which count -1. For example, given 10, accounted 6 and returned 4
        ' nets 0 and is dropped, while returning 3 nets 1 and is kept. The 0.0000001 margin
        ' absorbs rounding in Qtty. ORDER BY 3 sorts on Company, descending.
        sqlSelect = "SELECT o.SrcDocID AS Document, " +
            "0 AS OperType, " +
            "p.Company AS Company, " +
            "CAST(MIN(o.Date) AS datetime) AS DocDate, " +
            "obj.Name AS ObjectName, " +
            "MIN(u.Name) AS OperatorName " +
            "FROM operations o, objects obj, partners p, users u, " +
                " (SELECT DISTINCT SrcDocID FROM operations o2" +
                " WHERE o2.Opertype IN ({0}, {1}, {2}) GROUP BY o2.SrcDocID" +
                " HAVING ABS(SUM(CASE o2.OperType -" & CInt(If(isConsignBySupplier, TOperType.ReceiveConsignationGiving, TOperType.ConsignationGiving) - 1) &
                    " WHEN 1 THEN 1 WHEN 2 THEN - 1 WHEN 3 THEN - 1 " +
                    "END * Qtty)) > 0.0000001 " +
                ") unfinished " +
            " WHERE o.OperType IN ({0}, {1}, {2})" +
            " AND o.PartnerID = p.ID AND o.ObjectID = obj.ID" +
            " AND o.OperatorID = u.ID" +
            objectsSQL +
            " AND o.SrcDocID = unfinished.SrcDocID " +
            " GROUP BY o.SrcDocID, p.Company, obj.Name" +
            " ORDER BY 3 DESC"

        ' {0}, {1} and {2} are the giving, accounting and return types of the chosen side. The
        ' formatting covers the objectsSQL filter as well.
        Return String.Format(sqlSelect, CInt(consignOperType1), CInt(consignOperType2), CInt(consignOperType3))
    End Function

    ''' <summary>
    ''' Lists sale operations with their object and partner ids for merging. IsDefault is 1 when a
    ''' documents row exists for the acct, and 0 otherwise.
    ''' </summary>
    Private Function GetSalesForMergeSQL() As String
        Dim sqlSelect As String

        sqlSelect = String.Format("SELECT " + _
                                  "o.Acct AS Document, " + _
                                  "o.OperType AS OperType, " + _
                                  "p.Company, " + _
                                  "obj.Name AS ObjectName, " + _
                                  "o.Date AS DocDate, " + _
                                  "o.ObjectID, " + _
                                  "o.PartnerID, " + _
                                  "u.Name AS OperatorName, " + _
                                  "ISNULL((SELECT MIN(1) FROM documents d WHERE d.OperType = o.OperType AND d.Acct = o.Acct), 0) AS IsDefault " + _
                                  "FROM operations o, partners p, objects obj, users u " + _
                                  "WHERE o.OperType = {0}" + _
                                   " AND o.PartnerID = p.ID AND o.ObjectID = obj.ID" + _
                                   " AND o.OperatorID = u.ID" + _
                                       GetDynamicFilter() + _
                                       " GROUP BY o.Acct, o.OperType, " + _
                                       "p.Company, o.Date, obj.Name, o.ObjectID, o.PartnerID, o.OperType, u.Name ORDER BY o.Date DESC", CInt(TOperType.Sale))

        Return sqlSelect
    End Function

    ''' <summary>
    ''' Lists consignation-giving operations (literal 41 or 15, chosen by the flag) for merging. No
    ''' String.Format is applied, because every value is concatenated directly.
    ''' </summary>
    Private Function GetConsignsForMergeSQL(isConsignBySupplier As Boolean) As String
        Dim sqlSelect As String

        ' IsDefault is 1 when a documents row of type 42 or 16 belongs to an operation whose
        ' SrcDocID is this acct. ConsigQtty nets every operation sharing the SrcDocID with the
        ' same +1/-1 CASE used in GetConsignationsSQL. Other oper types give NULL, which SUM
        ' ignores.
        sqlSelect = "SELECT o.SrcDocID AS Document, o.OperType, " & _
                    "Company, o.Date AS DocDate, " & _
                    "objects.Name AS ObjectName, " & _
                    "o.ObjectID, " & _
                    "o.PartnerID AS PartnerID, " & _
                    "u.Name AS OperatorName, " & _
                    "ISNULL((SELECT TOP 1 1 FROM documents d1 LEFT JOIN operations o1 on d1.OperType = o1.OperType AND d1.Acct = o1.Acct WHERE d1.OperType = " & If(isConsignBySupplier, 42, 16) & " AND o1.SrcDocID = o.Acct), 0) AS IsDefault, " &
                     " (SELECT SUM(CASE opertype - " & CInt(If(isConsignBySupplier, TOperType.ReceiveConsignationGiving, TOperType.ConsignationGiving) - 1) & " WHEN 1 THEN 1 WHEN 2 THEN - 1 WHEN 3 THEN - 1 END * Qtty) FROM operations o1 WHERE o1.SrcDocID = o.SrcDocID) AS ConsigQtty " & _
                    "FROM operations o, partners, objects, users u " & _
                    "WHERE o.PartnerID = partners.ID AND o.ObjectID = objects.ID" &
                    " AND o.OperatorID = u.ID" &
                    " AND o.OperType = " & If(isConsignBySupplier, 41, 15) &
                    GetDynamicFilter() &
                    " GROUP BY o.SrcDocID, o.Acct, o.OperType, Company, o.Date, objects.Name, o.ObjectID, o.PartnerID, o.OperType, u.Name" &
                    " ORDER BY o.Date DESC"

        Return sqlSelect
    End Function

    ''' <summary>
    ''' Lists issued invoices by invoice number, one row per number, filtered on invoice date. The
    ''' UNION ALL covers two document types: Invoice and Invoice + 110.
    ''' </summary>
    Private Function GetIssuedInvoicesSQL() As String
        Dim sqlSelect As String

        ' The rule d.Acct = MIN(Acct) keeps only the documents row with the lowest acct for each
        ' invoice number, so an invoice spread over several operations appears once. The first
        ' part accepts Sale or ConsignationAccounting operations and looks among Invoice,
        ' CreditNote and DebitNote rows. The second part takes Sale only. HAVING drops rows whose
        ' partner company is missing or empty, which the LEFT JOINs would otherwise keep.
        sqlSelect = String.Format("SELECT Document, Company, PartID, ObjectID, DocDate, DocumentType, ObjectName, OperatorName, OperType FROM (
             SELECT CAST(d.InvoiceNumber AS bigint) AS Document, p.Company AS Company, o.partnerID AS PartID, o.ObjectID,
             d.InvoiceDate As DocDate, d.DocumentType, obj.Name As ObjectName, u.Name As OperatorName, d.OperType As OperType
             FROM (((documents d LEFT JOIN operations o On d.Acct = o.Acct And d.OperType = o.OperType)
             LEFT JOIN partners p On p.ID = o.PartnerID)
             LEFT JOIN objects obj On obj.ID = o.ObjectID)
             LEFT JOIN users u On o.OperatorID = u.ID
             WHERE (o.OperType = {0} Or o.OperType = {1})
            {2}
             And d.DocumentType = {3} And d.Acct = (Select MIN(Acct) FROM documents WHERE (OperType = {4} Or OperType = {5})
             And DocumentType In ({6}, {7}, {8}) And InvoiceNumber = d.InvoiceNumber)
             GROUP BY d.InvoiceNumber, d.InvoiceDate, d.DocumentType, p.Company, obj.Name, d.OperType, o.partnerID, o.ObjectID, u.Name
             HAVING ISNULL(p.Company,'') <> ''
             UNION ALL
             SELECT CAST(d.InvoiceNumber AS bigint) AS Document, p.Company AS Company, o.partnerID AS PartID, o.ObjectID,
             d.InvoiceDate As DocDate, d.DocumentType, obj.Name As ObjectName, u.Name As OperatorName, d.OperType As OperType
             FROM (((documents d LEFT JOIN operations o On d.Acct = o.Acct And d.OperType = o.OperType)
             LEFT JOIN partners p On p.ID = o.PartnerID)
             LEFT JOIN objects obj On obj.ID = o.ObjectID)
             LEFT JOIN users u On o.OperatorID = u.ID
             WHERE (o.OperType = {9})
             {10}
             And d.DocumentType = {11} And d.Acct = (Select MIN(Acct) FROM documents WHERE (OperType = {12})
             And DocumentType In ({13}) And InvoiceNumber = d.InvoiceNumber)
             GROUP BY d.InvoiceNumber, d.InvoiceDate, d.DocumentType, p.Company, obj.Name, d.OperType, o.partnerID, o.ObjectID, u.Name
             HAVING ISNULL(p.Company,'') <> ''
			 ) fin
                ORDER BY DocDate DESC
                ", CInt(TOperType.Sale), CInt(TOperType.ConsignationAccounting), GetDocumentsFilter(), CInt(TDocumentType.Invoice),
                   CInt(TOperType.Sale), CInt(TOperType.ConsignationAccounting), CInt(TDocumentType.Invoice),
                   CInt(TDocumentType.CreditNote), CInt(TDocumentType.DebitNote),
                   CInt(TOperType.Sale), GetDocumentsFilter(), CInt(TDocumentType.Invoice) + 110,
                   CInt(TOperType.Sale), CInt(TDocumentType.Invoice) + 110)

        Return sqlSelect
    End Function

    ''' <summary>
    ''' Lists received invoices by invoice number for deliveries and supplier consignation
    ''' accountings. Acct is the lowest operation acct that shares the number, partner, object, type
    ''' and operator.
    ''' </summary>
    Private Function GetReceivedInvoicesSQL() As String
        Dim sqlSelect As String

        sqlSelect = String.Format("SELECT CAST(d.InvoiceNumber AS bigint) AS Document, p.Company AS Company, o.partnerID AS PartID, d.InvoiceDate AS DocDate," +
        " obj.Name AS ObjectName, u.Name AS OperatorName, o.OperType AS OperType, MIN(o.Acct) AS Acct FROM documents d, operations o, partners p, objects obj, users u" +
        " WHERE d.OperType = o.OperType AND d.Acct = o.Acct AND p.ID = o.PartnerID AND o.ObjectID = obj.ID" +
        " AND o.OperatorID = u.ID AND (o.OperType = {0} OR o.OperType = {1})" +
        GetDocumentsFilter() +
        " GROUP BY d.InvoiceNumber, d.InvoiceDate, p.Company, obj.Name, o.OperType, o.partnerID, u.Name" +
        " HAVING ISNULL(p.Company,'') <> ''" +
        " ORDER BY d.InvoiceDate DESC",
        CInt(TOperType.Delivery), CInt(TOperType.ReceiveConsignationAccounting))

        Return sqlSelect
    End Function

    ''' <summary>
    ''' This is the issued-note version of GetIssuedInvoicesSQL for one oper type: the first part
    ''' takes docType and the second takes docType + 110. It is also used for proformas with
    ''' TDocumentType.Invoice.
    ''' </summary>
    Private Function GetIssuedNotesSQL(ByVal operType As TOperType, ByVal docType As TDocumentType) As String
        Dim sqlSelect As String

        ' Within each part, a number appears once, through the documents row with the lowest acct
        ' for the oper type. The outer select then orders both parts together by date.
        sqlSelect = String.Format("SELECT Document, Company, PartID, DocDate, DocumentType, ObjectName, OperatorName, OperType FROM (
            SELECT CAST(d.InvoiceNumber AS bigint) AS Document, p.Company AS Company, o.partnerID AS PartID,
            d.InvoiceDate AS DocDate, d.DocumentType, obj.Name AS ObjectName, u.Name AS OperatorName, d.OperType AS OperType
            FROM (((documents d LEFT JOIN operations o ON d.Acct = o.Acct AND d.OperType = o.OperType)
            LEFT JOIN partners p ON p.ID = o.PartnerID)
            LEFT JOIN objects obj ON obj.ID = o.ObjectID)
            LEFT JOIN users u ON o.OperatorID = u.ID
            WHERE d.OperType = {0}
            {1}
            AND d.DocumentType = {2} AND d.Acct = (SELECT MIN(Acct) FROM documents WHERE OperType = {3}
            AND InvoiceNumber = d.InvoiceNumber)
            GROUP BY d.InvoiceNumber, d.InvoiceDate, p.Company, d.DocumentType, obj.Name, d.OperType, o.partnerID, u.Name
            HAVING ISNULL(p.Company,'') <> ''
            UNION ALL
            SELECT CAST(d.InvoiceNumber AS bigint) AS Document, p.Company AS Company, o.partnerID AS PartID,
            d.InvoiceDate AS DocDate, d.DocumentType, obj.Name AS ObjectName, u.Name AS OperatorName, d.OperType AS OperType
            FROM (((documents d LEFT JOIN operations o ON d.Acct = o.Acct AND d.OperType = o.OperType)
            LEFT JOIN partners p ON p.ID = o.PartnerID)
            LEFT JOIN objects obj ON obj.ID = o.ObjectID)
            LEFT JOIN users u ON o.OperatorID = u.ID
            WHERE d.OperType = {4}
            {5}
            AND d.DocumentType = {6} AND d.Acct = (SELECT MIN(Acct) FROM documents WHERE OperType = {7}
            AND InvoiceNumber = d.InvoiceNumber)
            GROUP BY d.InvoiceNumber, d.InvoiceDate, p.Company, d.DocumentType, obj.Name, d.OperType, o.partnerID, u.Name
            HAVING ISNULL(p.Company,'') <> ''
            ) fin
                ORDER BY DocDate DESC
                ", CInt(operType), GetDocumentsFilter(), CInt(docType), CInt(operType), CInt(operType), GetDocumentsFilter(), CInt(docType) + 110, CInt(operType))

        Return sqlSelect
    End Function

    ''' <summary>
    ''' This is the single-oper-type counterpart of GetReceivedInvoicesSQL, used when cancelling
    ''' received debit and credit notes.
    ''' </summary>
    Private Function GetReceivedTaxNotesSQL(ByVal operType As TOperType) As String
        Dim sqlSelect As String = String.Format("SELECT CAST(d.InvoiceNumber AS bigint) AS Document, p.Company AS Company, " +
        "o.partnerID AS PartID, d.InvoiceDate AS DocDate, obj.Name AS ObjectName, " +
        "u.Name AS OperatorName, o.OperType AS OperType, MIN(o.Acct) AS Acct FROM " +
        "documents d, operations o, partners p, objects obj, users u WHERE d.OperType = o.OperType " +
        "AND d.Acct = o.Acct AND p.ID = o.PartnerID AND o.ObjectID = obj.ID " +
        "AND o.OperatorID = u.ID AND o.OperType = {0}" +
        GetDocumentsFilter() +
        " GROUP BY d.InvoiceNumber, d.InvoiceDate, p.Company, obj.Name, o.OperType, " +
        "o.partnerID, u.Name HAVING ISNULL(p.Company,'') <> '' " +
        "ORDER BY d.InvoiceDate DESC", CInt(operType))

        Return sqlSelect
    End Function

    ''' <summary>
    ''' Lists production operations by acct. They need a non-zero PartnerID, but the partner is not
    ''' joined, so Company is a single space.
    ''' </summary>
    Private Function GetProductionSQL(ByVal operType As TOperType) As String
        Dim sqlSelect As String

        sqlSelect = String.Format("SELECT o.Acct AS Document, o.OperType, obj.Name AS ObjectName, ' ' AS Company, o.Date AS DocDate, u.Name AS OperatorName " +
                "FROM operations o, objects obj, users u WHERE o.ObjectID = obj.ID AND o.OperatorID = u.ID AND o.OperType = {0}" +
                " AND o.PartnerID <> 0" +
                GetDynamicFilter() +
                " GROUP BY o.Acct, o.OperType, obj.Name, o.Date, u.Name ORDER BY o.Date DESC", CInt(operType))

        Return sqlSelect
    End Function

    ''' <summary>
    ''' This builds the same optional acct IN list as GetSalesSQL, then lists operations of the
    ''' literal oper types 2 and 16 for refunds.
    ''' </summary>
    Private Function GetIssueRefundSQL(listFilterOperationAccts As List(Of Integer)) As String
        Dim sqlSelect As String
        Dim filterOperations As String = String.Empty

        If Not (listFilterOperationAccts Is Nothing) AndAlso listFilterOperationAccts.Count > 0 Then
            filterOperations = " AND o.Acct IN ("
            For Each opAcct As Integer In listFilterOperationAccts
                filterOperations = filterOperations + opAcct.ToString() + ", "
            Next
            filterOperations = filterOperations.Substring(0, (filterOperations.Length - 2)) + ")"
        End If

        ' IsDefault is added only when ColoredInvalidQtty is set. It is the lowest matching
        ' documents.ID, or 0 when none exists.
        If config.ColoredInvalidQtty Then
            sqlSelect = String.Format("SELECT o.Acct AS Document, o.OperType, p.Company AS Company, obj.Name AS ObjectName, " +
                "o.Date AS DocDate, u.Name AS OperatorName, ISNULL((SELECT MIN(d.ID) FROM documents d WHERE d.OperType = o.OperType AND d.Acct = o.Acct), 0) AS IsDefault " +
                "FROM operations o, partners p, objects obj, users u " +
                "WHERE o.OperType IN ({0}, {1})" + filterOperations + " AND o.PartnerID = p.ID" +
                " AND o.ObjectID = obj.ID AND o.OperatorID = u.ID" +
                GetDynamicFilter() +
                " GROUP BY o.Acct, o.OperType, p.Company, o.Date, obj.Name, u.Name ORDER BY o.Date DESC", 2, 16)
        Else

            sqlSelect = String.Format("SELECT o.Acct AS Document, o.OperType, p.Company AS Company, obj.Name AS ObjectName, " +
                "o.Date AS DocDate, u.Name AS OperatorName FROM operations o, partners p, objects obj, users u " +
                "WHERE o.OperType IN({0},{1})" + filterOperations + " AND o.PartnerID = p.ID AND o.ObjectID = obj.ID " +
                "AND o.OperatorID = u.ID" +
                GetDynamicFilter() +
                " GROUP BY o.Acct, o.OperType, p.Company, obj.Name, u.Name, o.Date " +
                "ORDER BY o.Date DESC", 2, 16)
        End If

        Return sqlSelect
    End Function

    ''' <summary>
    ''' Builds the shared " AND ..." suffix for queries aliased o, keyed on o.Date. It always starts
    ''' with " AND", or it is empty, so it can follow any WHERE condition.
    ''' </summary>
    Private Function GetDynamicFilter() As String

        Dim filterValue As String = String.Empty
        Dim intObjectId As Integer


        ' A positive configured object id limits rows to that object, and zero or a negative id
        ' leaves objects unrestricted.
        intObjectId = config.GetObjectID(dbReplication, True)
        If intObjectId > 0 Then
            filterValue = " AND o.ObjectID = " & intObjectId
        End If

        ' Modify Document filter with text fields

        If formattedDateFrom Is Nothing And formattedDateTo Is Nothing Then
            ' With neither bound set, only the object condition, if any, is returned.
            filterValue &= String.Empty

        ElseIf formattedDateFrom IsNot Nothing AndAlso formattedDateTo Is Nothing Then
            ' Single quotes are doubled so that a bound stays inside its SQL string literal. Each
            ' bound is inclusive and compared as text in whatever format the caller supplied.
            filterValue &= " AND o.Date >= '" & formattedDateFrom.Replace("'", "''") & "'"

        ElseIf formattedDateFrom Is Nothing AndAlso formattedDateTo IsNot Nothing Then
            filterValue &= " AND o.Date <= '" & formattedDateTo.Replace("'", "''") & "'"

        ElseIf formattedDateFrom IsNot Nothing AndAlso formattedDateTo IsNot Nothing Then
            ' With object id 3, a from-bound F and a to-bound T, the result is " AND o.ObjectID =
            ' 3 AND o.Date >= 'F' AND o.Date <= 'T'".
            filterValue &= " AND o.Date >= '" & formattedDateFrom.Replace("'", "''") & "' AND o.Date <= '" & formattedDateTo.Replace("'", "''") & "'"

        End If

        Return filterValue

    End Function

    ''' <summary>
    ''' This is the same logic as GetDynamicFilter, but columns are qualified with the unaliased
    ''' "operations" table name that GetTransformationDocumentsList uses.
    ''' </summary>
    Private Function GetTransformationFilter() As String

        Dim filterValue As String = String.Empty
        Dim intObjectId As Integer


        ' The object id is read the same way as in the other filters, so every list in this class
        ' follows one object setting.
        intObjectId = config.GetObjectID(dbReplication, True)
        If intObjectId > 0 Then
            filterValue = " AND operations.ObjectID = " & intObjectId
        End If

        ' Modify Document filter with text fields

        If formattedDateFrom Is Nothing And formattedDateTo Is Nothing Then
            filterValue &= String.Empty

        ElseIf formattedDateFrom IsNot Nothing AndAlso formattedDateTo Is Nothing Then
            filterValue &= " AND operations.Date >= '" & formattedDateFrom.Replace("'", "''") & "'"

        ElseIf formattedDateFrom Is Nothing AndAlso formattedDateTo IsNot Nothing Then
            filterValue &= " AND operations.Date <= '" & formattedDateTo.Replace("'", "''") & "'"

        ElseIf formattedDateFrom IsNot Nothing AndAlso formattedDateTo IsNot Nothing Then
            filterValue &= " AND operations.Date >= '" & formattedDateFrom.Replace("'", "''") & "' AND operations.Date <= '" & formattedDateTo.Replace("'", "''") & "'"

        End If

        Return filterValue

    End Function

    ''' <summary>
    ''' The object condition is on o, but the date bounds apply to d.InvoiceDate. This suits queries
    ''' keyed on invoice numbers from documents.
    ''' </summary>
    Private Function GetDocumentsFilter() As String

        Dim filterValue As String = String.Empty
        Dim intObjectId As Integer

        intObjectId = config.GetObjectID(dbReplication, True)
        ' The queries using this filter alias operations as o, so the object condition matches
        ' GetDynamicFilter.
        If intObjectId > 0 Then
            filterValue = " AND o.ObjectID = " & intObjectId
        End If

        ' Modify Document filter with text fields

        If formattedDateFrom Is Nothing And formattedDateTo Is Nothing Then
            filterValue &= String.Empty

        ElseIf formattedDateFrom IsNot Nothing AndAlso formattedDateTo Is Nothing Then
            ' Invoice dates replace operation dates here, so a document is selected by when it was
            ' invoiced rather than when its operation occurred.
            filterValue &= " AND d.InvoiceDate >= '" & formattedDateFrom.Replace("'", "''") & "'"

        ElseIf formattedDateFrom Is Nothing AndAlso formattedDateTo IsNot Nothing Then
            filterValue &= " AND d.InvoiceDate <= '" & formattedDateTo.Replace("'", "''") & "'"

        ElseIf formattedDateFrom IsNot Nothing AndAlso formattedDateTo IsNot Nothing Then
            filterValue &= " AND d.InvoiceDate >= '" & formattedDateFrom.Replace("'", "''") & "' AND d.InvoiceDate <= '" & formattedDateTo.Replace("'", "''") & "'"

        End If

        Return filterValue

    End Function
End Class
End Namespace
