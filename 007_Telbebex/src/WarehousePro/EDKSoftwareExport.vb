Imports Telbebex.Common

Namespace WarehousePro
''' <summary>
''' Collects sales invoices and debit and credit notes into one in-memory table, then writes it as a
''' semicolon-separated text file in code page 1251. Rows build up across every Fill call made on
''' the same instance, and ExportData writes them in the order they were added.
''' </summary>
Public Class EDKSoftwareExport
    Implements IAccountingExport

#Region "Fields"

    Private dbConnection As Telbebex.Data.Database
    ''' <summary>
    ''' This flag only selects the amount formula for sales invoices. Debit and credit notes always
    ''' sum Qtty * PriceOut.
    ''' </summary>
    Private VATIncluded As Boolean
    Private tableExportData As DataTable

    Private Const fieldSplitter As String = ";"


#End Region

#Region "Consts"

#End Region

#Region "Properties"
    Private fileName As String

    ''' <summary>
    ''' ExportData reads this to build the path at the moment of export, so a change made after the
    ''' Fill calls still takes effect.
    ''' </summary>
    Public Property ExportFileName() As String Implements IAccountingExport.ExportFileName
        Get
            Return fileName
        End Get
        Set(ByVal value As String)
            fileName = value
        End Set
    End Property


#End Region

#Region "Events"

#End Region

#Region "Constructors"

    Public Sub New(ByVal dbApp As Telbebex.Data.Database, ByVal isVAT As Boolean)

        dbConnection = dbApp
        VATIncluded = isVAT
        ' This is the default name. Set ExportFileName before ExportData to write elsewhere,
        ' keeping in mind that the path is always combined with the application data folder.
        ExportFileName = "EDK.txt"

        ' Fill the table, on which the code will work
        InitExportTable()

    End Sub

#End Region

#Region "Methods"

#Region "Public"

    ''' <summary>
    ''' Fill the export data with sale invoices
    ''' </summary>
    ''' <param name="dateFrom">Starting date of the invoices</param>
    ''' <param name="dateTo">Ending date of the invoices</param>
    Public Sub FillSaleInvoiceData(ByVal dateFrom As DateTime, ByVal dateTo As DateTime, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData
        Dim sqlQuery As String
        Dim sqlFilter As String
        Dim queryParams As Object()

        ' Placeholders are positional. Both operation-type values must come first because their
        ' "?" marks appear in the query before sqlFilter, followed by exactly as many values as the
        ' filter has "?" marks.
        Select Case GetDateFilterState(dateFrom, dateTo)
            Case EnumDocFilter.Both
                sqlFilter = "AND d.InvoiceDate BETWEEN ? AND ?"
                queryParams = New Object() {CInt(CommonModule.TOperType.Sale), CInt(CommonModule.TOperType.TradeShop), dateFrom, dateTo}

            Case EnumDocFilter.From
                sqlFilter = "AND d.InvoiceDate >= ?"
                queryParams = New Object() {CInt(CommonModule.TOperType.Sale), CInt(CommonModule.TOperType.TradeShop), dateFrom}

            Case EnumDocFilter.To
                sqlFilter = "AND d.InvoiceDate <= ?"
                queryParams = New Object() {CInt(CommonModule.TOperType.Sale), CInt(CommonModule.TOperType.TradeShop), dateTo}

            Case Else
                sqlFilter = String.Empty
                queryParams = New Object() {CInt(CommonModule.TOperType.Sale), CInt(CommonModule.TOperType.TradeShop)}

        End Select


        If VATIncluded Then
            ' Amounts are summed per group, so the output has one row per invoice number, date,
            ' partner and payment type. With VAT included, VATOut is taken off each unit price,
            ' e.g. Qtty 2, PriceOut 12, VATOut 2 gives 2 * (12 - 2) = 20.
            sqlQuery = "SELECT 1 AS DocumentType, " _
                       & "CAST(d.InvoiceNumber AS float) AS DocumentNumber, " _
                       & "d.InvoiceDate AS DocumentDate, " _
                       & "p.Bulstat AS PartnerBulstat, " _
                       & "p.TaxNo AS PartnerVATNumber, " _
                       & "p.Company AS PartnerName, " _
                       & "d.PaymentType AS PaymentType, " _
                       & "SUM(o.Qtty * (o.PriceOut - o.VATOut)) AS DocumentAmount " _
                       & "FROM operations o, documents d, partners p " _
                       & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID " _
                       & "AND (o.OperType = ? OR o.OperType = ?) " & sqlFilter & " " _
                       & "GROUP BY d.InvoiceNumber, d.InvoiceDate, p.Bulstat, p.TaxNo, p.Company, d.PaymentType"
        Else
            sqlQuery = "SELECT 1 AS DocumentType, " _
                       & "CAST(d.InvoiceNumber AS float) AS DocumentNumber, " _
                       & "d.InvoiceDate AS DocumentDate, " _
                       & "p.Bulstat AS PartnerBulstat, " _
                       & "p.TaxNo AS PartnerVATNumber, " _
                       & "p.Company AS PartnerName, " _
                       & "d.PaymentType AS PaymentType, " _
                       & "SUM(o.Qtty * o.PriceOut) AS DocumentAmount " _
                       & "FROM operations o, documents d, partners p " _
                       & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID " _
                       & "AND (o.OperType = ? OR o.OperType = ?) " & sqlFilter & " " _
                       & "GROUP BY d.InvoiceNumber, d.InvoiceDate, p.Bulstat, p.TaxNo, p.Company, d.PaymentType"
        End If

        Dim exportReader As IDataReader = dbConnection.ExecuteReader(sqlQuery, queryParams)

        While exportReader.Read
            Dim exportRow As DataRow = tableExportData.NewRow
            ' Отваря таблицата за промени даже и само за един ред
            tableExportData.BeginInit()

            exportRow("DocumentType") = exportReader("DocumentType")
            exportRow("DocumentNumber") = exportReader("DocumentNumber")
            exportRow("DocumentDate") = exportReader("DocumentDate")
            exportRow("PartnerBulstat") = exportReader("PartnerBulstat")
            exportRow("PartnerVATNumber") = exportReader("PartnerVATNumber")
            exportRow("PartnerName") = exportReader("PartnerName")
            exportRow("PaymentType") = exportReader("PaymentType")
            ' Format with "#0.00" rounds to two decimals and keeps at least one integer digit,
            ' e.g. 1234.5 becomes "1234.50" and 0.456 becomes "0.46". The decimal separator
            ' follows the current culture.
            exportRow("DocumentAmount") = Format(exportReader("DocumentAmount"), "#0.00")

            ' Затваря таблицата за промени
            tableExportData.EndInit()

            ' Важно е ред по-долу да се изпълнява когато таблицата е затворена!
            tableExportData.Rows.Add(exportRow)

        End While

        exportReader.Close()

    End Sub

    ''' <summary>
    ''' Fill the export data with sale invoices
    ''' </summary>
    ''' <param name="docNoFrom">Starting number of the document</param>
    ''' <param name="docNoTo">Ending number of the document</param>
    Public Sub FillSaleInvoiceData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillSaleInvoiceData
        Dim sqlQuery As String
        Dim sqlFilter As String
        Dim queryParams As Object()

        Select Case GetDocumentsFilterState(docNoFrom, docNoTo)
            Case EnumDocFilter.Both
                ' The range compares the invoice number cast to float, so "0000000010" counts as
                ' 10 and sorts after "9". A plain text comparison would put it first.
                sqlFilter = "AND CAST(d.InvoiceNumber AS float) BETWEEN ? AND ?"
                queryParams = New Object() {CInt(CommonModule.TOperType.Sale), CInt(CommonModule.TOperType.TradeShop), docNoFrom, docNoTo}

            Case EnumDocFilter.From
                sqlFilter = "AND CAST(d.InvoiceNumber AS float) >= ?"
                queryParams = New Object() {CInt(CommonModule.TOperType.Sale), CInt(CommonModule.TOperType.TradeShop), docNoFrom}

            Case EnumDocFilter.To
                sqlFilter = "AND CAST(d.InvoiceNumber AS float) <= ?"
                queryParams = New Object() {CInt(CommonModule.TOperType.Sale), CInt(CommonModule.TOperType.TradeShop), docNoTo}

            Case Else
                sqlFilter = String.Empty
                queryParams = New Object() {CInt(CommonModule.TOperType.Sale), CInt(CommonModule.TOperType.TradeShop)}

        End Select


        If VATIncluded Then
            sqlQuery = "SELECT 1 AS DocumentType, " _
                       & "CAST(d.InvoiceNumber AS float) AS DocumentNumber, " _
                       & "d.InvoiceDate AS DocumentDate, " _
                       & "p.Bulstat AS PartnerBulstat, " _
                       & "p.TaxNo AS PartnerVATNumber, " _
                       & "p.Company AS PartnerName, " _
                       & "d.PaymentType AS PaymentType, " _
                       & "SUM(o.Qtty * (o.PriceOut - o.VATOut)) AS DocumentAmount " _
                       & "FROM operations o, documents d, partners p " _
                       & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID " _
                       & "AND (o.OperType = ? OR o.OperType = ?) " & sqlFilter & " " _
                       & "GROUP BY d.InvoiceNumber, d.InvoiceDate, p.Bulstat, p.TaxNo, p.Company, d.PaymentType"
        Else
            sqlQuery = "SELECT 1 AS DocumentType, " _
                       & "CAST(d.InvoiceNumber AS float) AS DocumentNumber, " _
                       & "d.InvoiceDate AS DocumentDate, " _
                       & "p.Bulstat AS PartnerBulstat, " _
                       & "p.TaxNo AS PartnerVATNumber, " _
                       & "p.Company AS PartnerName, " _
                       & "d.PaymentType AS PaymentType, " _
                       & "SUM(o.Qtty * o.PriceOut) AS DocumentAmount " _
                       & "FROM operations o, documents d, partners p " _
                       & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID " _
                       & "AND (o.OperType = ? OR o.OperType = ?) " & sqlFilter & " " _
                       & "GROUP BY d.InvoiceNumber, d.InvoiceDate, p.Bulstat, p.TaxNo, p.Company, d.PaymentType"
        End If

        Dim exportReader As IDataReader = dbConnection.ExecuteReader(sqlQuery, queryParams)

        While exportReader.Read
            Dim exportRow As DataRow = tableExportData.NewRow
            ' Отваря таблицата за промени даже и само за един ред
            tableExportData.BeginInit()

            exportRow("DocumentType") = exportReader("DocumentType")
            exportRow("DocumentNumber") = exportReader("DocumentNumber")
            exportRow("DocumentDate") = exportReader("DocumentDate")
            exportRow("PartnerBulstat") = exportReader("PartnerBulstat")
            exportRow("PartnerVATNumber") = exportReader("PartnerVATNumber")
            exportRow("PartnerName") = exportReader("PartnerName")
            exportRow("PaymentType") = exportReader("PaymentType")
            exportRow("DocumentAmount") = Format(exportReader("DocumentAmount"), "#0.00")

            ' Затваря таблицата за промени
            tableExportData.EndInit()

            ' Важно е ред по-долу да се изпълнява когато таблицата е затворена!
            tableExportData.Rows.Add(exportRow)

        End While

        exportReader.Close()

    End Sub

    ''' <summary>
    ''' Fill the export data with debit notes
    ''' </summary>
    ''' <param name="dateFrom">Starting date of the notes</param>
    ''' <param name="dateTo">Ending date of the notes</param>
    Public Sub FillDebitNoteData(ByVal dateFrom As DateTime, ByVal dateTo As DateTime, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData

        ' Debit notes go through the shared note query with operation type pdtDebitNote, which
        ' yields document type 3 in the file.
        FillDebitCreditNoteData(CommonModule.TOperType.DebitNote, dateFrom, dateTo)

    End Sub

    ''' <summary>
    ''' Fill the export data with debit notes
    ''' </summary>
    ''' <param name="docNoFrom">Starting number of the notes</param>
    ''' <param name="docNoTo">Ending number of the notes</param>
    Public Sub FillDebitNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillDebitNoteData

        FillDebitCreditNoteData(CommonModule.TOperType.DebitNote, docNoFrom, docNoTo)

    End Sub

    ''' <summary>
    ''' Fill the export data with credit notes
    ''' </summary>
    ''' <param name="dateFrom">Starting date of the notes</param>
    ''' <param name="dateTo">Ending date of the notes</param>
    Public Sub FillCreditNoteData(ByVal dateFrom As DateTime, ByVal dateTo As DateTime, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData

        ' Credit notes fall into the Else branch of the type selection and get document type 2.
        FillDebitCreditNoteData(CommonModule.TOperType.CreditNote, dateFrom, dateTo)

    End Sub

    ''' <summary>
    ''' Fill the export data with credit notes
    ''' </summary>
    ''' <param name="docNoFrom">Starting number of the notes</param>
    ''' <param name="docNoTo">Ending number of the notes</param>
    Public Sub FillCreditNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0) Implements IAccountingExport.FillCreditNoteData

        FillDebitCreditNoteData(CommonModule.TOperType.CreditNote, docNoFrom, docNoTo)

    End Sub

    ''' <summary>
    ''' Export the data from the table
    ''' </summary>
    ''' <remarks>
    ''' The esporter tha asks for EDK Software has the next requirements:
    ''' 1. The separator is a semicolon (";")
    ''' 2. The exported file is with extension "txt"
    ''' </remarks>
    Public Sub ExportData() Implements IAccountingExport.ExportData
        ' Create an encoding that corresponds to Cyrilic
        Dim exportEncoding As Text.Encoding = Text.Encoding.GetEncoding(1251)
        ' Passing False as the append flag overwrites any existing file of the same name in the
        ' application data folder. Code page 1251 keeps Cyrillic partner names as single bytes.
        Dim exportWriter As New IO.StreamWriter(IO.Path.Combine(CommonModule.GetApplicationDataPath, ExportFileName), False, exportEncoding)

        Try
        For Each row As DataRow In tableExportData.Rows
            For colIndex As Integer = 0 To tableExportData.Columns.Count - 1
                ' No separator follows the last column, so each line has one fewer ";" than
                ' columns. Values are written as they are, without quoting.
                If colIndex = tableExportData.Columns.Count - 1 Then
                    exportWriter.Write(If(IsDBNull(row(colIndex)), String.Empty, CStr(row(colIndex))))
                Else
                    exportWriter.Write(If(IsDBNull(row(colIndex)), String.Empty, CStr(row(colIndex))) & fieldSplitter)
                End If
            Next

            ' WriteLine with no text ends the record with the writer's default line terminator.
            exportWriter.WriteLine()
        Next

        Finally
        ' Closing the writer flushes the buffered text. Until then the file may be incomplete.
        exportWriter.Close()
        End Try

    End Sub

#End Region

#Region "Private"

    ''' <summary>
    ''' Initiate the export table by defining its storage columns
    ''' </summary>
    Private Sub InitExportTable()
        ' The table is created once, in the constructor, and nothing here clears it. Calling two
        ' Fill methods and then ExportData puts both result sets into one file.
        tableExportData = New DataTable("ExportTable")

        ' The column order here is the field order in the file, because ExportData writes the
        ' columns by index. Moving or inserting a column changes the file layout.
        tableExportData.Columns.Add("DocumentType", GetType(Integer))
        tableExportData.Columns.Add("DocumentNumber", GetType(Integer))
        tableExportData.Columns.Add("DocumentDate", GetType(DateTime))
        tableExportData.Columns.Add("PartnerBulstat", GetType(String))
        tableExportData.Columns.Add("PartnerVATNumber", GetType(String))
        tableExportData.Columns.Add("PartnerName", GetType(String))
        tableExportData.Columns.Add("PaymentType", GetType(Integer))
        ' The item columns are never set by the Fill methods, so every row carries their defaults.
        ' They come out as an empty field followed by two zeros, e.g. "...;2;;0;0;150.00".
        tableExportData.Columns.Add("ItemCode", GetType(String)).DefaultValue = String.Empty
        tableExportData.Columns.Add("ItemQtty", GetType(Double)).DefaultValue = 0.0
        Dim dcItemPrice As DataColumn = tableExportData.Columns.Add("ItemPrice", GetType(Double))
        dcItemPrice.DefaultValue = 0.0

        ' This column is a string so that it holds the amount exactly as formatted with two
        ' decimals, not as a number that CStr would render later.
        tableExportData.Columns.Add("DocumentAmount", GetType(String))

        ' Clean up
        dcItemPrice.Dispose()

    End Sub

    ''' <summary>
    ''' Describes which bounds of a range are set, and so which SQL fragment and parameters are
    ''' used.
    ''' </summary>
    Private Enum EnumDocFilter
        None
        From
        [To]
        Both
    End Enum

    ''' <summary>
    ''' Analise the filter of the selected dates
    ''' </summary>
    ''' <param name="docDateFrom">Starting date of the selection</param>
    ''' <param name="docDateTo">Ending date of the selection</param>
    ''' <returns>EnumDocFilter member the represents the value state of the date value pair</returns>
    Private Function GetDateFilterState(ByVal docDateFrom As DateTime, ByVal docDateTo As DateTime) As EnumDocFilter

        ' A DateTime compared with Nothing is compared with DateTime.MinValue. A caller leaves a
        ' bound open by passing Nothing or the default date.
        If Not docDateFrom = Nothing AndAlso Not docDateTo = Nothing Then
            ' Both (From & To) values are set
            Return EnumDocFilter.Both
        ElseIf Not docDateFrom = Nothing Then
            ' Only From value is set
            Return EnumDocFilter.From
        ElseIf Not docDateTo = Nothing Then
            ' Only To value is set
            Return EnumDocFilter.To
        Else
            ' Neither values are set
            Return EnumDocFilter.None
        End If

    End Function

    Private Function GetDocumentsFilterState(ByVal docNoFrom As Integer, ByVal docNoTo As Integer) As EnumDocFilter
        ' Zero or a negative number means "no bound", so document number 0 can never be used as a
        ' range limit.
        If docNoFrom > 0 AndAlso docNoTo > 0 Then
            ' Both (From & To) values are set
            Return EnumDocFilter.Both
        ElseIf docNoFrom > 0 Then
            ' Only From value is set
            Return EnumDocFilter.From
        ElseIf docNoTo > 0 Then
            ' Only To value is set
            Return EnumDocFilter.To
        Else
            ' Neither values are set
            Return EnumDocFilter.None
        End If

    End Function


    ''' <summary>
    ''' Common code for filling debit and credit notes data to the export table
    ''' </summary>
    ''' <param name="operType">Debit or Credit note</param>
    ''' <param name="dateFrom">Starting date of the notes</param>
    ''' <param name="dateTo">Ending date of the notes</param>
    Private Sub FillDebitCreditNoteData(ByVal operType As CommonModule.TOperType, ByVal dateFrom As DateTime, ByVal dateTo As DateTime)
        ' Same filter logic as the sales invoice methods, except the query filters on one
        ' operation type instead of two.
        Dim sqlQuery As String
        Dim sqlFilter As String
        Dim queryParams As Object()

        Select Case GetDateFilterState(dateFrom, dateTo)
            Case EnumDocFilter.Both
                sqlFilter = "AND d.InvoiceDate BETWEEN ? AND ?"
                queryParams = New Object() {CInt(operType), dateFrom, dateTo}

            Case EnumDocFilter.From
                sqlFilter = "AND d.InvoiceDate >= ?"
                queryParams = New Object() {CInt(operType), dateFrom}

            Case EnumDocFilter.To
                sqlFilter = "AND d.InvoiceDate <= ?"
                queryParams = New Object() {CInt(operType), dateTo}

            Case Else
                sqlFilter = String.Empty
                queryParams = New Object() {CInt(operType)}

        End Select


        ' Document type codes in the file are 1 for sales invoices, 3 for debit notes and 2 for
        ' every other note type. Only these fixed literals are concatenated into the query, so no
        ' parameter is needed for them.
        Dim sDocumentType As String
        Select Case operType
            Case CommonModule.TOperType.DebitNote
                sDocumentType = "3"

            Case Else
                sDocumentType = "2"

        End Select

        ' The only "?" before sqlFilter is the single operation type, which is why queryParams
        ' starts with CInt(operType) alone.
        sqlQuery = "SELECT " & sDocumentType & " AS DocumentType, " _
                   & "CAST(d.InvoiceNumber AS float) AS DocumentNumber, " _
                   & "d.InvoiceDate AS DocumentDate, " _
                   & "p.Bulstat AS PartnerBulstat, " _
                   & "p.TaxNo AS PartnerVATNumber, " _
                   & "p.Company AS PartnerName, " _
                   & "d.PaymentType AS PaymentType, " _
                   & "SUM(o.Qtty * o.PriceOut) AS DocumentAmount " _
                   & "FROM operations o, documents d, partners p " _
                   & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID " _
                   & "AND o.OperType = ? " & sqlFilter & " " _
                   & "GROUP BY d.InvoiceNumber, d.InvoiceDate, p.Bulstat, p.TaxNo, p.Company, d.PaymentType"

        ' The reader is read forward only once, and each row is added to the table as soon as it
        ' is read.
        Dim exportReader As IDataReader = dbConnection.ExecuteReader(sqlQuery, queryParams)

        While exportReader.Read
            Dim exportRow As DataRow = tableExportData.NewRow
            ' Отваря таблицата за промени даже и само за един ред
            tableExportData.BeginInit()

            exportRow("DocumentType") = exportReader("DocumentType")
            exportRow("DocumentNumber") = exportReader("DocumentNumber")
            exportRow("DocumentDate") = exportReader("DocumentDate")
            exportRow("PartnerBulstat") = exportReader("PartnerBulstat")
            exportRow("PartnerVATNumber") = exportReader("PartnerVATNumber")
            exportRow("PartnerName") = exportReader("PartnerName")
            exportRow("PaymentType") = exportReader("PaymentType")
            exportRow("DocumentAmount") = Format(exportReader("DocumentAmount"), "#0.00")

            ' Затваря таблицата за промени
            tableExportData.EndInit()

            ' Важно е ред по-долу да се изпълнява когато таблицата е затворена!
            tableExportData.Rows.Add(exportRow)

        End While

        exportReader.Close()

    End Sub


    ''' <summary>
    ''' Common code for filling debit and credit notes data to the export table
    ''' </summary>
    ''' <param name="operType">Debit or Credit note</param>
    ''' <param name="docNoFrom">Starting number of the notes</param>
    ''' <param name="docNoTo">Ending number of the notes</param>
    Private Sub FillDebitCreditNoteData(ByVal operType As CommonModule.TOperType, ByVal docNoFrom As Integer, ByVal docNoTo As Integer)
        Dim sqlQuery As String
        Dim sqlFilter As String
        Dim queryParams As Object()

        Select Case GetDocumentsFilterState(docNoFrom, docNoTo)
            Case EnumDocFilter.Both
                sqlFilter = "AND CAST(d.InvoiceNumber AS float) BETWEEN ? AND ?"
                queryParams = New Object() {CInt(operType), docNoFrom, docNoTo}

            Case EnumDocFilter.From
                sqlFilter = "AND CAST(d.InvoiceNumber AS float) >= ?"
                queryParams = New Object() {CInt(operType), docNoFrom}

            Case EnumDocFilter.To
                sqlFilter = "AND CAST(d.InvoiceNumber AS float) <= ?"
                queryParams = New Object() {CInt(operType), docNoTo}

            Case Else
                sqlFilter = String.Empty
                queryParams = New Object() {CInt(operType)}

        End Select


        Dim sDocumentType As String
        Select Case operType
            Case CommonModule.TOperType.DebitNote
                sDocumentType = "3"

            Case Else
                sDocumentType = "2"

        End Select

        ' DocumentNumber is selected as the cast invoice number, and the Integer column converts
        ' that float when the row is filled.
        sqlQuery = "SELECT " & sDocumentType & " AS DocumentType, " _
                   & "CAST(d.InvoiceNumber AS float) AS DocumentNumber, " _
                   & "d.InvoiceDate AS DocumentDate, " _
                   & "p.Bulstat AS PartnerBulstat, " _
                   & "p.TaxNo AS PartnerVATNumber, " _
                   & "p.Company AS PartnerName, " _
                   & "d.PaymentType AS PaymentType, " _
                   & "SUM(o.Qtty * o.PriceOut) AS DocumentAmount " _
                   & "FROM operations o, documents d, partners p " _
                   & "WHERE o.OperType = d.OperType AND o.Acct = d.Acct AND o.PartnerID = p.ID " _
                   & "AND o.OperType = ? " & sqlFilter & " " _
                   & "GROUP BY d.InvoiceNumber, d.InvoiceDate, p.Bulstat, p.TaxNo, p.Company, d.PaymentType"

        Dim exportReader As IDataReader = dbConnection.ExecuteReader(sqlQuery, queryParams)

        While exportReader.Read
            Dim exportRow As DataRow = tableExportData.NewRow
            ' Отваря таблицата за промени даже и само за един ред
            tableExportData.BeginInit()

            exportRow("DocumentType") = exportReader("DocumentType")
            exportRow("DocumentNumber") = exportReader("DocumentNumber")
            exportRow("DocumentDate") = exportReader("DocumentDate")
            exportRow("PartnerBulstat") = exportReader("PartnerBulstat")
            exportRow("PartnerVATNumber") = exportReader("PartnerVATNumber")
            exportRow("PartnerName") = exportReader("PartnerName")
            exportRow("PaymentType") = exportReader("PaymentType")
            exportRow("DocumentAmount") = Format(exportReader("DocumentAmount"), "#0.00")

            ' Затваря таблицата за промени
            tableExportData.EndInit()

            ' Важно е ред по-долу да се изпълнява когато таблицата е затворена!
            tableExportData.Rows.Add(exportRow)

        End While

        exportReader.Close()

    End Sub

    Public Sub FillPurchaseInvoiceData(dateFrom As Date, dateTo As Date, Optional objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData

    End Sub

    Public Sub FillPurchaseInvoiceData(docNoFrom As Integer, docNoTo As Integer, Optional objID As Integer = 0) Implements IAccountingExport.FillPurchaseInvoiceData

    End Sub

    Public Sub FillPurchaseReceiptData(dateFrom As Date, dateTo As Date) Implements IAccountingExport.FillPurchaseReceiptData

    End Sub

    Public Sub FillPurchaseReceiptData(docNoFrom As Integer, docNoTo As Integer) Implements IAccountingExport.FillPurchaseReceiptData

    End Sub

    Public Sub FillSaleReceiptData(dateFrom As Date, dateTo As Date) Implements IAccountingExport.FillSaleReceiptData

    End Sub

    Public Sub FillSaleReceiptData(docNoFrom As Integer, docNoTo As Integer) Implements IAccountingExport.FillSaleReceiptData

    End Sub

    Public Sub FillReceivedCreditNoteData(dateFrom As Date, dateTo As Date) Implements IAccountingExport.FillReceivedCreditNoteData

    End Sub

    Public Sub FillReceivedCreditNoteData(docNoFrom As Integer, docNoTo As Integer) Implements IAccountingExport.FillReceivedCreditNoteData

    End Sub

    Public Sub FillReceivedDebitNoteData(dateFrom As Date, dateTo As Date) Implements IAccountingExport.FillReceivedDebitNoteData

    End Sub

    Public Sub FillReceivedDebitNoteData(docNoFrom As Integer, docNoTo As Integer) Implements IAccountingExport.FillReceivedDebitNoteData

    End Sub

#End Region

#End Region

End Class
End Namespace
