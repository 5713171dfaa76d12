Imports System.IO
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data

Namespace Operations

    ''' <summary>
    ''' A tax document (invoice, debit or credit note, or a received invoice) issued for one or more
    ''' documents of the warehouse: its details as TaxDocumentForm edits them, the documents it
    ''' covers (Accounts), and the rows of the documents table it is saved to.
    ''' </summary>
    Public Class TaxDocument
        Implements IDisposable

        ''' <summary>Which copies are printed.</summary>
        Public Enum Copies
            Original
            Copy
            OriginalAndCopy
            OriginalAndTwoCopies
        End Enum

        ''' <summary>
        ''' The details of the tax document. Acct and OperType name the document it is issued for;
        ''' Accts lists every document number it covers.
        ''' </summary>
        Public Structure DocumentDetails
            Public Number As String
            Public [Date] As Date
            Public Type As TDocumentType
            Public ExternalInvoiceNo As String
            Public ExternalInvoiceDate As Date
            Public PaymentTypeID As Integer
            Public PaymentTypeName As String
            Public Recipient As String
            Public EGN As String
            Public Provider As String
            Public DealPlace As String
            Public Description As String
            Public Reason As String
            Public TaxDate As Date
            Public Copies As TaxDocument.Copies
            Public Acct As Integer
            Public Accts As List(Of Long)
            Public OperType As TOperType
            Public PartnerID As Integer
        End Structure

        Private ReadOnly m_dbApplication As Database
        Private ReadOnly m_dbReplication As Database
        Private ReadOnly m_config As Setup.Configuration
        Private ReadOnly m_operType As TOperType
        Private m_accounts() As SelectedAccountDetails
        Private m_printData As DataSet

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Setup.Configuration, ByVal operType As TOperType)
            m_dbApplication = dbApp
            m_dbReplication = dbRepl
            m_config = currentConfig
            m_operType = operType
            Details = New DocumentDetails With {.OperType = operType, .Type = TDocumentType.Invoice}
        End Sub

        ''' <summary>A field, so the form can set the details' fields in place.</summary>
        Public Details As DocumentDetails

        ''' <summary>
        ''' The documents the tax document covers; when none were given, the document of Details.
        ''' </summary>
        Public Property Accounts As SelectedAccountDetails()
            Get
                If m_accounts Is Nothing Then
                    Dim account As New SelectedAccountDetails
                    account.Acct = Details.Acct
                    account.OperType = Details.OperType
                    account.PartnerID = Details.PartnerID
                    m_accounts = New SelectedAccountDetails() {account}
                End If
                Return m_accounts
            End Get
            Set(ByVal value As SelectedAccountDetails())
                m_accounts = value
            End Set
        End Property

        Public ReadOnly Property DatabaseApplication As Database
            Get
                Return m_dbApplication
            End Get
        End Property

        Public ReadOnly Property DatabaseReplication As Database
            Get
                Return m_dbReplication
            End Get
        End Property

        Public ReadOnly Property Config As Setup.Configuration
            Get
                Return m_config
            End Get
        End Property

        ''' <summary>The partner chosen in the form for the tax document.</summary>
        Public Property PartnerID As Integer
        ''' <summary>The VAT number of the buyer entered with the sale's note.</summary>
        Public Property VATNumber As String = String.Empty
        ''' <summary>Whether a fiscal receipt was printed for the tax document.</summary>
        Public Property PrintBonFile As Boolean
        ''' <summary>True when an issued tax document is printed again.</summary>
        Public Property PrintAgain As Boolean
        ''' <summary>Whether the lines of the same item are printed grouped.</summary>
        Public Property Nir2 As Boolean
        ''' <summary>What is done with the document after saving (print, preview, nothing).</summary>
        Public Property PrintResult As PrintAction

        ''' <summary>The print data filled by FillPrintData.</summary>
        Public ReadOnly Property dsPrint As DataSet
            Get
                Return m_printData
            End Get
        End Property

        ''' <summary>
        ''' The title of the tax document: an invoice, or for notes the document the note is saved
        ''' as (a debit-note operation gives a credit note and a credit-note operation a debit note,
        ''' as TaxDocumentForm saves them), or a received invoice.
        ''' </summary>
        Public ReadOnly Property HelpKeyword As String
            Get
                Select Case Details.OperType
                    Case TOperType.DebitNote
                        Return Resources.Dictionary.GetResource("strCreditNote")
                    Case TOperType.CreditNote
                        Return Resources.Dictionary.GetResource("strDebitNote")
                    Case Else
                        If IsReceived(Details.OperType) Then Return Resources.Dictionary.GetResource("strReceivedInvoice")
                        Return Resources.Dictionary.GetResource("strInvoice")
                End Select
            End Get
        End Property

        ''' <summary>Documents whose tax documents are numbered by the partner (received ones).</summary>
        Private Shared Function IsReceived(ByVal operType As TOperType) As Boolean
            Select Case operType
                Case TOperType.Delivery, TOperType.ReceiveConsignationAccounting, TOperType.ReceivedDebitNote, TOperType.ReceivedCreditNote
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' The last number used: the highest invoice number of the issued tax documents, or for a
        ''' received one, of the received ones. Nothing when there is none.
        ''' </summary>
        Public Function GetNextAcct() As String
            Dim received() As Integer = {CInt(TOperType.Delivery), CInt(TOperType.ReceiveConsignationAccounting),
                                         CInt(TOperType.ReceivedDebitNote), CInt(TOperType.ReceivedCreditNote)}
            Dim sql As String = String.Format("SELECT MAX(InvoiceNumber) FROM documents WHERE OperType {0} IN (?, ?, ?, ?)",
                                              If(IsReceived(Details.OperType), String.Empty, "NOT"))
            Dim result As Object = m_dbApplication.ExecuteScalar(sql, received(0), received(1), received(2), received(3))
            If result Is Nothing OrElse IsDBNull(result) Then Return Nothing
            Return CStr(result).Trim()
        End Function

        ''' <summary>
        ''' The location of the document the tax document is issued for (documents kept per
        ''' location); 0 when the document has none.
        ''' </summary>
        Public Function GetObjectIDByDocumentRange(ByVal number As Integer) As Integer
            Dim result As Object = m_dbApplication.ExecuteScalar("SELECT MAX(ObjectID) FROM operations WHERE OperType = ? AND Acct = ?",
                                                                 CInt(Details.OperType), Details.Acct)
            If result Is Nothing OrElse IsDBNull(result) Then Return 0
            Return CInt(result)
        End Function

        ''' <summary>
        ''' Saves the tax document: one documents row per document it covers. When the partner was
        ''' changed in the form, the documents take the new partner (PartnerID) and the change is
        ''' logged.
        ''' </summary>
        Public Sub SaveDocument(ByVal partnerChanged As Boolean, ByVal oldPartnerName As String, ByVal newPartnerName As String)
            Dim d As DocumentDetails = Details
            Dim accts As List(Of Long) = If(d.Accts, New List(Of Long) From {d.Acct})
            Dim invoiceDate As Object = If(d.Date = Date.MinValue, CObj(Now.Date), CObj(d.Date))
            Dim externalDate As Object = If(d.ExternalInvoiceDate = Date.MinValue, CObj(DBNull.Value), CObj(d.ExternalInvoiceDate))
            Dim taxDate As Object = If(d.TaxDate = Date.MinValue, invoiceDate, CObj(d.TaxDate))

            For Each acct As Long In accts
                m_dbApplication.ExecuteNonQuery("INSERT INTO documents (Acct, OperType, InvoiceNumber, InvoiceDate, DocumentType, ExternalInvoiceNumber, " &
                                                "ExternalInvoiceDate, PaymentType, Recipient, EGN, Provider, TaxDate, Reason, Description, Place) " &
                                                "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                                CInt(acct), CInt(d.OperType), If(d.Number, String.Empty), invoiceDate, CInt(d.Type),
                                                If(d.ExternalInvoiceNo, String.Empty), externalDate, d.PaymentTypeID, If(d.Recipient, String.Empty),
                                                If(d.EGN, String.Empty), If(d.Provider, String.Empty), taxDate, If(d.Reason, String.Empty),
                                                If(d.Description, String.Empty), If(d.DealPlace, String.Empty))
                If partnerChanged AndAlso PartnerID > 0 Then
                    m_dbApplication.ExecuteNonQuery("UPDATE operations SET PartnerID = ? WHERE OperType = ? AND Acct = ?", PartnerID, CInt(d.OperType), CInt(acct))
                    m_dbApplication.ExecuteNonQuery("UPDATE payments SET PartnerID = ? WHERE OperType = ? AND Acct = ?", PartnerID, CInt(d.OperType), CInt(acct))
                End If
            Next

            If partnerChanged AndAlso PartnerID > 0 Then
                d.PartnerID = PartnerID
                Details = d
                m_dbApplication.ApplicationLog(String.Format("{0} {1}: {2} -> {3}", HelpKeyword, d.Number, oldPartnerName, newPartnerName), CLng(m_config.ActiveUserID))
            End If
        End Sub

        ''' <summary>
        ''' Loads the details of an issued tax document by its number, for printing it again. A
        ''' document type of Invoice, DebitNote or CreditNote picks the rows of that type.
        ''' </summary>
        Public Sub FillPrintDetails(ByVal number As String, ByVal documentType As TDocumentType)
            Dim table As DataTable = m_dbApplication.ExecuteDataset("SELECT * FROM documents WHERE InvoiceNumber = ? ORDER BY ID", number).Tables(0)
            Dim rows() As DataRow = table.Select()
            Select Case documentType
                Case TDocumentType.Invoice, TDocumentType.DebitNote, TDocumentType.CreditNote
                    Dim typed() As DataRow = table.Select("DocumentType = " & CInt(documentType))
                    If typed.Length > 0 Then rows = typed
            End Select
            If rows.Length = 0 Then Return

            Dim first As DataRow = rows(0)
            Dim d As New DocumentDetails
            d.Number = TextOf(first("InvoiceNumber"))
            d.Date = DateOf(first("InvoiceDate"))
            d.Type = CType(CInt(first("DocumentType")), TDocumentType)
            d.ExternalInvoiceNo = TextOf(first("ExternalInvoiceNumber"))
            d.ExternalInvoiceDate = DateOf(first("ExternalInvoiceDate"))
            d.PaymentTypeID = If(IsDBNull(first("PaymentType")), 0, CInt(first("PaymentType")))
            d.Recipient = TextOf(first("Recipient"))
            d.EGN = TextOf(first("EGN"))
            d.Provider = TextOf(first("Provider"))
            d.TaxDate = DateOf(first("TaxDate"))
            d.Reason = TextOf(first("Reason"))
            d.Description = TextOf(first("Description"))
            d.DealPlace = TextOf(first("Place"))
            d.OperType = CType(CInt(first("OperType")), TOperType)
            d.Acct = CInt(first("Acct"))
            d.Accts = New List(Of Long)

            Dim accounts As New List(Of SelectedAccountDetails)
            For Each row As DataRow In rows
                Dim account As New SelectedAccountDetails
                account.Acct = CInt(row("Acct"))
                account.OperType = CType(CInt(row("OperType")), TOperType)
                Dim partner As Object = m_dbApplication.ExecuteScalar("SELECT MAX(PartnerID) FROM operations WHERE OperType = ? AND Acct = ?", CInt(row("OperType")), CInt(row("Acct")))
                account.PartnerID = If(partner Is Nothing OrElse IsDBNull(partner), 0, CInt(partner))
                accounts.Add(account)
                d.Accts.Add(CLng(row("Acct")))
            Next
            d.PartnerID = accounts(0).PartnerID
            m_accounts = accounts.ToArray()
            Details = d
        End Sub

        Private Shared Function TextOf(ByVal value As Object) As String
            Return If(IsDBNull(value), String.Empty, CStr(value))
        End Function

        Private Shared Function DateOf(ByVal value As Object) As Date
            Return If(IsDBNull(value), Date.MinValue, CDate(value))
        End Function

        ''' <summary>
        ''' Fills dsPrint with the data of the custom invoice templates (PrintCustomDocuments).
        ''' </summary>
        Public Sub FillPrintData()
            If m_printData IsNot Nothing Then m_printData.Dispose()
            m_printData = New WarehousePro.PrintCustomDocuments(m_dbApplication, m_config).GetInvoiceData(Details.OperType, Details.Number)
        End Sub

        ''' <summary>
        ''' Writes the invoice data as an XML file, the electronic copy of the tax document, to the
        ''' EInvoices folder of the program's application data.
        ''' </summary>
        Public Sub GenerateElectronicInvoice()
            FillPrintData()
            Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Telbebex", "EInvoices")
            Directory.CreateDirectory(folder)
            Dim fileName As String = String.Join("_", Details.Number.Trim().Split(Path.GetInvalidFileNameChars()))
            m_printData.WriteXml(Path.Combine(folder, fileName & ".xml"), XmlWriteMode.WriteSchema)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If m_printData IsNot Nothing Then
                m_printData.Dispose()
                m_printData = Nothing
            End If
        End Sub

    End Class

End Namespace
