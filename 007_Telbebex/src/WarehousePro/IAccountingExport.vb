Namespace WarehousePro

    ''' <summary>
    ''' Each issued document kind has two Fill overloads, one filtering by a date range and one by a
    ''' document number range. Where objID is optional it defaults to 0 when omitted. ExportData
    ''' takes no arguments, so what it writes has to come from state set earlier on the implementing
    ''' object, such as previous Fill calls and ExportFileName. Overloads are chosen at compile time
    ''' by argument type, so passing Integer numbers selects the number-range version and DateTime
    ''' values the date-range one.
    ''' </summary>
    Public Interface IAccountingExport

        ' Purchase Invoice
        ''' <summary>
        ''' Βγάζει δεδομένα εντολής αγοράς.
        ''' </summary>
        ''' <param name="dateFrom">Από</param>
        ''' <param name="dateTo">Μέχρι</param>
        ''' <param name="objID">ID κατηγορίας εγγράφων</param>
        Sub FillPurchaseInvoiceData(ByVal dateFrom As System.DateTime, ByVal dateTo As System.DateTime, Optional ByVal objID As Integer = 0)
        ''' <summary>
        ''' Βγάζει δεδομένα εντολής αγοράς.
        ''' </summary>
        ''' <param name="docNoFrom">Από {1}</param>
        ''' <param name="docNoTo">Μέχρι {1}</param>
        ''' <param name="objID">ID κατηγορίας εγγράφων</param>
        Sub FillPurchaseInvoiceData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0)


        ' Purchase Receipt
        ''' <summary>
        ''' Βγάζει τα δεδομένα εντολής απόδειξης αγοράς.
        ''' </summary>
        ''' <param name="dateFrom">Από {1}</param>
        ''' <param name="dateTo">Μέχρι {1}</param>
        Sub FillPurchaseReceiptData(ByVal dateFrom As System.DateTime, ByVal dateTo As System.DateTime)
        ''' <summary>
        ''' Βγάζει τα δεδομένα εντολής απόδειξης αγοράς.
        ''' </summary>
        ''' <param name="docNoFrom">Από {1}</param>
        ''' <param name="docNoTo">Μέχρι {1}</param>
        Sub FillPurchaseReceiptData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer)

        ' Sale Invoice
        ''' <summary>
        ''' Βγάζει τα δεδομένα εντολής πώλησης.
        ''' </summary>
        ''' <param name="dateFrom">Από {1}</param>
        ''' <param name="dateTo">Μέχρι {1}</param>
        ''' <param name="objID">ID κατηγορίας εγγράφων</param>
        Sub FillSaleInvoiceData(ByVal dateFrom As System.DateTime, ByVal dateTo As System.DateTime, Optional ByVal objID As Integer = 0)
        ''' <summary>
        ''' Βγάζει τα δεδομένα εντολής πώλησης.
        ''' </summary>
        ''' <param name="docNoFrom">Από {1}</param>
        ''' <param name="docNoTo">Μέχρι {1}</param>
        ''' <param name="objID">ID κατηγορίας εγγράφων</param>
        Sub FillSaleInvoiceData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0)


        ' Sale Receipt
        ''' <summary>
        ''' Βγάζει τα δεδομένα εντολής απόδειξης πώλησης.
        ''' </summary>
        ''' <param name="dateFrom">Από {1}</param>
        ''' <param name="dateTo">Μέχρι {1}</param>
        Sub FillSaleReceiptData(ByVal dateFrom As System.DateTime, ByVal dateTo As System.DateTime)
        ''' <summary>
        ''' Βγάζει τα δεδομένα εντολής απόδειξης πώλησης.
        ''' </summary>
        ''' <param name="docNoFrom">Από {1}</param>
        ''' <param name="docNoTo">Μέχρι {1}</param>
        Sub FillSaleReceiptData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer)


        ' Debit Note
        ''' <summary>
        ''' Βγάζει τα δεδομένα εντολής χρεωστικού εγγράφου.
        ''' </summary>
        ''' <param name="dateFrom">Από {1}</param>
        ''' <param name="dateTo">Μέχρι {1}</param>
        ''' <param name="objID">ID κατηγορίας εγγράφων</param>
        Sub FillDebitNoteData(ByVal dateFrom As System.DateTime, ByVal dateTo As System.DateTime, Optional ByVal objID As Integer = 0)
        ''' <summary>
        ''' Βγάζει τα δεδομένα εντολής χρεωστικού εγγράφου.
        ''' </summary>
        ''' <param name="docNoFrom">Από {1}</param>
        ''' <param name="docNoTo">Μέχρι {1}</param>
        ''' <param name="objID">ID κατηγορίας εγγράφων</param>
        Sub FillDebitNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0)


        ' Credit Note
        ''' <summary>
        ''' Βγάζει τα δεδομένα εντολής πιστωτικού εγγράφου.
        ''' </summary>
        ''' <param name="dateFrom">Από {1}</param>
        ''' <param name="dateTo">Μέχρι {1}</param>
        ''' <param name="objID">ID κατηγορίας εγγράφων</param>
        Sub FillCreditNoteData(ByVal dateFrom As System.DateTime, ByVal dateTo As System.DateTime, Optional ByVal objID As Integer = 0)
        ''' <summary>
        ''' Βγάζει τα δεδομένα εντολής πιστωτικού εγγράφου.
        ''' </summary>
        ''' <param name="docNoFrom">Από {1}</param>
        ''' <param name="docNoTo">Μέχρι {1}</param>
        ''' <param name="objID">ID κατηγορίας εγγράφων</param>
        Sub FillCreditNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer, Optional ByVal objID As Integer = 0)

        ' Received Credit/Debit Note

        Sub FillReceivedCreditNoteData(ByVal dateFrom As System.DateTime, ByVal dateTo As System.DateTime)
        ''' <summary>
        ''' Unlike the issued credit and debit note methods, the received-note overloads take no
        ''' objID, so they cannot filter by document category.
        ''' </summary>
        Sub FillReceivedCreditNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer)
        ''' <summary>
        ''' The received debit-note pair mirrors the received credit-note pair above.
        ''' </summary>
        Sub FillReceivedDebitNoteData(ByVal dateFrom As System.DateTime, ByVal dateTo As System.DateTime)
        ''' <summary>
        ''' Number-range overload; two Integer arguments select it over the DateTime version.
        ''' </summary>
        Sub FillReceivedDebitNoteData(ByVal docNoFrom As Integer, ByVal docNoTo As Integer)

        ''' <summary>
        ''' Export data.
        ''' </summary>
        Sub ExportData()
        ''' <summary>
        ''' Name of the file to be exported.
        ''' </summary>
        Property ExportFileName As String

    End Interface

End Namespace
