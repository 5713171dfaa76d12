' Loads the dues and payments of one or more documents into an in-memory table, lets the caller
' add or apportion payments, writes the changes back to the payments table and the cash book, and
' prints payment documents and fiscal receipts. Each constructor runs the partner and operation
' lookups first, then InitPaymentTable, which copies those values into column defaults. It then
' loads existing rows, marks them unchanged and appends one blank row for entry. Callers edit rows
' directly or through the Apportion methods, then call CommitChanges, which sends each changed row
' to AddRecord, ModifyRecord or DeleteRecord; these keep the cash book in step through
' SaveInCashBook. Lookups mostly go through dbReplication, while every insert, update, delete and
' transaction goes through DbApplication.
#Region "Imports "

Imports Telbebex.Common
Imports Telbebex.Documents
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.Resources
Imports Telbebex.WarehousePro
Imports Telbebex.WarehousePro.Entities

#End Region 'Imports

Namespace Operations
''' <summary>
''' Working set of payment rows for a document or a group of documents; disposing it releases only
''' the payment table, never the two Database objects passed in.
''' </summary>
Public Class Payments
    Implements IDisposable

#Region "Declarations "

    ''' <summary>
    ''' Ten-digit zero-padded number format for document numbers in receipt text, descriptions and
    ''' reservation keys; for example 42 is shown as "0000000042".
    ''' </summary>
    Private Const acctFormat As String = "0000000000"
    ''' <summary>
    ''' Connection for all writes, the transaction in AdvancePayment and several lookups; set
    ''' through the DbApplication property in every constructor.
    ''' </summary>
    Private m_dbApplication As Database
    ''' <summary>
    ''' Second connection, used to read partners, to load existing payment rows and to compute
    ''' partner balances and dues.
    ''' </summary>
    Private dbReplication As Database
    ''' <summary>
    ''' The working table. Rows with Mode -1 are dues and rows with Mode 1 are payments, as the
    ''' filters and SQL in this class treat them. Rows loaded from the database are accepted
    ''' (Unchanged), so only rows added or edited afterwards reach the database on commit.
    ''' </summary>
    Private m_paymentTable As DataTable = New DataTable("payments")
    Protected m_printData As DataSet

    ''' <summary>
    ''' Partner name, flag and operation name are read before InitPaymentTable because they become
    ''' column defaults there; a failed lookup leaves a single space or 0.
    ''' </summary>
    Private partnerName As String = String.Empty
    Private isVeryUsePartnerFlag As Integer
    Private operationName As String = String.Empty
    ''' <summary>
    ''' Filled only by the constructor that takes a Payment; the other constructors leave 0, which
    ''' then becomes the PaymentDays column default.
    ''' </summary>
    Private paymentDays As Integer = 0

    Private m_config As Setup.Configuration
    Private payMode As CalculationMode
    Private acct As Integer
    Private _objectID As Integer
    Private _operatorID As Integer
    ''' <summary>
    ''' Set to True as soon as GetPaymentDays runs, even when the lookup itself then fails.
    ''' </summary>
    Public paymentDaysFlag As Boolean
    Private operType As TOperType
    ''' <summary>
    ''' Document number used for receipt printing. The single-document constructors take it from the
    ''' account, ExternalDocNumber can overwrite it, and the multi-document constructor leaves it at
    ''' 0, which triggers the per-document loop in PrintReceipt for Bulgaria.
    ''' </summary>
    Private docNumber As Long
    ''' <summary>
    ''' Documents covered by this payment. PrintDocument takes its header from entry 0 and merges
    ''' the headers of the rest; FillPaymentTable replaces the list when it discovers the open
    ''' documents itself.
    ''' </summary>
    Private m_DocData As New List(Of DocumentData)
    ''' <summary>
    ''' Amount of the last AdvancePayment call, kept so that PrintAdvancePaymentDocument can pass it
    ''' to the document source.
    ''' </summary>
    Private advancePaymentAmount As Double
    ''' <summary>
    ''' Number printed on the payment document; it is only assigned in PrintDocument's Russia
    ''' branch, so other countries pass 0.
    ''' </summary>
    Private paymentDocNumber As Long
    ''' <summary>
    ''' Total paid for a group; PrintDocument uses it instead of the last row's quantity when called
    ''' with "GroupPayment".
    ''' </summary>
    Private m_groupPaidAmount As Double

    ''' <summary>
    ''' Upper limit checked by ValidatePaidAmount on the last row: 1000000 passes, while 1000000.01
    ''' fails.
    ''' </summary>
    Public Const MAXALLOWEDAMOUNT As Integer = 1000000

#End Region 'Declarations

#Region "Constructors "

    ''' <summary>
    ''' Single-document constructor. The order matters: partner and operation lookups feed
    ''' InitPaymentTable's defaults, FillPaymentTable loads and accepts the stored rows, and the
    ''' final AddNew appends a blank Added row for the user's payment. The account is narrowed with
    ''' CInt for the DocumentData entry but kept as Long in docNumber.
    ''' </summary>
    Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Setup.Configuration, ByVal acct As Long, ByVal operType As TOperType, ByVal partnerID As Integer, ByVal objectID As Integer, ByVal operatorID As Integer)
        DbApplication = dbApp
        dbReplication = dbRepl
        m_config = currentConfig
        _objectID = objectID
        _operatorID = operatorID
        Me.operType = operType
        docNumber = acct
        payMode = CalculationMode.SingleDocument
        m_DocData.Add(New DocumentData With {.DocNo = CInt(acct), .OperType = operType, .PartnerID = partnerID})

        GetPartnerName(partnerID)
        GetIsVeryUsedPartnerFlag(partnerID)
        GetOperationName(operType)

        InitPaymentTable()
        FillPaymentTable(acct, operType, partnerID)

        AddNew()
    End Sub

    ''' <summary>
    ''' Constructor for several documents or for deduction. If docData is Nothing or empty,
    ''' FillPaymentTable finds the partner's open documents itself. The operator is the
    ''' configuration's active user, and docNumber stays 0.
    ''' </summary>
    Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Setup.Configuration, _
    ByVal operType As TOperType, ByVal partnerID As Integer, ByVal docData As List(Of DocumentData), Optional ByVal isDeduction As Boolean = False, Optional ByVal objectID As Integer = 0)
        DbApplication = dbApp
        dbReplication = dbRepl
        m_config = currentConfig
        m_DocData = docData
        _objectID = objectID
        _operatorID = m_config.ActiveUserID
        Me.operType = operType
        ' Deduction mode changes the operation-type filter used when the partner's open documents
        ' are discovered. Both non-single modes make AddRecord and ModifyRecord look up the object
        ' ID per document.
        If isDeduction Then
            payMode = CalculationMode.Deduction
        Else
            payMode = CalculationMode.MultipleDocuments
        End If
        GetPartnerName(partnerID)
        GetIsVeryUsedPartnerFlag(partnerID)
        GetOperationName(operType)

        InitPaymentTable()
        FillPaymentTable(operType, partnerID, docData)

        AddNew()
    End Sub


    ''' <summary>
    ''' Builds the table from a Payment supplied by the caller instead of loading stored rows. The
    ''' same structure is added twice, first as a due and then as a payment. Only this constructor
    ''' loads the partner's payment days.
    ''' </summary>
    Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Setup.Configuration, ByVal currentPayment As Payment, ByVal objectID As Integer, ByVal operatorID As Integer)
        DbApplication = dbApp
        dbReplication = dbRepl
        m_config = currentConfig
        m_DocData.Add(New DocumentData With {.DocNo = CInt(currentPayment.Acct), .OperType = currentPayment.OperType, .PartnerID = currentPayment.PartnerID})
        operType = currentPayment.OperType
        docNumber = currentPayment.Acct
        _objectID = objectID
        _operatorID = operatorID
        payMode = CalculationMode.SingleDocument
        GetPartnerName(currentPayment.PartnerID)
        GetIsVeryUsedPartnerFlag(currentPayment.PartnerID)
        GetOperationName(currentPayment.OperType)
        GetPaymentDays(currentPayment.PartnerID)
        InitPaymentTable()

        ' Adding the due first also sets the Acct, OperType, PartnerID and EndDate column
        ' defaults, so any blank row added later belongs to the same document.
        currentPayment.PaymentMode = PaymentMode.Due
        AddNew(currentPayment)

        currentPayment.PaymentMode = PaymentMode.Payment
        ' The configured payment method decides how the payment row starts. SAMEASPAYED and
        ' CORRECTLY start at 0 for the user to fill in, while SAMEASAPPORTIONED and INCORRECTLY
        ' pre-fill the whole debt; for example, a debt of 250 gives a payment row of 250.
        Select Case m_config.PaymentMethod
            Case Setup.Configuration.TPaymentMethod.SAMEASPAYED, Setup.Configuration.TPaymentMethod.CORRECTLY
                currentPayment.PaidSum = 0
            Case Setup.Configuration.TPaymentMethod.SAMEASAPPORTIONED, Setup.Configuration.TPaymentMethod.INCORRECTLY
                currentPayment.PaidSum = currentPayment.DebtSum
        End Select
        AddNew(currentPayment)

    End Sub

    ''' <summary>
    ''' Set after the first Dispose call, so repeated calls release the table only once.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The payment table is released only on an explicit Dispose (disposing = True). The
        ' Database objects are never disposed here, so their lifetime stays with the caller.
        If Not Me.disposedValue Then
            If disposing Then
                If Not m_paymentTable Is Nothing Then
                    DataDispose(m_paymentTable)
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region 'Constructors

#Region "Properties "

    ''' <summary>
    ''' Returns the live table, not a copy, so edits made by the caller are exactly what
    ''' CommitChanges later finds in GetChanges.
    ''' </summary>
    Public ReadOnly Property PaymentTable() As DataTable
        Get
            PaymentTable = m_paymentTable
        End Get
    End Property

    Public ReadOnly Property dsPrint() As DataSet
        Get
            Return m_printData
        End Get
    End Property

    Public ReadOnly Property Config() As Setup.Configuration
        Get
            Config = m_config
        End Get
    End Property

    Public Property DbApplication() As Database
        Get
            Return m_dbApplication
        End Get
        Set(ByVal Value As Database)
            m_dbApplication = Value
        End Set
    End Property

    Public ReadOnly Property PaymentCalculationMode() As CalculationMode
        Get
            Return payMode
        End Get
    End Property

    ''' <summary>
    ''' Zero until AdvancePayment finishes; it then holds the account number reserved for the new
    ''' advance payment.
    ''' </summary>
    Public ReadOnly Property AdvancePaymentAcct() As Integer
        Get
            Return _advancePaymentAcct
        End Get
    End Property

    Public ReadOnly Property OperationType() As TOperType
        Get
            Return operType
        End Get
    End Property

    Private m_cashReceiptPaidAmount As Double = -1
    Public Property CashReceiptPaidAmount() As Double
        Get
            Return m_cashReceiptPaidAmount
        End Get
        Set(ByVal Value As Double)
            m_cashReceiptPaidAmount = Value
        End Set
    End Property

    Private m_IsMixedPayment As Boolean

    Public Property IsMixedPayment() As Boolean
        Get
            Return m_IsMixedPayment
        End Get
        Set(ByVal Value As Boolean)
            m_IsMixedPayment = Value
        End Set
    End Property

    Public Property GroupPaidAmount() As Double
        Get
            Return m_groupPaidAmount
        End Get
        Set(ByVal Value As Double)
            m_groupPaidAmount = Value
        End Set
    End Property

    Public ReadOnly Property ObjectID() As Integer
        Get
            Return _objectID
        End Get
    End Property

    Private _SaleAcct As Integer

    Public Property SaleAcct() As Integer
        Get
            Return _SaleAcct
        End Get
        Set(ByVal Value As Integer)
            _SaleAcct = Value
        End Set
    End Property

    ''' <summary>
    ''' Overrides the document number used by receipt printing, which also stops the Bulgarian
    ''' multi-document loop in PrintReceipt because that loop needs docNumber = 0.
    ''' </summary>
    Public WriteOnly Property ExternalDocNumber() As Long
        Set(ByVal Value As Long)
            docNumber = Value
        End Set
    End Property
#End Region 'Properties

#Region "Functions/Subs "

    ''' <summary>
    ''' Prefix of payment-document reservations in nextacct; with acctFormat, number 15 becomes
    ''' "PA0000000015". Advance-payment reservations use "AP" followed by the unpadded number.
    ''' </summary>
    Private Const paymentPrefix As String = "PA"
    Private Const nextAcctSeparator As Char = "_"c

#Region "Methods "

    ''' <summary>
    ''' An exception, for example a NULL company, falls back to a single space so that the
    ''' PartnerName column default is never left unset by an error.
    ''' </summary>
    Private Sub GetPartnerName(ByVal partnerID As Integer)
        Try
            partnerName = CStr(dbReplication.ExecuteScalar("SELECT Company FROM partners WHERE ID =  ?", partnerID))
        Catch ex As Exception
            partnerName = " "
        End Try
    End Sub

    ''' <summary>
    ''' Falls back to 0 when the partner row can't be read or converted.
    ''' </summary>
    Private Sub GetIsVeryUsedPartnerFlag(ByVal partnerID As Integer)
        Try
            isVeryUsePartnerFlag = CInt(dbReplication.ExecuteScalar("SELECT IsVeryUsed FROM partners WHERE ID =  ?", partnerID))
        Catch ex As Exception
            isVeryUsePartnerFlag = 0
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the display name through CommonModule and falls back to a single space on any
    ''' exception.
    ''' </summary>
    Private Sub GetOperationName(ByVal operType As TOperType)
        Try
            operationName = CommonModule.GetOperationName(operType)
        Catch ex As Exception
            operationName = " "
        End Try
    End Sub

    ''' <summary>
    ''' Object of one stored payment, read by its ID. This must run before that payment row is
    ''' deleted, so DeleteRecord and SaveInCashBook call it first. A failing query or conversion
    ''' yields 1.
    ''' </summary>
    Private Function GetObjectID(ByVal paymentID As Integer) As Integer
        Dim myObjID As Integer
        Try
            myObjID = CInt(DbApplication.ExecuteScalar("SELECT objectID FROM payments WHERE ID = ?", paymentID))
        Catch ex As Exception
            myObjID = 1
        End Try
        Return myObjID
    End Function

    ''' <summary>
    ''' Object of a whole document. GROUP BY collapses the operation lines to their distinct object
    ''' IDs and ExecuteScalar takes the first one; a failing query or conversion yields 1.
    ''' </summary>
    Private Function GetObjectID(ByVal acct As Long, ByVal operType As TOperType) As Integer
        Dim sql As String = " "
        Dim myObjID As Integer
        Try
            sql = "SELECT ObjectID FROM operations WHERE Acct = ? AND Opertype = ? GROUP BY ObjectID "
            myObjID = CInt(DbApplication.ExecuteScalar(sql, acct, CInt(operType)))
        Catch ex As Exception
            myObjID = 1
        End Try
        Return myObjID
    End Function



    ''' <summary>
    ''' The flag is raised before the query, so it is True whether or not the days could be read.
    ''' </summary>
    Private Sub GetPaymentDays(ByVal partnerID As Integer)
        Try
            paymentDaysFlag = True
            paymentDays = CInt(dbReplication.ExecuteScalar("SELECT PaymentDays FROM partners WHERE ID =  ?", partnerID))
        Catch ex As Exception
            paymentDays = 0
        End Try
    End Sub

    ''' <summary>
    ''' Loads every stored row of one document. Ordering by Mode first puts the dues (-1) before the
    ''' payments (1). Row 0 is therefore a due of the document, which AddAdvancePayment,
    ''' DeletePayment and the receipt code rely on.
    ''' </summary>
    Private Sub FillPaymentTable(ByVal acct As Long, ByVal operType As TOperType, ByVal partnerID As Integer)
        Dim dtSource As New DataSet
        Dim sql As String

        ' CONVERT style 104 turns the end date into dd.mm.yyyy text, which fills the string
        ' EndDate column directly.
        sql = "  " & _
                "SELECT payments.ID AS PaymentID, Acct, Opertype, PartnerID, Qtty, Mode, [Sign], CONVERT(char, EndDate, 104) AS EndDate, Type, payments.Date AS CurrentDate, TransactionNumber, pt.Name AS PaymentTypeName " & _
                "FROM payments, paymenttypes pt " & _
                "WHERE pt.ID = payments.Type AND Acct = ? AND OperType = ? " & _
                "ORDER BY payments.Mode, payments.Date, payments.ID"

        dtSource = dbReplication.ExecuteDataset(sql, "payments", acct, CInt(operType))
        For Each dr As DataRow In dtSource.Tables("payments").Rows
            Dim currentPayment As New Payment
            currentPayment.ID = CInt(dr("PaymentID"))
            currentPayment.Acct = CLng(dr("Acct"))
            currentPayment.OperType = CType(CInt(dr("OperType")), TOperType)
            ' PartnerID is taken from the argument rather than from the row, so every loaded row
            ' shows the partner this instance was built for.
            currentPayment.PartnerID = partnerID
            currentPayment.PaymentDate = CDate(dr("CurrentDate"))
            currentPayment.EndDate = dr("EndDate").ToString.Trim
            currentPayment.PaymentMode = CType(CInt(dr("Mode")), PaymentMode)
            currentPayment.PaymentSign = CInt(dr("Sign"))
            currentPayment.PaymentTypeID = CInt(dr("Type"))
            currentPayment.PaymentTypeName = CStr(dr("PaymentTypeName"))
            currentPayment.DebtSum = CDbl(dr("Qtty"))
            ' PaidSum and DebtSum both get the stored quantity because AddNew picks one or the
            ' other by mode.
            currentPayment.PaidSum = currentPayment.DebtSum
            currentPayment.TransactionNumber = dr("TransactionNumber").ToString

            AddNew(currentPayment)
        Next

        dtSource.Dispose()
        ' Accepting here marks every loaded row Unchanged, so CommitChanges won't insert them
        ' again.
        m_paymentTable.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Multi-document loader. It either takes the given document list or, when the list is empty,
    ''' discovers the partner's documents that still have an open balance, then loads each
    ''' document's rows in the same shape as the single-document version.
    ''' </summary>
    Private Sub FillPaymentTable(ByVal operType As TOperType, ByVal partnerID As Integer, ByVal docs As List(Of DocumentData))
        Dim sql As String = ""
        Dim dtSource As New DataTable
        Dim dtPayments As New DataTable

        ' The remaining balance per document is the negated sum of Qtty * Mode. For example, a due
        ' of 100 (Mode -1) and a payment of 60 (Mode 1) give -100 + 60 = -40 and Remaining 40. The
        ' HAVING clause drops documents whose net is within 0.01 of zero, such as one fully paid
        ' 100 against 100.
        If docs Is Nothing OrElse docs.Count = 0 Then
            sql = " " & _
                  "SELECT Acct, Opertype, SUM(Qtty * Mode * -1) AS [Remaining] " & _
                  "FROM payments " & _
                  "WHERE partnerID = ? "
            ' In MultipleDocuments mode the current operation type chooses which document types
            ' are gathered together. Deduction mode takes every type except advance payments.
            Select Case payMode
                Case CalculationMode.MultipleDocuments
                    Select Case operType
                        Case TOperType.Sale, TOperType.ConsignationAccounting
                            sql = sql & " AND Opertype IN (2, 16)"
                        Case TOperType.Delivery, TOperType.ReceiveConsignationAccounting
                            sql = sql & " AND Opertype IN (" & TOperType.Delivery & ", " & TOperType.ReceiveConsignationAccounting & ")"
                        Case Else
                            sql = sql & " AND Opertype = " & CInt(operType).ToString()
                    End Select

                Case CalculationMode.Deduction
                    sql = sql & " AND Opertype <> " & TOperType.AdvancePayment
            End Select
            ' When the configuration reports a nonzero object ID, only that object's payments are
            ' considered; the value is appended to the SQL text rather than passed as a parameter.
            If Config.GetObjectID(DbApplication, True) <> 0 Then
                sql = sql & " AND ObjectID = " & Config.GetObjectID(DbApplication, True)
            End If
            sql = sql & " GROUP BY Acct, OperType" & _
                  " HAVING(Sum(Qtty * Mode) <= -0.01 Or Sum(Qtty * Mode) >= 0.01)" & _
                  " ORDER By [Acct]"

            dtSource = dbReplication.ExecuteDataset(sql, "accts", partnerID).Tables(0)
            ' The list built here becomes m_DocData, so printing finds the documents.
            docs = New List(Of DocumentData)
            For Each dr As DataRow In dtSource.Rows
                Dim doc As New DocumentData
                doc.DocNo = CInt(dr("Acct"))
                doc.OperType = CType(CInt(dr("OperType")), TOperType)
                doc.PartnerID = partnerID
                docs.Add(doc)
            Next
            ' The discovered list replaces m_DocData, so PrintDocument later iterates over the
            ' same documents that were loaded.
            m_DocData = docs
        End If
        For Each doc In docs
            sql = "  " & _
                    "SELECT payments.ID AS PaymentID, Acct, Opertype, PartnerID, Qtty, [Sign], Mode, pt.Name AS PaymentTypeName, CONVERT(char, EndDate, 104) AS EndDate, Type, payments.Date AS CurrentDate, TransactionNumber " & _
                    "FROM payments, paymenttypes pt " & _
                    "WHERE pt.ID = payments.Type AND Acct = ? AND OperType = ? " & _
                    "ORDER BY payments.Mode, payments.Date, payments.ID"
            dtPayments = dbReplication.ExecuteDataset(sql, "payments", doc.DocNo, CInt(doc.OperType)).Tables(0)

            For Each dr As DataRow In dtPayments.Rows
                Dim currentPayment As New Payment
                currentPayment.ID = CInt(dr("PaymentID"))
                currentPayment.Acct = CLng(dr("Acct"))
                currentPayment.OperType = CType(CInt(dr("OperType")), TOperType)
                ' Unlike the single-document loader, PartnerID comes from each stored row here.
                currentPayment.PartnerID = CInt(dr("PartnerID"))
                currentPayment.PaymentDate = CDate(dr("CurrentDate"))
                currentPayment.EndDate = dr("EndDate").ToString.Trim
                currentPayment.PaymentMode = CType(CInt(dr("Mode")), PaymentMode)
                currentPayment.PaymentSign = CInt(dr("Sign"))
                currentPayment.PaymentTypeID = CInt(dr("Type"))
                currentPayment.PaymentTypeName = CStr(dr("PaymentTypeName"))
                currentPayment.DebtSum = CDbl(dr("Qtty"))
                currentPayment.PaidSum = currentPayment.DebtSum
                currentPayment.TransactionNumber = dr("TransactionNumber").ToString
                AddNew(currentPayment)

            Next

        Next

        dtSource.Dispose()
        dtPayments.Dispose()
        ' Accepts the loaded rows so that only rows added afterwards count as changes.
        m_paymentTable.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Appends a row and fills it from a Payment. The row stays in the Added state until
    ''' AcceptChanges. For a due, the Acct, OperType, PartnerID and EndDate column defaults are also
    ''' moved to that due, so a later blank AddNew() row belongs to the most recently added due.
    ''' OperName, PartnerName, IsVeryUsed and PaymentDays are not set and keep their defaults.
    ''' </summary>
    Private Sub AddNew(ByVal xPayment As Payment)
        m_paymentTable.Rows.Add(m_paymentTable.NewRow)
        Dim newRID As Integer = m_paymentTable.Rows.Count - 1

        If xPayment.PaymentMode = PaymentMode.Due Then
            m_paymentTable.Columns("Acct").DefaultValue = xPayment.Acct
            m_paymentTable.Columns("OperType").DefaultValue = xPayment.OperType
            m_paymentTable.Columns("PartnerID").DefaultValue = xPayment.PartnerID
            m_paymentTable.Columns("EndDate").DefaultValue = xPayment.EndDate
        End If

        m_paymentTable.Rows(newRID)("ID") = xPayment.ID
        m_paymentTable.Rows(newRID)("Acct") = xPayment.Acct
        m_paymentTable.Rows(newRID)("OperType") = xPayment.OperType
        m_paymentTable.Rows(newRID)("PartnerID") = xPayment.PartnerID
        m_paymentTable.Rows(newRID)("CurrentDate") = xPayment.PaymentDate.ToShortDateString
        m_paymentTable.Rows(newRID)("EndDate") = xPayment.EndDate
        m_paymentTable.Rows(newRID)("Mode") = xPayment.PaymentMode
        m_paymentTable.Rows(newRID)("Sign") = xPayment.PaymentSign
        m_paymentTable.Rows(newRID)("Type") = xPayment.PaymentTypeID
        m_paymentTable.Rows(newRID)("PayType") = xPayment.PaymentTypeName
        ' A payment row stores PaidSum and a due row stores DebtSum in the same Qtty column, with
        ' a localized mode label alongside.
        If xPayment.PaymentMode = PaymentMode.Payment Then
            m_paymentTable.Rows(newRID)("Qtty") = xPayment.PaidSum
            m_paymentTable.Rows(newRID)("ModeName") = Dictionary.GetResource("strPayment")
        Else
            m_paymentTable.Rows(newRID)("Qtty") = xPayment.DebtSum
            m_paymentTable.Rows(newRID)("ModeName") = Dictionary.GetResource("strDue")
        End If
        m_paymentTable.Rows(newRID)("TransactionNumber") = xPayment.TransactionNumber
    End Sub

    ''' <summary>
    ''' Builds the table schema and its defaults; it must run after the partner and operation
    ''' lookups because it copies their results. The defaults make a blank row a payment (Mode 1)
    ''' with Sign 1, the statusBarTag date as both current and end date, and Qtty 0.
    ''' </summary>
    Private Sub InitPaymentTable()
        m_paymentTable.Columns.Add("ID", GetType(Integer))
        m_paymentTable.Columns("ID").DefaultValue = 0

        m_paymentTable.Columns.Add("Acct", GetType(Long))
        m_paymentTable.Columns("Acct").DefaultValue = 0

        m_paymentTable.Columns.Add("OperType", GetType(Integer))
        m_paymentTable.Columns("OperType").DefaultValue = 0

        m_paymentTable.Columns.Add("OperName", GetType(String))
        m_paymentTable.Columns("OperName").DefaultValue = operationName

        m_paymentTable.Columns.Add("PartnerID", GetType(Integer))
        m_paymentTable.Columns("PartnerID").DefaultValue = 0

        m_paymentTable.Columns.Add("PartnerName", GetType(String))
        m_paymentTable.Columns("PartnerName").DefaultValue = partnerName

        m_paymentTable.Columns.Add("IsVeryUsed", GetType(Integer))
        m_paymentTable.Columns("IsVeryUsed").DefaultValue = isVeryUsePartnerFlag

        m_paymentTable.Columns.Add("CurrentDate", GetType(Date))

        m_paymentTable.Columns("CurrentDate").DefaultValue = statusBarTag

        m_paymentTable.Columns.Add("EndDate", GetType(String))
        m_paymentTable.Columns("EndDate").DefaultValue = statusBarTag.ToShortDateString

        m_paymentTable.Columns.Add("Sign", GetType(Integer))
        m_paymentTable.Columns("Sign").DefaultValue = 1

        m_paymentTable.Columns.Add("Mode", GetType(Integer))
        m_paymentTable.Columns("Mode").DefaultValue = 1

        m_paymentTable.Columns.Add("ModeName", GetType(String))
        m_paymentTable.Columns("ModeName").DefaultValue = Dictionary.GetResource("strPayment")

        m_paymentTable.Columns.Add("Type", GetType(Integer))
        ' The default payment type is cash when cash payments are allowed or the operation is not
        ' Sale, ConsignationAccounting or Refund; otherwise it is bank. The same condition drives
        ' the PayType label below and GetPaymentMethods.
        m_paymentTable.Columns("Type").DefaultValue = If( _
            m_config.IsPaymentCashAllowed OrElse
            (operType <> TOperType.Sale AndAlso _
             operType <> TOperType.ConsignationAccounting AndAlso _
             operType <> TOperType.Refund), _
             CInt(TPaymentType.CASH), _
             CInt(TPaymentType.bank))

        m_paymentTable.Columns.Add("PayType", GetType(String))
        m_paymentTable.Columns("PayType").DefaultValue = If( _
            m_config.IsPaymentCashAllowed OrElse
            (operType <> TOperType.Sale AndAlso _
             operType <> TOperType.ConsignationAccounting AndAlso _
             operType <> TOperType.Refund), _
             Dictionary.GetResource("strPaymentTypeCash"), _
             Dictionary.GetResource("strPaymentTypeBank"))

        m_paymentTable.Columns.Add("Qtty", GetType(Double))
        m_paymentTable.Columns("Qtty").DefaultValue = 0

        m_paymentTable.Columns.Add("TransactionNumber", GetType(String))
        ' Default transaction number depends on the configured country.
        m_paymentTable.Columns("TransactionNumber").DefaultValue = GetTransactionNumberDefaultValue()

        m_paymentTable.Columns.Add("PaymentDays", GetType(Int32))
        m_paymentTable.Columns("PaymentDays").DefaultValue = paymentDays
    End Sub

    ''' <summary>
    ''' Returns "1" for Bolivia and a single space for every other country.
    ''' </summary>
    Private Function GetTransactionNumberDefaultValue() As String
        'Temporary until locallization rewrite
        If Config.Country = TCountry.BOLIVIA Then
            Return "1"
        Else
            Return " "
        End If
    End Function

#Region "Database Actions "

    ''' <summary>
    ''' Inserts one Added row. A NULL quantity is first written back as 0. The stored Sign comes
    ''' from the row's operation type, and a cash book entry is written only when the INSERT reports
    ''' at least one affected row.
    ''' </summary>
    Private Sub AddRecord(ByVal PaymentRow As DataRow)
        Dim sql As String = String.Empty
        Dim prm() As Object
        Dim PaidSum As Double
        Dim PaymentDocType As TOperType = CType(CInt(PaymentRow("Opertype")), TOperType)

        PaymentRow("Qtty") = CDbl(IIf(IsDBNull(PaymentRow("Qtty")), 0, PaymentRow("Qtty")))


        ' Rows with zero quantity are skipped unless they are dues of something other than an
        ' advance payment; for example, a zero payment or a zero advance due is never stored,
        ' while a zero due of a sale is.
        If CDbl(PaymentRow("Qtty")) = 0 And (CInt(PaymentRow("Mode")) <> -1 Or PaymentDocType = TOperType.AdvancePayment) Then Exit Sub
        Dim sign As Integer = GetPaymentSign(PaymentDocType)
        PaidSum = MIRound(CDbl(PaymentRow("Qtty")), 2)
        ' An advance-payment amount takes the sign of the operation being paid; for example, 50
        ' applied inside a Delivery (sign -1) is stored as -50.
        If PaymentDocType = TOperType.AdvancePayment Then PaidSum *= GetPaymentSign(OperationType)

        ' With several documents, the object ID is looked up for each row's document instead of
        ' using the constructor's value.
        If payMode <> CalculationMode.SingleDocument Then
            _objectID = GetObjectID(CLng(PaymentRow("Acct")), PaymentDocType)
        End If
        ' The checks compare the payment method of the row's type with 0 and 10, and they rewrite
        ' the row's Type ID to 1 or to 10 when the method falls outside that range.
        If GetPaymentMethod(CInt(PaymentRow("Type"))) < 0 Then
            PaymentRow("Type") = 1
        End If
        If GetPaymentMethod(CInt(PaymentRow("Type"))) > 10 Then
            PaymentRow("Type") = 10
        End If

        sql = " " & _
                "INSERT INTO payments " & _
                "( Acct, OperType, PartnerID, [Date], EndDate, [Mode], [Type],  Qtty, TransactionNumber, UserID, ObjectID, [Sign], UserRealTime) " & _
                "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"

        ' Dates come from the row's CurrentDate and EndDate, while the quantity is the rounded and
        ' possibly re-signed PaidSum, not the raw column value.
        prm = New Object() {PaymentRow("Acct"), _
                            CInt(PaymentDocType), _
                            PaymentRow("PartnerID"), _
                            CDate(PaymentRow("CurrentDate")), _
                            CDate(PaymentRow("EndDate")), _
                            PaymentRow("Mode"), _
                            PaymentRow("Type"), _
                            PaidSum, _
                            PaymentRow("TransactionNumber"), _
                            _operatorID, _objectID, sign}

        If DbApplication.ExecuteNonQuery(sql, prm) > 0 Then
            SaveInCashBook(PaymentRow, False, 0, PaymentAction.Insert)
        End If
    End Sub


    ''' <summary>
    ''' Updates one Modified row and then adjusts the cash book by the change. The stored quantity
    ''' and type are read before the UPDATE because the cash book needs the old values. If the
    ''' payment ID is not found, reading Rows(0) throws.
    ''' </summary>
    Private Sub ModifyRecord(ByVal PaymentRow As DataRow)
        Dim sql As String = String.Empty
        Dim prm() As Object
        Dim pts As New PaymentTypes(DbApplication, dbReplication)
        Dim oldQuantity As Double
        Dim PaidSum As Double
        Dim dqty As DataSet
        Dim oldGroupType As New PaymentTypeStruct
        Dim newGroupType As PaymentTypeStruct
        dqty = DbApplication.ExecuteDataset("SELECT qtty, type FROM payments WHERE ID = ?", CLng(PaymentRow("ID")))
        newGroupType = pts.GetPaymentTypeByID(CInt(PaymentRow("Type")))
        PaidSum = MIRound(CDbl(PaymentRow("Qtty")), 2)
        oldQuantity = CDbl(dqty.Tables(0).Rows(0)("qtty"))
        oldGroupType = pts.GetPaymentTypeByID(CInt(dqty.Tables(0).Rows(0)("type")))

        sql = " " & _
                "UPDATE payments SET " & _
                " Acct = ?, OperType = ?, [Date] = ?, " & _
                " EndDate = ?, [Mode] = ?, [Type] = ?, [Qtty] = ?, TransactionNumber = ?, " & _
                " UserID = ?, UserRealTime = GETDATE() " & _
                "WHERE ID = ? "
        prm = New Object() {PaymentRow("Acct"), _
                            PaymentRow("Opertype"), _
                            CDate(PaymentRow("CurrentDate")), _
                            CDate(PaymentRow("EndDate")), _
                            PaymentRow("Mode"), _
                            PaymentRow("Type"), _
                            MIRound(CDbl(PaymentRow("Qtty")), 2), _
                            PaymentRow("TransactionNumber"), _
                            m_config.ActiveUserID, _
                            CLng(PaymentRow("ID"))}
        ' PartnerID and ObjectID are then rewritten for every row of the same document, so all
        ' payments of an Acct/OperType pair stay on one partner and one object.
        DbApplication.ExecuteNonQuery(sql, prm)
        sql = "UPDATE payments SET PartnerID = ? WHERE OperType = ? AND Acct = ?"
        prm = New Object() {CInt(PaymentRow("PartnerID")), PaymentRow("OperType"), PaymentRow("Acct")}
        DbApplication.ExecuteNonQuery(sql, prm)
        ' The object is looked up again in the multi-document modes, or when no object ID is
        ' known.
        If payMode <> CalculationMode.SingleDocument OrElse _objectID = 0 Then
            _objectID = GetObjectID(CLng(PaymentRow("Acct")), CType(CInt(PaymentRow("Opertype")), TOperType))
        End If
        sql = "UPDATE payments SET ObjectID = ? WHERE OperType = ? AND Acct = ?"
        prm = New Object() {_objectID, PaymentRow("OperType"), PaymentRow("Acct")}
        DbApplication.ExecuteNonQuery(sql, prm)
        ' Cash, electronic points and vouchers count as cash for the cash book.
        Dim oldHasCash As Boolean = oldGroupType.PaymentMethod = TPaymentType.CASH OrElse oldGroupType.PaymentMethod = TPaymentType.electronicPoints OrElse oldGroupType.PaymentMethod = TPaymentType.voucher
        Dim newHasCash As Boolean = newGroupType.PaymentMethod = TPaymentType.CASH OrElse newGroupType.PaymentMethod = TPaymentType.electronicPoints OrElse newGroupType.PaymentMethod = TPaymentType.voucher
        ' Cash book adjustment by case, for an old 80 and a new 100: cash to cash writes +20,
        ' non-cash to cash writes +100, cash to non-cash writes -80, and non-cash to non-cash
        ' writes nothing.
        If oldHasCash Then
            If newHasCash Then
                SaveInCashBook(PaymentRow, True, (PaidSum - oldQuantity), PaymentAction.Update)
            End If
        Else
            If newHasCash Then
                SaveInCashBook(PaymentRow, True, PaidSum, PaymentAction.Update)
            End If
        End If
        If (oldHasCash AndAlso Not newHasCash) Then
            SaveInCashBook(PaymentRow, True, oldQuantity * -1, PaymentAction.Update)
        End If

    End Sub

    ''' <summary>
    ''' Reverses the cash book entry and then deletes one payment. CommitChangesInternal calls it
    ''' when an edited payment row drops to zero. The object ID is read while the payment still
    ''' exists.
    ''' </summary>
    Private Sub DeleteRecord(ByVal PaymentRow As DataRow)
        Dim groupType As TPaymentType
        Dim payTypes As New PaymentTypes(DbApplication, dbReplication)
        groupType = payTypes.GetPaymentMethodByID((CInt(PaymentRow("Type"))))
        Dim paymentTypeName As String = PaymentRow("PayType").ToString
        Dim objectId As Integer = GetObjectID(CInt(PaymentRow("ID")))

        Select Case CType(CInt(PaymentRow("Opertype")), TOperType)
            Case TOperType.Delivery, TOperType.Sale, TOperType.TradeShop, TOperType.ConsignationAccounting, _
                TOperType.DebitNote, TOperType.CreditNote, TOperType.Refund, TOperType.otCashOutOffice, _
                TOperType.otCashInOffice, TOperType.ReceiveConsignationAccounting
                Select Case groupType
                    Case TPaymentType.CASH, TPaymentType.electronicPoints, TPaymentType.voucher
                        ' Uses the Original version of Qtty, which is the value loaded from the
                        ' database; a stored 40 edited to 0 writes -40 dated statusBarTag.
                        Dim book As New CashBook(DbApplication, dbReplication, m_config, CType(CInt(PaymentRow("Opertype")), TOperType), CLng(PaymentRow("Acct")), statusBarTag.ToShortDateString, CDbl(PaymentRow("Qtty", DataRowVersion.Original)) * -1, objectId, PaymentAction.Delete)
                        book.Save()
                End Select
        End Select


        Dim sql As String = "DELETE FROM payments WHERE ID = ? "
        DbApplication.ExecuteNonQuery(sql, CLng(PaymentRow("ID")))
    End Sub

    ''' <summary>
    ''' Writes cash book entries for a payment row. The main branch runs for a payment (Mode 1) with
    ''' a nonzero amount that is either new or part of an update, and it always runs for a delete.
    ''' The amount is the explicit profit when hasProfit is set, otherwise the row's Qtty.
    ''' </summary>
    Private Sub SaveInCashBook(ByVal PaymentRow As DataRow, Optional ByVal hasProfit As Boolean = False, Optional ByVal profit As Double = 0, Optional ByVal action As PaymentAction = PaymentAction.Insert)
        Dim payTypes As New PaymentTypes(DbApplication, dbReplication)
        Dim groupType As TPaymentType
        Dim paymentTypeName As String
        If CInt(PaymentRow("Mode")) = 1 AndAlso _
            (If(hasProfit, profit, CDbl(PaymentRow("Qtty"))) <> 0 AndAlso _
             (PaymentRow.RowState = DataRowState.Added OrElse action <> PaymentAction.Insert)) OrElse _
           action = PaymentAction.Delete Then
            groupType = payTypes.GetPaymentMethodByID(CInt(PaymentRow("Type")))
            paymentTypeName = PaymentRow("PayType").ToString
            ' Updates and deletes always pass through, because ModifyRecord has already decided
            ' whether cash is involved. Inserts pass only for cash-like types.
            If action = PaymentAction.Update OrElse _
                groupType = TPaymentType.CASH OrElse _
                groupType = TPaymentType.electronicPoints OrElse _
                groupType = TPaymentType.voucher OrElse _
                action = PaymentAction.Delete Then
                Dim acct As Long = CLng(PaymentRow("Acct"))
                Dim currentOperType As TOperType = CType(CInt(PaymentRow("Opertype")), TOperType)
                ' Only the listed operation types are written to the cash book; any other type
                ' leaves it untouched.
                Select Case currentOperType
                    Case TOperType.Delivery, TOperType.Sale, TOperType.TradeShop, TOperType.ConsignationAccounting, _
                         TOperType.DebitNote, TOperType.CreditNote, TOperType.Refund, TOperType.otCashOutOffice, _
                         TOperType.otCashInOffice, TOperType.ReceiveConsignationAccounting
                    Case Else
                        Exit Sub
                End Select

                Dim operationDate As String = CDate(PaymentRow("CurrentDate")).ToShortDateString
                Dim objectId As Integer
                ' For a delete, the amount is rebuilt from the whole table as the negated sum of
                ' all cash-like payment rows. For example, cash 30 plus card 20 gives -30. A zero
                ' sum writes nothing.
                If action = PaymentAction.Delete Then
                    objectId = GetObjectID(CInt(PaymentRow("ID")))
                    hasProfit = True
                    profit = 0
                    For Each paym As DataRow In m_paymentTable.Rows
                        groupType = payTypes.GetPaymentMethodByID(CInt(paym("Type")))
                        paymentTypeName = paym("PayType").ToString
                        If groupType <> TPaymentType.CASH _
                           AndAlso groupType <> TPaymentType.electronicPoints _
                           AndAlso groupType <> TPaymentType.voucher Then
                            Continue For
                        End If
                        If CDbl(paym("Mode")) = CDbl(PaymentMode.Payment) Then
                            profit += CDbl(paym("Qtty"))
                        End If
                    Next
                    If profit = 0 Then
                        Exit Sub

                    End If
                    operationDate = statusBarTag.ToShortDateString
                    profit *= -1

                Else
                    objectId = GetObjectID(acct, currentOperType)
                End If
                Dim sl As New CashBook(DbApplication, dbReplication, m_config, currentOperType, acct, operationDate, If(hasProfit, profit, CDbl(PaymentRow("Qtty"))), objectId, action)
                sl.Save()
            End If
        Else
            ' An advance-payment due paid in cash is written straight into the cashbook table with
            ' the negated quantity. The description and object come from the document in row 0,
            ' which the loaders' ordering makes the paid document, and the sign comes from the
            ' current operation.
            If CInt(PaymentRow("OperType")) = TOperType.AdvancePayment AndAlso CInt(PaymentRow("Mode")) = -1 Then
                groupType = payTypes.GetPaymentMethodByID(CInt(PaymentRow("Type")))
                If groupType = TPaymentType.CASH Then
                    Dim currentAcct As Long = CLng(PaymentRow("Acct"))
                    Dim currentOperType As TOperType = CType(CInt(m_paymentTable.Rows(0)("OperType")), TOperType)

                    Dim sql As String
                    Dim prm() As Object
                    Dim environmentSign As Integer = GetPaymentSign(OperationType)

                    sql = _
                        "INSERT INTO cashbook ([Date], [Desc], OperType, Sign, Profit, ObjectID, UserID, UserRealTime) " & _
                        "VALUES (?, ?, ?, ?, ?, ?, ?, GETDATE())"
                    prm = New Object() {CDate(PaymentRow("CurrentDate")), _
                                        Dictionary.GetResource("strAdvancePayment") & " - " & GetDescription(currentOperType, currentAcct), _
                                        Math.Abs(10), _
                                        environmentSign, _
                                        -CDbl(PaymentRow("Qtty")), _
                                        GetObjectID(currentAcct, currentOperType), _
                                        m_config.ActiveUserID}
                    DbApplication.ExecuteNonQuery(sql, prm)
                End If
            End If
        End If
    End Sub


#End Region 'Database actions


    ''' <summary>
    ''' Sign stored with each payment: -1 for Delivery, CreditNote, Refund, otCashOutOffice and
    ''' ReceiveConsignationAccounting, 1 for the second listed group, and 0 for any other type.
    ''' </summary>
    Private Function GetPaymentSign(ByVal operType As TOperType) As Integer
        Select Case operType
            Case TOperType.Delivery, TOperType.CreditNote, TOperType.Refund, TOperType.otCashOutOffice, _
                 TOperType.ReceiveConsignationAccounting
                Return -1
            Case TOperType.Sale, TOperType.Revision, TOperType.ConsignationAccounting, TOperType.DebitNote, _
                 TOperType.AdvancePayment, TOperType.otCashInOffice
                Return 1
            Case Else
                Return 0
        End Select

    End Function

    ''' <summary>
    ''' Spreads remainingAmount over the due documents in the view's order. For each due, the
    ''' document's balance is its due quantities minus its payment quantities (absolute values),
    ''' taken over a copy of the view filtered by Acct. Each positive balance gets a payment of the
    ''' smaller of the balance and what is left, and the ByRef amount is reduced accordingly. For
    ''' example, 150 over balances 100 and 80 pays 100, then 50, and leaves 0.
    ''' </summary>
    Private Sub AddPaymentRows(ByVal dvPayments As DataView, ByRef remainingAmount As Double, ByVal paymentTypeID As Integer)
        Dim dvAcct As DataView
        Dim docDueAmount As Double
        Dim newPayment As Payment
        Dim loopEnded As Boolean

        For Each drv As DataRowView In dvPayments
            If CInt(drv("Mode")) = CInt(PaymentMode.Due) Then
                dvAcct = New DataView(dvPayments.ToTable)
                dvAcct.RowFilter = _
                    String.Format("Acct = " & CLng(drv("Acct")))

                docDueAmount = 0
                For Each drvAcct As DataRowView In dvAcct
                    If CInt(drvAcct("Mode")) = CInt(PaymentMode.Due) Then
                        docDueAmount += Math.Abs(CDbl(drvAcct("Qtty")))
                    Else
                        docDueAmount -= Math.Abs(CDbl(drvAcct("Qtty")))
                    End If
                Next
                docDueAmount = MIRound(docDueAmount, 2)

                If docDueAmount > 0 Then
                    newPayment = Nothing

                    newPayment.ID = 0
                    newPayment.Acct = CLng(drv("Acct"))
                    newPayment.OperType = CType(CInt(drv("Opertype")), TOperType)
                    newPayment.PartnerID = CInt(drv("PartnerID"))
                    ' if you trust the payment date query the database, else you can take advantage of the actual date
                    newPayment.PaymentDate = statusBarTag
                    newPayment.PaymentMode = PaymentMode.Payment
                    newPayment.PaymentTypeID = paymentTypeID
                    newPayment.EndDate = drv("EndDate").ToString
                    newPayment.DebtSum = 0
                    newPayment.TransactionNumber = " "

                    If docDueAmount <= remainingAmount Then
                        newPayment.PaidSum = docDueAmount
                        remainingAmount = remainingAmount - docDueAmount
                    Else
                        newPayment.PaidSum = remainingAmount
                        remainingAmount = 0
                        loopEnded = True
                    End If

                    AddNew(newPayment)
                    remainingAmount = MIRound(remainingAmount, 2)

                    ' The method returns as soon as the amount runs out, so later documents get no
                    ' row.
                    If loopEnded Then Exit Sub
                End If
                dvAcct.Dispose()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Spreads a paid amount over the documents in table order. Iterating a copy keeps the rows
    ''' appended by AddNew out of the loop. For each due row, the document's balance is computed
    ''' over a filtered DefaultView, and a payment of the smaller of the balance and what remains is
    ''' added. For example, 150 over balances 100 and 80 pays 100, then 50.
    ''' </summary>
    Public Sub ApportionPaidAmount(ByVal paidAmount As Double, ByVal payTypeID As Integer)
        Dim docTable As DataTable
        Dim docDueAmount As Double
        Dim newPayment As Payment

        docTable = m_paymentTable.Copy
        docDueAmount = 0

        newPayment = Nothing
        Dim rowid As Integer = 0
        ' Loop only on values this way!! 
        ' - it must apportion all the delta in the last row 
        ' - if the deducted amount is negative it doesn't make sense to iterate the loop - only this way
        For Each drCurrent As DataRow In docTable.Rows
            rowid += 1
            ' A zero or negative amount ends the loop at once, so nothing is added.
            If paidAmount <= 0 Then Exit For
            If CInt(drCurrent("Mode")) = CInt(PaymentMode.Due) Then
                m_paymentTable.DefaultView.RowFilter = "Acct=" & CLng(drCurrent("Acct")).ToString
                docDueAmount = 0
                For Each drDoc As DataRow In m_paymentTable.DefaultView.ToTable().Rows
                    If CInt(drDoc("Mode")) = CInt(PaymentMode.Due) Then
                        docDueAmount += CDbl(drDoc("Qtty"))
                    Else
                        docDueAmount -= CDbl(drDoc("Qtty"))
                    End If
                Next
                docDueAmount = MIRound(docDueAmount, 2)

                If docDueAmount <> 0 Then
                    ' The view is narrowed to the document's due rows so that Item(0) supplies the
                    ' account, type, partner and end date for the new payment.
                    m_paymentTable.DefaultView.RowFilter = "Acct=" & CLng(drCurrent("Acct")).ToString & " AND Mode=-1"

                    newPayment = Nothing
                    newPayment.ID = 0
                    newPayment.Acct = CLng(m_paymentTable.DefaultView.Item(0)("Acct"))
                    newPayment.OperType = CType(CInt(m_paymentTable.DefaultView.Item(0)("Opertype")), TOperType)
                    newPayment.PartnerID = CInt(m_paymentTable.DefaultView.Item(0)("PartnerID"))
                    newPayment.PaymentDate = statusBarTag
                    newPayment.PaymentMode = PaymentMode.Payment
                    newPayment.PaymentTypeID = payTypeID
                    newPayment.EndDate = m_paymentTable.DefaultView.Item(0)("EndDate").ToString
                    newPayment.DebtSum = 0
                    newPayment.TransactionNumber = " "
                    If docDueAmount <= paidAmount Then
                        newPayment.PaidSum = docDueAmount
                        paidAmount -= docDueAmount
                    Else
                        newPayment.PaidSum = paidAmount
                        paidAmount = 0
                    End If
                    m_paymentTable.DefaultView.RowFilter = ""
                    AddNew(newPayment)
                    paidAmount = MIRound(paidAmount, 2)
                End If
            End If
            ' On the copy's last row, any money left is added as one more payment on the last
            ' document handled. For example, 200 over 100 and 80 ends with an extra row of 20.
            If rowid = docTable.Rows.Count And paidAmount > 0 Then
                newPayment.PaidSum = paidAmount
                AddNew(newPayment)
            End If
        Next

        docTable.Dispose()
    End Sub

    ''' <summary>
    ''' Deduction in two phases. First, every document with sign sgn gets a payment equal to its
    ''' full balance, and those balances are summed into overPayment; a negative total becomes the
    ''' positive overpayment and anything else becomes 0. Then documents with the opposite sign are
    ''' offset, up to debtAmount minus paidAmount, and any remainder is added to the caller's
    ''' overPayment.
    ''' </summary>
    Public Sub ApportionDeductedAmount(ByVal debtAmount As Double, ByVal paidAmount As Double, ByVal paymentTypeID As Integer, ByVal sgn As Integer, ByRef overPayment As Double)
        Dim dvDoc As DataView
        Dim dvDue As DataView
        Dim overPaidRow0Difference As Double
        Dim docDueAmount, amountToPay As Double
        Dim newPayment As Payment
        Dim totalAmountToPay As Double
        Dim loopEnded As Boolean

        dvDoc = New DataView(m_paymentTable)
        dvDoc.RowFilter = "Sign = " & sgn

        'Calculate new paid amounts
        For Each drvDoc As DataRowView In dvDoc
            If CInt(drvDoc("Mode")) = CInt(PaymentMode.Due) Then
                dvDue = New DataView(dvDoc.ToTable)
                dvDue.RowFilter = _
                    "OperType = " & CInt(drvDoc("OperType")) & _
                    " AND Acct = " & CLng(drvDoc("Acct"))

                docDueAmount = 0
                For Each drvDue As DataRowView In dvDue
                    If CInt(drvDue("Mode")) = CInt(PaymentMode.Due) Then
                        docDueAmount += CDbl(drvDue("Qtty"))
                    Else
                        docDueAmount -= CDbl(drvDue("Qtty"))
                    End If
                Next
                docDueAmount = MIRound(docDueAmount, 2)
                ' overPayment is ByRef and accumulates on top of whatever the caller passed in.
                overPayment += docDueAmount

                newPayment = Nothing
                newPayment.ID = 0
                newPayment.Acct = CLng(drvDoc("Acct"))
                newPayment.OperType = CType(CInt(drvDoc("Opertype")), TOperType)
                newPayment.PartnerID = CInt(drvDoc("PartnerID"))
                ' if you trust the payment date query the database, else you can take advantage of the actual date
                newPayment.PaymentDate = statusBarTag
                newPayment.PaymentMode = PaymentMode.Payment
                newPayment.PaymentTypeID = paymentTypeID
                newPayment.EndDate = drvDoc("EndDate").ToString
                newPayment.DebtSum = 0
                newPayment.TransactionNumber = " "
                newPayment.PaidSum = docDueAmount
                AddNew(newPayment)
                dvDue.Dispose()
            End If
        Next

        If overPayment < 0 Then
            overPayment *= -1
        Else
            overPayment = 0
        End If

        'Deduct existing paid amounts
        dvDoc.RowFilter = "Sign = " & (sgn * -1)

        Dim oldpayment As New DataTable
        oldpayment.Columns.Add("OverPaymentIndex", GetType(Integer))
        oldpayment.Columns.Add("OperType", GetType(TOperType))
        oldpayment.Columns.Add("DocumentNo", GetType(Integer))
        oldpayment.Columns.Add("DocumentDate", GetType(Date))
        oldpayment.Columns.Add("PartnerID", GetType(Integer))
        oldpayment.Columns.Add("AmountToPay", GetType(Double))
        oldpayment.Columns.Add("EndDate", GetType(Date))
        Dim newRowOld As DataRow
        For Each drvDoc As DataRowView In dvDoc
            If CInt(drvDoc("Mode")) = CInt(PaymentMode.Due) Then
                dvDue = New DataView(dvDoc.ToTable)
                dvDue.RowFilter = _
                    "OperType = " & CInt(drvDoc("OperType")) & _
                    " AND Acct = " & CLng(drvDoc("Acct"))

                docDueAmount = 0
                For Each drvDue As DataRowView In dvDue
                    If CInt(drvDue("Mode")) = CInt(PaymentMode.Due) Then
                        docDueAmount += CDbl(drvDue("Qtty"))
                    Else
                        docDueAmount -= CDbl(drvDue("Qtty"))
                    End If
                Next

                newRowOld = oldpayment.NewRow
                ' Overpaid documents (negative balance) get index -1 so that the sort below
                ' handles them before the others, then by document date and number.
                If docDueAmount < 0 Then
                    newRowOld("OverPaymentIndex") = -1
                Else
                    newRowOld("OverPaymentIndex") = 0
                End If
                newRowOld("OperType") = CType(CInt(drvDoc("OperType")), TOperType)
                newRowOld("DocumentNo") = drvDoc("Acct")
                newRowOld("DocumentDate") = drvDoc("CurrentDate")
                newRowOld("PartnerID") = drvDoc("PartnerID")
                newRowOld("AmountToPay") = docDueAmount
                newRowOld("EndDate") = drvDoc("EndDate")
                oldpayment.Rows.Add(newRowOld)
                totalAmountToPay += docDueAmount
                dvDue.Dispose()
            End If
        Next
        'Adding new Paymentrows
        If Not totalAmountToPay = 0 Then
            ' The amount available for offsetting is the opposite-side total minus what is still
            ' owed. For example, a total of 120, a debt of 100 and 30 paid give 120 - 70 = 50.
            ' Balances of 30 and 90 then receive 30 and 20.
            overPaidRow0Difference = totalAmountToPay - (debtAmount - paidAmount)

            Dim dvoldpayment As New DataView(oldpayment)
            dvoldpayment.Sort = "OverPaymentIndex, DocumentDate, DocumentNo"
            For Each drvoldpayment As DataRowView In dvoldpayment
                amountToPay = CDbl(drvoldpayment("AmountToPay"))

                newPayment = Nothing
                newPayment.ID = 0
                newPayment.Acct = CLng(drvoldpayment("DocumentNo"))
                newPayment.OperType = CType(CInt(drvoldpayment("Opertype")), TOperType)
                newPayment.PartnerID = CInt(drvoldpayment("PartnerID"))
                ' if you trust the payment date query the database, else you can take advantage of the actual date
                newPayment.PaymentDate = statusBarTag
                newPayment.PaymentMode = PaymentMode.Payment
                newPayment.PaymentTypeID = paymentTypeID
                newPayment.EndDate = drvoldpayment("EndDate").ToString
                newPayment.DebtSum = 0
                newPayment.TransactionNumber = " "
                ' A balance within the remaining budget is paid in full; otherwise the budget is
                ' used up and the loop ends after this row.
                If amountToPay <= overPaidRow0Difference Then
                    newPayment.PaidSum = amountToPay
                    overPaidRow0Difference -= amountToPay
                Else
                    newPayment.PaidSum = overPaidRow0Difference
                    overPaidRow0Difference = 0
                    loopEnded = True
                End If

                AddNew(newPayment)
                overPaidRow0Difference = MIRound(overPaidRow0Difference, 2)

                If loopEnded Then
                    Exit For
                End If
            Next
            dvoldpayment.Dispose()
        End If

        ' Adds whatever budget is left to the reported overpayment; it is 0 when the whole budget
        ' was used.
        overPayment += overPaidRow0Difference

        dvDoc.Dispose()

    End Sub

    ''' <summary>
    ''' Sets the end date on the default and on every row, including loaded ones, which marks them
    ''' Modified so the next commit updates them all.
    ''' </summary>
    Public Sub ChangeEnddate(ByVal endDate As String)
        m_paymentTable.Columns("EndDate").DefaultValue = endDate
        For rowId As Integer = 0 To m_paymentTable.Rows.Count - 1
            m_paymentTable.Rows(rowId)("EndDate") = endDate
        Next
    End Sub

    ''' <summary>
    ''' Changes only the last row, the one added most recently by AddNew or by apportioning; on an
    ''' empty table the index is -1 and the call throws.
    ''' </summary>
    Public Sub SetTransactionNumber(ByVal transactionNumber As String)
        m_paymentTable.Rows(m_paymentTable.Rows.Count - 1)("TransactionNumber") = transactionNumber
    End Sub

    ''' <summary>
    ''' Changes the type of every payment row, stored or new, so stored payments are updated on
    ''' commit as well.
    ''' </summary>
    Public Sub SetPaymentType(ByVal paymentTypeID As Integer)
        For Each paymentRow As DataRow In m_paymentTable.Select("Mode = 1")
            paymentRow("Type") = paymentTypeID
        Next
    End Sub

    ''' <summary>
    ''' Finds the earliest current date among the due rows and fails when statusBarTag is before it.
    ''' For example, a due dated the 5th checked on the 4th returns False. With no due rows the
    ''' minimum stays Date.MaxValue, so the check fails too.
    ''' </summary>
    Public Function ValidatePaymentDates() As Boolean
        Dim minDueDate As Date = Date.MaxValue
        For rowID As Integer = 0 To m_paymentTable.Rows.Count - 1
            If CInt(m_paymentTable.Rows(rowID)("Mode")) = CInt(PaymentMode.Due) Then
                minDueDate = Date.FromOADate(Math.Min(minDueDate.ToOADate, CDate(m_paymentTable.Rows(rowID)("CurrentDate")).ToOADate))
            End If
        Next

        If statusBarTag < minDueDate Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Only the last row is checked, and only when it is a payment; a due of any size passes.
    ''' </summary>
    Public Function ValidatePaidAmount() As Boolean
        Dim result As Boolean = True

        Dim paymentRow As DataRow = m_paymentTable.Rows(m_paymentTable.Rows.Count - 1)
        If CInt(paymentRow("Mode")) = CInt(PaymentMode.Payment) AndAlso _
           CDbl(paymentRow("Qtty")) > MAXALLOWEDAMOUNT Then
            Return False
        Else
            Return result
        End If

    End Function

    ''' <summary>
    ''' Rewrites Acct on every row before committing, which turns loaded rows into Modified rows as
    ''' well. ModifyRecord then moves their stored payments, partner and object to the new account.
    ''' The change check runs before the rewrite, so a table with no pending changes is left alone.
    ''' </summary>
    Public Sub CommitChanges(ByVal acct As Integer)
        If Not m_paymentTable.GetChanges Is Nothing Then
            For rowID As Integer = 0 To m_paymentTable.Rows.Count - 1
                m_paymentTable.Rows(rowID)("Acct") = acct
            Next
            CommitChangesInternal()
        End If
    End Sub

    Public Sub CommitChanges()
        If Not m_paymentTable.GetChanges Is Nothing Then
            CommitChangesInternal()
        End If
    End Sub

    ''' <summary>
    ''' Works on GetChanges, whose rows keep their RowState and Original values for DeleteRecord.
    ''' Added rows are inserted. Modified rows are deleted when a non-due quantity became 0,
    ''' otherwise updated. Rows removed from the table are not handled here.
    ''' </summary>
    Private Sub CommitChangesInternal()
        If Not m_paymentTable.GetChanges Is Nothing Then
            For Each drPayment As DataRow In m_paymentTable.GetChanges.Rows

                Select Case drPayment.RowState
                    Case DataRowState.Added
                        Me.AddRecord(drPayment)
                    Case DataRowState.Modified
                        If If(IsDBNull(drPayment("Qtty")), 0, CDbl(drPayment("Qtty"))) = 0 And CInt(drPayment("Mode")) <> -1 Then
                            Me.DeleteRecord(drPayment)
                        Else
                            Me.ModifyRecord(drPayment)
                        End If
                End Select

            Next
            Dim pt As New PaymentTypes(DbApplication, dbReplication)
            ' Mixed-payment balancing applies with exactly two rows, the first not yet stored (ID
            ' 0) and the second paid by card. Their difference is added as a third row and
            ' inserted directly; for example, 100 and 70 give a new row of 30.
            If m_paymentTable.Rows.Count = 2 AndAlso m_config.MixedPayment AndAlso CLng(m_paymentTable.Rows(0)("ID")) = 0 AndAlso pt.GetPaymentMethodByID(CInt(m_paymentTable.Rows(1)("Type"))) = TPaymentType.card Then
                Dim discrepancy As Double = If(IsDBNull(m_paymentTable.Rows(0)("Qtty")), 0, CDbl(m_paymentTable.Rows(0)("Qtty"))) - If(IsDBNull(m_paymentTable.Rows(1)("Qtty")), 0, CDbl(m_paymentTable.Rows(1)("Qtty")))
                discrepancy = MIRound(discrepancy, 2)
                If discrepancy <> 0 Then
                    AddNew()
                    m_paymentTable.Rows(m_paymentTable.Rows.Count - 1)("Qtty") = discrepancy
                    AddRecord(m_paymentTable.Rows(m_paymentTable.Rows.Count - 1))
                End If
            End If

            ' Accepting after the writes makes the next commit see only later edits.
            m_paymentTable.AcceptChanges()

        End If
    End Sub

    ''' <summary>
    ''' Replaces the whole table with a due and a payment built from one Payment. Clear removes rows
    ''' without marking them Deleted, so nothing stored is deleted by a later commit. The due pass
    ''' also resets the column defaults.
    ''' </summary>
    Public Sub PatchOperationPayment(ByVal paymentObject As Payment)
        m_paymentTable.Rows.Clear()

        paymentObject.PaymentMode = PaymentMode.Due
        AddNew(paymentObject)

        paymentObject.PaymentMode = PaymentMode.Payment
        AddNew(paymentObject)

    End Sub

    ''' <summary>
    ''' Removes every payment of the document in row 0. The cash book is reversed first, because
    ''' that step reads the stored payment's object before the rows are gone. It returns False when
    ''' no rows were deleted or when any step throws; the cash book entry written before a failed
    ''' DELETE stays.
    ''' </summary>
    Public Function DeletePayment() As Boolean
        Dim sql As String
        Dim prm() As Object

        Try
            SaveInCashBook(m_paymentTable.Rows(0), False, 0, PaymentAction.Delete)
            sql = "DELETE FROM payments WHERE Acct = ? AND OperType = ?"
            prm = New Object() {CLng(m_paymentTable.Rows(0)("Acct")), CInt(m_paymentTable.Rows(0)("OperType"))}
            If DbApplication.ExecuteNonQuery(sql, prm) = 0 Then
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Blank entry row built from the column defaults; its type is then set to 1.
    ''' </summary>
    Public Sub AddNew()
        m_paymentTable.Rows.Add(m_paymentTable.NewRow)
        m_paymentTable.Rows(m_paymentTable.Rows.Count - 1)("Type") = 1
    End Sub

    ''' <summary>
    ''' Asks PaymentTypes for the choices available to this operation, using the same cash condition
    ''' as the column defaults plus the configuration's isRegulation18 setting.
    ''' </summary>
    Public Function GetPaymentMethods() As DataTable
        Dim pt As New PaymentTypes(DbApplication, dbReplication)
        Return pt.GetAvailablePaymentTypes(m_config.IsPaymentCashAllowed OrElse
                (operType <> TOperType.Sale AndAlso _
             operType <> TOperType.ConsignationAccounting AndAlso _
             Not operType = TOperType.Refund), _
         operType, Config.isRegulation18)
    End Function

    Public Function GetPaymentMethod(ByVal paymentID As Integer) As TPaymentType
        Dim pt As New PaymentTypes(DbApplication, dbReplication)
        Return pt.GetPaymentMethodByID(paymentID)
    End Function

    ''' <summary>
    ''' Returns the type ID of the partner's most recent payment (Mode 1), excluding the listed
    ''' operation types and limited to the object when documents are kept per object. Without such a
    ''' payment it returns 1.
    ''' </summary>
    Public Function GetLastPaymentIDByPartnerID(ByVal partnerID As Integer, ByVal objectID As Integer) As Integer
        Dim sql As String = String.Empty
        Dim prm() As Object

        Dim pt As New PaymentTypes(DbApplication, dbReplication)

        Dim result As Object
        sql = String.Empty
        prm = New Object() {}

        Select Case m_config.DocsByObjects
            Case True
                sql = "SELECT TOP 1 " & _
                      "Type " & _
                      "FROM payments " & _
                      "WHERE Mode = 1 AND PartnerID = ? AND ObjectID = ? AND Opertype NOT IN (34, 1034, 2034, 3034, 27, 1027, 2027, 3027) " & _
                      "GROUP BY Type, UserRealTime " & _
                      "ORDER BY UserRealTime DESC"
                prm = New Object() {partnerID, objectID}
            Case Else
                sql = "SELECT TOP 1 " & _
                      "Type " & _
                      "FROM payments " & _
                      "WHERE Mode = 1 AND PartnerID = ? AND Opertype NOT IN (34, 1034, 2034, 3034, 27, 1027, 2027, 3027) " & _
                      "GROUP BY Type, UserRealTime " & _
                      "ORDER BY UserRealTime DESC"
                prm = New Object() {partnerID}
        End Select
        result = dbReplication.ExecuteScalar(sql, prm)

        If result Is Nothing OrElse IsDBNull(result) Then
            result = 1
        End If

        Return CInt(result)
    End Function

    ''' <summary>
    ''' Reads every payment of the partner. Advance payments add Qtty * Mode to credit, and all
    ''' other rows add Qtty * Sign * Mode to debit. The sign used afterwards is the Sign of the last
    ''' row the reader returns. Any exception yields 0.
    ''' </summary>
    Public Function CalculatePartnerBalanceFromDatabase(ByVal partnerID As Integer) As Double
        Dim sql As String
        Dim dr As IDataReader = Nothing
        Dim debit, credit As Double
        Dim env As Integer
        Dim m, s As Integer
        Dim q As Double
        Try
            sql = "SELECT OperType, [Mode], [Sign], Qtty FROM payments WHERE PartnerID = ?"
            dr = dbReplication.ExecuteReader(sql, partnerID)

            While dr.Read
                s = CInt(dr("Sign"))
                m = CInt(dr("Mode"))
                q = CDbl(dr("Qtty"))
                If CInt(dr("OperType")) = TOperType.AdvancePayment Then
                    credit += q * m
                Else
                    debit += q * s * m
                End If
                env = s
            End While
            dr.Close()
            ' For example, with sign 1, a due of 100 and a payment of 40 give debit -60, and an
            ' advance of 30 gives credit 30. Because 1 * 30 > 0, the result is 1 * (30 + 60) = 90.
            ' A partner with no rows gives sign 0 and returns 0.
            debit = debit * env
            If env * credit <= 0 Then
                Return MIRound(debit, 2)
            Else
                Return env * MIRound(env * credit - debit, 2)
            End If
        Catch ex As Exception
            Return 0
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Absolute net of Qtty * Mode over the partner's rows with this operation's sign, excluding
    ''' advance payments; for example, a due of 100 and a payment of 40 give |-100 + 40| = 60. No
    ''' rows yield NULL, which returns 0.
    ''' </summary>
    Public Function CalculatePartnerDueFromDatabase(ByVal partnerID As Integer, ByVal operType As TOperType) As Double
        Dim sql As String
        Dim sgn As Integer = GetPaymentSign(operType)
        Dim due As Double

        Try
            sql = "SELECT ABS(SUM(Qtty * Mode)) FROM payments WHERE PartnerID = ? AND [Sign] = ? AND OperType <> ?"
            Dim result As Object = dbReplication.ExecuteScalar(sql, partnerID, sgn, CInt(TOperType.AdvancePayment))
            If Not IsDBNull(result) Then
                due = CDbl(result)
            End If
            Return due
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Reads the partner's second company name and falls back to a single space on any exception.
    ''' </summary>
    Public Function GetPartnerDisplayName(ByVal partnerID As Integer) As String
        Dim sql As String
        Dim name As String
        Try
            sql = "SELECT Company2 FROM partners WHERE ID =  ?"
            name = CStr(dbReplication.ExecuteScalar(sql, partnerID))
        Catch ex As Exception
            name = " "
        End Try

        Return name

    End Function

    ''' <summary>
    ''' Loads the currencies so that the shared default currency is filled, reads it, and disposes
    ''' the loader even when loading throws.
    ''' </summary>
    Public Function GetDefaultCurrency() As String
        Dim cur As New Nomenclatures.Currency(DbApplication, dbReplication, m_config)
        Try
            cur.Load()
            GetDefaultCurrency = Nomenclatures.Currency.DefaultCurrency.Currency
        Finally
            cur.Dispose()
        End Try
    End Function

    Public Function GetAllCurrencies() As List(Of WarehousePro.Entities.Currency)
        Dim currenciesInfoService As New CurrenciesService(DbApplication, dbReplication, Config)
        Dim allCurrencies As List(Of WarehousePro.Entities.Currency) = currenciesInfoService.GetAllCurrencies()
        Return allCurrencies
    End Function

    ''' <summary>
    ''' Records an advance payment in one transaction on DbApplication. It reserves a new account,
    ''' inserts the payment (Mode 1, Sign 1), inserts a matching operations line whose output price
    ''' is the amount, and writes a cash book entry for cash. Any exception rolls back and is
    ''' rethrown.
    ''' </summary>
    Public Sub AdvancePayment(ByVal amount As Double, ByVal paymentTypeMethod As TPaymentType, ByVal paymentTypeID As Integer, ByVal partnerID As Integer, ByVal objectID As Integer, ByVal vatGroupID As Integer, ByVal vatValue As Double, Optional ByVal isCommitTransaction As Boolean = True)
        advancePaymentAmount = amount
        Dim sql As String = " " & _
                "INSERT INTO payments ( Acct, OperType, PartnerID, [Date], EndDate, [Mode], [Type],  Qtty, ObjectID, TransactionNumber, UserID, UserRealTime, [Sign]) " & _
                "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE(), 1)"

        DbApplication.BeginTransaction()
        Try
            Dim newAcct As Integer = GetAdvancePaymentNextAcct()

            ' Without an object ID, the object of the document in row 0 is used, so the table must
            ' already hold at least one row.
            If objectID = 0 Then
                objectID = GetObjectID(CInt(m_paymentTable.Rows(0)("Acct")), CType(CInt(m_paymentTable.Rows(0)("OperType")), TOperType))
            End If

            Dim prm() As Object = New Object(10) {newAcct, _
                                                  CInt(TOperType.AdvancePayment), _
                                                  partnerID, _
                                                  statusBarTag, _
                                                  Date.Now.Date, _
                                                   1, _
                                                  paymentTypeID, _
                                                  amount, _
                                                  objectID.ToString, _
                                                  String.Empty, _
                                                  m_config.ActiveUserID}

            DbApplication.ExecuteNonQuery(sql, prm)

            Dim good As Integer = 1
            Dim qtty As Double = 0
            Dim priceIn As Double = 0
            Dim vatIn As Double = 0
            Dim sign As Double = amount
            ' Extracts the VAT contained in a gross amount; for example, 120 at 20 gives 120 -
            ' 12000 / 120 = 20. A rate of 0 or below gives 0.
            Dim VATOut As Double = If(vatValue > 0, amount - amount * 100 / (100 + vatValue), 0)

            sql = "INSERT INTO operations (OperType, Acct, PartnerID, ObjectID, OperatorID, GoodID, Qtty, Sign, PriceIn, PriceOut, VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], SrcDocID, UserID, UserRealTime) " & _
            " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"
            ' The operations line has good 1, quantity 0 and the amount as PriceOut, and the VAT
            ' group ID is stored in SrcDocID.
            prm = New Object() {CInt(TOperType.AdvancePayment), newAcct, partnerID, objectID, m_config.ActiveUserID, good, qtty, 0, priceIn, sign, vatIn, VATOut, 0, 1, 1, statusBarTag, " ", 1, " ", vatGroupID, m_config.ActiveUserID}
            DbApplication.ExecuteNonQuery(sql, prm)

            If paymentTypeMethod = TPaymentType.CASH Then
                Dim cashbook As New CashBook(DbApplication, dbReplication, m_config, TOperType.AdvancePayment, CLng(newAcct), Date.Now.Date.ToShortDateString, amount, objectID, PaymentAction.Insert)
                cashbook.Save()
            End If

            ' With isCommitTransaction False the transaction stays open and the caller must commit
            ' it; a rollback here still happens on failure.
            If isCommitTransaction Then
                DbApplication.CommitTransaction()
            End If

            ' The new account is published only after every insert has succeeded.
            acct = newAcct
            _advancePaymentAcct = newAcct
        Catch
            DbApplication.RollBackTransaction()
            Throw
        End Try
    End Sub

    Private _advancePaymentAcct As Integer

    ''' <summary>
    ''' Net advance balance of the partner as SUM(Qtty * Mode); for example, an advance of 200 (Mode
    ''' 1) and 50 used (Mode -1) give 150. NULL and errors give 0.
    ''' </summary>
    Public Function GetAdvancePaymentBalance(ByVal partnerID As Integer) As Double
        Dim sql As String
        Dim balance As Double = 0

        sql = "SELECT SUM(Qtty*Mode) FROM payments WHERE [OperType]=? AND PartnerID=?"
        Try
            Dim result As Object = DbApplication.ExecuteScalar(sql, CInt(TOperType.AdvancePayment), partnerID)
            If Not IsDBNull(result) Then
                MINumericParse(result.ToString, balance)
            End If
        Catch ex As Exception
            Return 0
        End Try
        Return balance
    End Function

    ''' <summary>
    ''' Inserts two rows right after the first due. Position 1 is a payment of absAmount on the paid
    ''' document, tagged with the advance-payment text so GetPaidAmount leaves it out. Position 2 is
    ''' an advance-payment due of the same amount, which AddRecord stores with the operation's sign.
    ''' For example, 50 gives a payment of 50 and an advance due of 50.
    ''' </summary>
    Public Sub AddAdvancePayment(ByVal absAmount As Double)
        Dim newPayment As Payment

        newPayment.ID = 0
        newPayment.Acct = CInt(PaymentTable.Rows(0)("Acct"))
        newPayment.OperType = CType(CInt(PaymentTable.Rows(0)("OperType")), TOperType)
        newPayment.PartnerID = CInt(PaymentTable.Rows(0)("PartnerID"))
        newPayment.PaymentDate = CDate(PaymentTable.Rows(0)("CurrentDate"))
        newPayment.EndDate = CStr(PaymentTable.Rows(0)("EndDate"))
        newPayment.PaymentMode = PaymentMode.Payment
        newPayment.PaymentTypeID = CInt(PaymentTable.Rows(0)("Type"))
        newPayment.PaymentTypeName = Dictionary.GetResource("strPayment")
        newPayment.DebtSum = 0
        newPayment.PaidSum = absAmount
        newPayment.TransactionNumber = Dictionary.GetResource("strAdvancePayment")
        AddNew(newPayment, 1)

        ' The second row reuses the first structure, so partner, dates and end date carry over and
        ' only the fields set here change.
        newPayment.ID = 0
        newPayment.Acct = CInt(PaymentTable.Rows(0)("Acct"))
        newPayment.OperType = TOperType.AdvancePayment
        newPayment.PaymentMode = PaymentMode.Due
        newPayment.PaymentTypeID = CInt(PaymentTable.Rows(0)("Type"))
        newPayment.PaymentTypeName = Dictionary.GetResource("strPayment")
        newPayment.DebtSum = absAmount
        newPayment.TransactionNumber = " "

        AddNew(newPayment, 2)
    End Sub

    ''' <summary>
    ''' Same as AddNew(Payment) but inserts at a position, which must not exceed the row count. Sign
    ''' is not set and keeps the default 1, and CurrentDate is stored as a Date rather than as text.
    ''' </summary>
    Private Sub AddNew(ByVal xPayment As Payment, ByVal position As Integer)
        m_paymentTable.Rows.InsertAt(m_paymentTable.NewRow, position)

        If xPayment.PaymentMode = PaymentMode.Due Then
            m_paymentTable.Columns("Acct").DefaultValue = xPayment.Acct
            m_paymentTable.Columns("OperType").DefaultValue = xPayment.OperType
            m_paymentTable.Columns("PartnerID").DefaultValue = xPayment.PartnerID
            m_paymentTable.Columns("EndDate").DefaultValue = xPayment.EndDate
        End If

        m_paymentTable.Rows(position)("ID") = xPayment.ID
        m_paymentTable.Rows(position)("Acct") = xPayment.Acct
        m_paymentTable.Rows(position)("OperType") = xPayment.OperType
        m_paymentTable.Rows(position)("PartnerID") = xPayment.PartnerID
        m_paymentTable.Rows(position)("CurrentDate") = xPayment.PaymentDate
        m_paymentTable.Rows(position)("EndDate") = xPayment.EndDate
        m_paymentTable.Rows(position)("Mode") = xPayment.PaymentMode
        m_paymentTable.Rows(position)("Type") = xPayment.PaymentTypeID
        m_paymentTable.Rows(position)("PayType") = xPayment.PaymentTypeName
        If xPayment.PaymentMode = PaymentMode.Payment Then
            m_paymentTable.Rows(position)("Qtty") = xPayment.PaidSum
            m_paymentTable.Rows(position)("ModeName") = Dictionary.GetResource("strPayment")
        Else
            m_paymentTable.Rows(position)("Qtty") = xPayment.DebtSum
            m_paymentTable.Rows(position)("ModeName") = Dictionary.GetResource("strDue")
        End If
        m_paymentTable.Rows(position)("TransactionNumber") = xPayment.TransactionNumber
    End Sub

    ''' <summary>
    ''' Reserves an advance-payment account by inserting "AP" plus the number into nextacct; for
    ''' example, 7 becomes "AP7". Any non-fatal insert error is treated as the number being taken,
    ''' so the next candidate is tried. The five listed database exceptions are rethrown at once.
    ''' </summary>
    Private Function GetAdvancePaymentNextAcct() As Integer


        Dim newNextAcct As Integer

        newNextAcct = GetAdvancePaymentNextAcctInternal(newNextAcct)

        ' A candidate of 0 means the lookup failed, and 0 is returned without trying to reserve.
        If newNextAcct = 0 Then Return 0

        Dim sql As String = "SELECT COUNT(Acct) FROM payments WHERE Acct = " & newNextAcct & " AND OperType IN (" & GetOperTypesInRegulation18(TOperType.AdvancePayment) & ")"

        Dim dTimeOut As Date = Date.Now.AddSeconds(150) 'System could hang for 2-3 minutes
        Dim dTimeOutQuery As Date = Date.Now.AddSeconds(120)
        Dim success As Boolean = True
        ' success stays True while the loop is still trying and turns False once an insert works,
        ' which ends the loop and returns that number.
        While (dTimeOut > Date.Now) And success
            Try
                DbApplication.ExecuteNonQuery("INSERT INTO nextacct (NextAcct) VALUES (?)", "AP" & newNextAcct)
                success = False
            Catch ex As DatabaseConnectionException
                Throw ex
            Catch ex As DatabaseNoSpaceException
                Throw ex
            Catch ex As DatabaseCorruptedException
                Throw ex
            Catch ex As ReplicationIdentityRangeException
                Throw ex
            Catch ex As DatabaseTriggerMessageException
                Throw ex
            Catch ex As Exception
                ' After 120 seconds of failures, a candidate that no payment uses yet is accepted
                ' without a reservation. After 150 seconds the loop gives up and returns 0.
                If (Date.Now > dTimeOutQuery) Then
                    If CInt(DbApplication.ExecuteScalar(sql)) = 0 Then
                        Return newNextAcct
                    End If
                End If
                newNextAcct = GetAdvancePaymentNextAcctInternal(newNextAcct)
            End Try
        End While

        If success = False Then
            Return newNextAcct
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Next candidate account, MAX(Acct) + 1 over the advance-payment operation types. A NULL
    ''' maximum fails the cast and starts at 1, while any other error returns 0.
    ''' </summary>
    Private Function GetAdvancePaymentNextAcctInternal(ByVal oldNextAcct As Integer) As Integer
        Dim newNextAcct As Integer
        Dim sql As String
        Dim obj As Object
        Dim minAcct As Integer

        Try
            sql = "SELECT MAX(Acct) + 1 FROM operations WHERE OperType IN (" & GetOperTypesInRegulation18(TOperType.AdvancePayment) & ")"
            If (m_config.DocsByObjects) Then
                sql &= " AND ObjectID = ?"
            End If
            obj = DbApplication.ExecuteScalar(sql, _objectID)
            newNextAcct = CInt(obj)
        Catch ICEX As System.InvalidCastException
            newNextAcct = 1
        Catch ex As Exception
            Return 0
        End Try

        ' When documents are numbered per object, the candidate must also be above the smallest
        ' account of that object's rows with good 0. If no advance row exists, the sale rows are
        ' used instead.
        If (m_config.DocsByObjects) Then
            Try
                sql = "SELECT MIN(Acct) FROM operations WHERE GoodID = 0 AND OperType = ? AND ObjectID = ?"
                minAcct = CInt(DbApplication.ExecuteScalar(sql, CInt(TOperType.AdvancePayment), _objectID))
            Catch ex As InvalidCastException
                sql = "SELECT MIN(Acct) FROM operations WHERE GoodID = 0 AND OperType = ? AND ObjectID = ?"
                Dim result As Object = DbApplication.ExecuteScalar(sql, CInt(TOperType.Sale), _objectID)
                If TypeOf result Is Integer Then
                    minAcct = CInt(result)
                End If
            End Try

            If newNextAcct < minAcct Then
                newNextAcct = minAcct + 1
            End If
        End If

        ' Each call moves past the previous candidate, so retries always advance. For example,
        ' with a maximum of 40 the first call gives 41, and a retry after 41 failed gives 42 even
        ' if the maximum is unchanged.
        If newNextAcct <= oldNextAcct Then newNextAcct = oldNextAcct + 1

        Return newNextAcct
    End Function


    ''' <summary>
    ''' Localized document label, the localized "No" text and the padded number; for example,
    ''' Delivery 12 becomes the delivery label followed by "No" and "0000000012". The two
    ''' consignation-giving types return their label alone, and unknown types start with an empty
    ''' label.
    ''' </summary>
    Private Function GetDescription(ByVal operType As TOperType, ByVal acct As Long) As String
        Dim sDescription As String
        Dim sType As String
        Select Case operType
            Case TOperType.ConsignationAccounting
                sDescription = Dictionary.GetResource("strHelpConsigAcct")
            Case TOperType.ConsignationGiving
                Return Dictionary.GetResource("strConsigGivingTooltip")
            Case TOperType.ConsignationReturn
                sDescription = Dictionary.GetResource("strHelpConsigReturn")
            Case TOperType.ReceiveConsignationAccounting
                sDescription = Dictionary.GetResource("mnuOperReceiveConsignationAccounting.Text")
            Case TOperType.ReceiveConsignationGiving
                Return Dictionary.GetResource("mnuOperReceiveConsignationGive.Text")
            Case TOperType.ReceiveConsignationReturn
                sDescription = Dictionary.GetResource("mnuOperReceiveConsignationReturn.Text")
            Case TOperType.Delivery
                sDescription = Dictionary.GetResource("strDeliveryOp")
            Case TOperType.None
                sDescription = Dictionary.GetResource("strNonValid")
            Case TOperType.Offer
                sDescription = Dictionary.GetResource("strOffer")
            Case TOperType.Order
                sDescription = Dictionary.GetResource("strOrder")
            Case TOperType.Production, TOperType.ProductionOut
                sDescription = Dictionary.GetResource("strProductionToolbar")
            Case TOperType.ProformaInvoice
                sDescription = Dictionary.GetResource("strProform")
            Case TOperType.Request
                sDescription = Dictionary.GetResource("strRequest")
            Case TOperType.Revision
                sDescription = Dictionary.GetResource("strRevisionOp")
            Case TOperType.Sale, TOperType.TradeShop, TOperType.AdvancedSale
                sDescription = Dictionary.GetResource("strSaleOp")
            Case TOperType.Transfer, TOperType.TransferOut
                sDescription = Dictionary.GetResource("strTransferOp")
            Case TOperType.Waste
                sDescription = Dictionary.GetResource("strWasteOp")
            Case TOperType.WriteOut
                sDescription = Dictionary.GetResource("strWriteOutToolbar")
            Case TOperType.DebitNote
                sDescription = Dictionary.GetResource("strDebitNote")
            Case TOperType.CreditNote
                sDescription = Dictionary.GetResource("strCreditNote")
            Case TOperType.Refund
                sDescription = Dictionary.GetResource("strRefund")
            Case TOperType.AdvancePayment
                sDescription = Dictionary.GetResource("strAdvancePayment")
            Case Else
                sDescription = String.Empty
        End Select

        sType = sDescription & " " & Dictionary.GetResource("strNo") & " " & Format(acct, acctFormat)

        Return sType
    End Function

    ''' <summary>
    ''' Prints the advance-payment document using the amount from this instance's last
    ''' AdvancePayment call, with the busy indicator on while printing.
    ''' </summary>
    Friend Sub PrintAdvancePaymentDocument(ByVal docNumber As Integer)
        Busy(True)
        Dim ds As DataSet
        Dim docSource As New DocumentsSource(DbApplication, Config)
        ds = docSource.GetAdvancePaymentData(docNumber, advancePaymentAmount)

        Dim documentPrint As New PrintCenter(ds, DbApplication, Config)
        documentPrint.Print("AdvancePayment", PrintAndSendEmail.None)
        Busy(False)
    End Sub

    ''' <summary>
    ''' Prints the payment document. For Russia a PA number is reserved first, and failing to get
    ''' one throws a ConcurrencyException. The paid sum is the group amount for "GroupPayment",
    ''' otherwise the last row's quantity.
    ''' </summary>
    Public Sub PrintDocument(Optional ByVal payment As String = "Payment")
        Busy(True)
        If Config.Country = TCountry.RUSSIA Then
            Dim nextAcct As Long = GetNextAcct()
            If nextAcct > 0 Then
                paymentDocNumber = nextAcct
            Else
                Throw New ConcurrencyException("Error getting next document number!")
            End If
        End If
        Dim documentsSource As New DocumentsSource(DbApplication, Config)
        Dim ds As DataSet = New DataSet
        Dim tds As DataSet = New DataSet
        Dim paidSum As Double

        If payment = "GroupPayment" Then
            paidSum = m_groupPaidAmount
        Else
            paidSum = Val(m_paymentTable.Rows(m_paymentTable.Rows.Count - 1)("Qtty"))
        End If

        ds = documentsSource.GetPaymentData(operType, m_DocData(0).DocNo, paidSum, paymentDocNumber)

        '### New rows added for every document that has been paid
        If m_DocData.Count > 1 Then

            ' Each further document contributes its OperationHeader rows to the first one's
            ' dataset, with the last row's quantity as its paid amount.
            For i As Integer = 1 To m_DocData.Count - 1
                tds = documentsSource.GetPaymentData(operType, m_DocData(i).DocNo, _
                                                     Val(m_paymentTable.Rows(m_paymentTable.Rows.Count - 1)("Qtty")), paymentDocNumber)
                ds.Tables("OperationHeader").Merge(tds.Tables("OperationHeader"), False, MissingSchemaAction.Add)
            Next
        End If

        Dim printDocument As New PrintCenter(ds, DbApplication, Config)
        printDocument.Print(payment, PrintAndSendEmail.None)
        Busy(False)
    End Sub

    ''' <summary>
    ''' Prints one single-line receipt for each new (ID 0) positive payment row that isn't paid by
    ''' bank, passing row 0's quantity as the paid amount.
    ''' </summary>
    Public Sub PrintReceipt(ByVal isGroupPayment As Boolean)
        Dim cfc As New FiscalPrinterController(dbReplication, Config)
        Dim pt As New PaymentTypes(DbApplication, dbReplication)
        Dim paidAmount As Double = Val(m_paymentTable.Rows(0)("Qtty"))
        Dim paymentAmount As Double
        Dim paymentDoc As Long

        For Each paymentRow As DataRow In m_paymentTable.Rows
            Dim paymentType As TPaymentType = pt.GetPaymentMethodByID(CInt(paymentRow("Type")))
            paymentAmount = CDbl(paymentRow("Qtty"))

            If CLng(paymentRow("ID")) = 0 AndAlso paymentAmount > 0 AndAlso paymentType <> TPaymentType.bank Then
                paymentDoc = CLng(paymentRow("Acct"))
                cfc.PrintSingleLineReceipt(String.Format(Dictionary.GetResource("strPaidByDocNumber"), Format(paymentDoc, acctFormat)), paidAmount, paymentAmount, paymentType, OperationType, CInt(paymentDoc), Nothing, Nothing)
            End If
        Next

    End Sub


    ''' <summary>
    ''' For Bulgaria with several documents and no single document number, the table is temporarily
    ''' replaced by one document's rows at a time and a receipt is printed for each document except
    ''' deliveries and consignation receipts. The saved copy is then merged back, and docNumber and
    ''' operType keep the last document's values. The result is that of the last receipt printed.
    ''' </summary>
    Public Function PrintReceipt(Optional ByVal deductionAmount As Double = -1, Optional ByVal receipt As WarehousePro.CashReceipt = Nothing, Optional ByVal ECRLine As WarehousePro.ECRReceipt = Nothing) As Boolean
        Try
            If Config.Country = TCountry.BULGARIA AndAlso docNumber = 0 AndAlso m_DocData.Count > 0 Then
                Dim dt As New DataTable
                dt.Merge(m_paymentTable)
                Dim dv As DataView = dt.DefaultView
                For Each d As DocumentData In m_DocData
                    docNumber = d.DocNo
                    operType = d.OperType
                    If operType <> TOperType.Delivery AndAlso operType <> TOperType.ReceiveConsignationAccounting Then
                        dv.RowFilter = "Acct = " & docNumber & " AND OperType = '" & CInt(operType) & "' AND PartnerID = " & d.PartnerID
                        m_paymentTable = dv.ToTable()
                        PrintReceipt = PrintReceiptForDoc()
                    End If

                Next
                m_paymentTable.Clear()
                m_paymentTable.Merge(dt)
            Else
                PrintReceipt = PrintReceiptForDoc(deductionAmount, receipt, ECRLine)
            End If

        Catch ex As Exception
            Controls.ErrorReport.ShowError(ex, "PrintReceipt", "")
            Return False
        End Try
        Return PrintReceipt
    End Function


    ''' <summary>
    ''' Prints the fiscal receipt for docNumber. The amount is an explicit deduction amount, else
    ''' the receipt's nonzero total, else GetPaidAmount; the payment type is that of the last row.
    ''' Nothing is printed and True is returned when the rounded amount isn't positive or the type
    ''' is bank. Any exception is reported and returns False.
    ''' </summary>
    Private Function PrintReceiptForDoc(Optional ByVal deductionAmount As Double = -1, Optional ByVal receipt As WarehousePro.CashReceipt = Nothing, Optional ByVal ECRLine As WarehousePro.ECRReceipt = Nothing) As Boolean
        Try
            Dim result As Boolean = True
            Dim cfc As New FiscalPrinterController(dbReplication, Config)
            Dim pt As New PaymentTypes(DbApplication, dbReplication)
            Dim paidAmount As Double = Val(m_paymentTable.Rows(0)("Qtty"))
            Dim paymentAmount As Double
            Dim paymentType As TPaymentType
            Dim invoiceNumber As String = String.Empty
            Dim invoiceDate As Date = Date.MinValue
            If deductionAmount <> -1 Then
                paymentAmount = deductionAmount
            Else
                If Not receipt Is Nothing AndAlso receipt.Total <> 0 Then
                    paymentAmount = receipt.Total
                Else
                    paymentAmount = GetPaidAmount()
                End If
            End If

            paymentType = pt.GetPaymentMethodByID(CInt(m_paymentTable.Rows(m_paymentTable.Rows.Count - 1)("Type")))

            ' When printing zero payments is enabled, a zero amount is replaced by row 0's
            ' quantity.
            If paymentAmount = 0 And Config.PrintZeroPayment Then
                paymentAmount = CDbl(m_paymentTable.Rows(0)("Qtty"))
            End If

            If MIRound(paymentAmount, 2) > 0 AndAlso paymentType <> TPaymentType.bank Then
                invoiceNumber = GetInvoiceNumber(docNumber, CInt(operType))

                ' A temporary signed column (Qtty * Mode) makes the totals one Compute call each;
                ' it is added last so RemoveAt on the last index drops exactly this column.
                m_paymentTable.Columns.Add(New DataColumn("s1", GetType(Double), "[Qtty]*[Mode]"))

                ' totalDueAmount is payments minus dues over rows whose Opertype isn't 36,
                ' totalPaidAmount sums their payments, and paidAdvanceAmount is the negated signed
                ' sum of new rows with Opertype 36.
                Dim totalDueAmount As Double = CDbl(m_paymentTable.Compute("SUM([s1])", "[Qtty] <> 0 AND [Opertype] <> 36").ToString)
                Dim totalPaidAmount As Double = CDbl(m_paymentTable.Compute("SUM(Qtty)", "[Mode] = -1 AND [Opertype] <> 36").ToString)
                Dim paidAdvanceAmount As Double
                Dim paidAdvanceResult As Object = m_paymentTable.Compute("SUM([s1])*-1", "[Qtty] <> 0 AND [Opertype] = 36 AND [ID] = 0")
                If Not IsDBNull(paidAdvanceResult) Then
                    paidAdvanceAmount = CDbl(paidAdvanceResult.ToString())
                End If
                m_paymentTable.Columns.RemoveAt(m_paymentTable.Columns.Count - 1)
                Dim saleDocAcct As Long = 0
                If invoiceNumber = String.Empty Then
                    If Config.Country = TCountry.BULGARIA Then
                        ' Goods-based receipt: every goods line becomes two text lines, "quantity
                        ' x price = total" and the name. They are printed under a document number
                        ' and date header, followed by amounts split by VAT group. A refund is
                        ' referred to its original sale account.
                        If Config.FiscalReceiptCalculationMode = Setup.Configuration.TFiscalReceiptCalculationMode.ByGoodFromDocument Then
                            Dim genericGoods As New List(Of WarehousePro.ReceiptLine)
                            If receipt Is Nothing Then
                                receipt = cfc.GetReceiptData(DbApplication, Config, operType, New Long() {docNumber})
                                receipt.PaidAdvanced = paidAdvanceAmount
                            End If

                            For Each line As WarehousePro.ReceiptLine In receipt.ReceiptLines
                                genericGoods.Add(line)
                            Next
                            receipt.ReceiptLines.Clear()
                            invoiceNumber = Format(docNumber, acctFormat)
                            invoiceDate = GetOperationDate(docNumber, CInt(operType))

                            cfc.PrintSingleLineReceipt(Dictionary.GetResource("strPaidByDocNumber"), True, paymentAmount, paymentType, OperationType, CInt(docNumber), Nothing, -1, receipt, True)
                            cfc.PrintSingleLineReceipt(String.Format("{0}/{1}", invoiceNumber, invoiceDate.ToString("dd.MM.yyyy")), True, paymentAmount, paymentType, OperationType, CInt(docNumber), Nothing, -1, receipt, True)
                            For Each line As WarehousePro.ReceiptLine In genericGoods
                                Dim r As New WarehousePro.ReceiptLine()
                                r.IsText = True
                                Dim name As String = line.PrintName
                                If name Is Nothing Or name = String.Empty Then
                                    name = line.Name
                                End If
                                line.Price = MIRound(CDbl(line.Price), Config.DecimalPlacesPrice)
                                line.Quantity = MIRound(CDbl(line.Quantity), Config.DecimalPlacesQuantity)
                                r.Name = Format(CDbl(line.Quantity), $"N{Config.DecimalPlacesQuantity}") & " x " & Format(CDbl(line.Price), $"N{Config.DecimalPlacesPrice}") & " = " & Format(CDbl(line.Quantity) * CDbl(line.Price), "0.00")
                                r.PrintName = r.Name
                                receipt.ReceiptLines.Add(r)
                                r = New WarehousePro.ReceiptLine()
                                r.IsText = True
                                r.Name = name
                                r.PrintName = r.Name
                                receipt.ReceiptLines.Add(r)
                            Next
                            If operType = TOperType.Refund Then
                                saleDocAcct = GetSaleNumberFromCreditNote(invoiceNumber, operType)
                            End If
                            Dim r1 As DataTable = GetReceiptByVATGroups(paymentAmount)
                            Dim pos As Integer = 0
                            For Each r2 As DataRow In r1.Rows
                                result = cfc.PrintSingleLineReceipt(Dictionary.GetResource("strItemsByVATGroups"), False, CDbl(r2("SaleSum")), paymentType, OperationType, CInt(IIf(operType = TOperType.Refund, saleDocAcct, docNumber)), CStr(r2("VATCode")), CDbl(r2("VATValue")), receipt, Not pos = r1.Rows.Count - 1)
                                pos += 1
                            Next
                            Return result
                        Else
                            ' A receipt built here gets the whole amount in the field matching the
                            ' payment type, and the total.
                            If receipt Is Nothing Then
                                receipt = GetReceipt(CInt(docNumber), CInt(operType))
                                Select Case paymentType
                                    Case TPaymentType.CASH
                                        receipt.PaidCash = paymentAmount
                                    Case TPaymentType.bank
                                        receipt.PaidBank = paymentAmount
                                    Case TPaymentType.card
                                        receipt.PaidCard = paymentAmount
                                    Case TPaymentType.voucher
                                        receipt.PaidVoucher = paymentAmount
                                    Case TPaymentType.electronicPoints
                                        receipt.PaidElectronicPoints = paymentAmount
                                    Case TPaymentType.other1
                                        receipt.PaidOther1 = paymentAmount
                                    Case TPaymentType.other2
                                        receipt.PaidOther2 = paymentAmount
                                    Case TPaymentType.other3
                                        receipt.PaidOther3 = paymentAmount
                                    Case TPaymentType.other4
                                        receipt.PaidOther4 = paymentAmount
                                End Select
                                receipt.Total = paymentAmount
                                receipt.PaidAdvanced = paidAdvanceAmount
                            End If

                            ' The last flag is True when totalDueAmount is 0 or more after
                            ' rounding, because t - |t| is 0 only then. For example, -40 gives -80
                            ' and False, while 25 gives 0 and True.
                            result = cfc.PrintPartialPaymentReceipt(paymentAmount, paymentType, OperationType, CInt(docNumber), receipt, ECRLine, MIRound(totalDueAmount - Math.Abs(totalDueAmount), 2) = 0)
                        End If
                    Else
                        ' A full receipt is printed only when the payments cover the dues and the
                        ' stored payments equal the amount; otherwise a single "paid by document"
                        ' line is printed.
                        If MIRound(totalDueAmount - Math.Abs(totalDueAmount), 2) = 0 And MIRound(totalPaidAmount, 2) = MIRound(paymentAmount, 2) Then
                            If receipt Is Nothing Then
                                receipt = GetReceipt(CInt(docNumber), CInt(operType))
                                Select Case paymentType
                                    Case TPaymentType.CASH
                                        receipt.PaidCash = paymentAmount
                                    Case TPaymentType.bank
                                        receipt.PaidBank = paymentAmount
                                    Case TPaymentType.card
                                        receipt.PaidCard = paymentAmount
                                    Case TPaymentType.voucher
                                        receipt.PaidVoucher = paymentAmount
                                    Case TPaymentType.electronicPoints
                                        receipt.PaidElectronicPoints = paymentAmount
                                    Case TPaymentType.other1
                                        receipt.PaidOther1 = paymentAmount
                                    Case TPaymentType.other2
                                        receipt.PaidOther2 = paymentAmount
                                    Case TPaymentType.other3
                                        receipt.PaidOther3 = paymentAmount
                                    Case TPaymentType.other4
                                        receipt.PaidOther4 = paymentAmount
                                End Select
                                receipt.Total = paymentAmount
                            End If

                            result = cfc.PrintPartialPaymentReceipt(paymentAmount, paymentType, OperationType, CInt(docNumber), receipt, ECRLine, True)
                        Else
                            Dim paymentText As String = String.Format(Dictionary.GetResource("strPaidByDocNumber"), Format(docNumber, acctFormat))
                            result = cfc.PrintSingleLineReceipt(paymentText, paidAmount, paymentAmount, paymentType, OperationType, CInt(docNumber), receipt, ECRLine)
                        End If
                    End If
                Else
                    ' With an invoice number, a header with the invoice number and date is
                    ' followed by VAT-group lines. A credit note is referred to its sale account.
                    invoiceDate = GetInvoiceDate(docNumber, CInt(operType))
                    cfc.PrintSingleLineReceipt(String.Format(Dictionary.GetResource("strPaidByInvoiceNumber"), invoiceNumber), True, paymentAmount, paymentType, OperationType, CInt(docNumber), Nothing, -1, receipt, True)
                    cfc.PrintSingleLineReceipt(String.Format("{0}/{1}", invoiceNumber, invoiceDate.ToString("dd.MM.yyyy")), True, paymentAmount, paymentType, OperationType, CInt(docNumber), Nothing, -1, receipt, True)
                    Dim dt As DataTable = GetReceiptByVATGroups(paymentAmount)
                    Dim pos As Integer = 0
                    If operType = TOperType.CreditNote Then
                        saleDocAcct = GetSaleNumberFromCreditNote(invoiceNumber, operType)
                    End If
                    For Each dr As DataRow In dt.Rows
                        result = cfc.PrintSingleLineReceipt(Dictionary.GetResource("strItemsByVATGroups"), False, CDbl(dr("SaleSum")), paymentType, OperationType, CInt(IIf(operType = TOperType.CreditNote, saleDocAcct, docNumber)), CStr(dr("VATCode")), CDbl(dr("VATValue")), receipt, Not pos = dt.Rows.Count - 1)
                        pos += 1
                    Next
                End If
            End If
            Return result
        Catch ex As Exception
            Controls.ErrorReport.ShowError(ex, "PrintReceiptForDoc", "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Finds the first document of Opertype 2 whose InvoiceNumber is the ExternalInvoiceNumber of
    ''' the given invoice; it returns 0 when nothing matches.
    ''' </summary>
    Private Function GetSaleNumberFromCreditNote(ByVal invoiceNumber As String, ByVal opertype As TOperType) As Integer
        Dim sql As String = "SELECT TOP 1 d1.Acct FROM documents d1 LEFT JOIN documents d2 ON d1.InvoiceNumber = d2.ExternalInvoiceNumber WHERE d2.InvoiceNumber = ? AND d2.OperType = ? AND d1.Opertype = 2"
        Dim result As Object = DbApplication.ExecuteScalar(sql, invoiceNumber, CInt(opertype))
        Dim sAcct As Integer

        If Not result Is Nothing Then
            sAcct = CInt(result.ToString)
        End If
        Return sAcct
    End Function

    ''' <summary>
    ''' Splits an amount over the document's VAT groups in proportion to their sales. The groups are
    ''' processed in VAT-code order, and the last one takes any rounding shortfall. For example,
    ''' three groups of 1 and an amount of 1 give 0.33, 0.33 and 0.34. An empty grouping returns an
    ''' empty table.
    ''' </summary>
    Private Function GetReceiptByVATGroups(ByVal amount As Double) As DataTable
        Dim dt1 As DataTable = GetOperationGroupedByVAT(CInt(docNumber), CInt(operType))
        Dim dt As New DataTable
        dt.Columns.Add(New DataColumn("SaleSum", GetType(Double)))
        dt.Columns.Add(New DataColumn("VATCode", GetType(String)))
        dt.Columns.Add(New DataColumn("VATValue", GetType(Double)))
        If dt1.Rows.Count = 0 Then
            Return dt
        Else
            Dim dic As New SortedDictionary(Of String, Double)
            Dim totalSaleSum As Double = 0
            Dim percent As Double

            For Each r1 As DataRow In dt1.DefaultView.ToTable(True, "VATCode").Rows
                If Not dic.ContainsKey(CStr(r1("VATCode"))) Then
                    totalSaleSum += MIRound(CDbl(dt1.Compute("SUM([SaleSum])", String.Format("VATCode = '{0}'", CStr(r1("VATCode"))))), 2)
                    dic.Add(CStr(r1("VATCode")), MIRound(CDbl(dt1.Compute("SUM([SaleSum])", String.Format("VATCode = '{0}'", CStr(r1("VATCode"))))), 2))
                End If
            Next

            percent = amount * 100 / totalSaleSum
            Dim totalReceiptAmount As Double = 0
            Dim receiptAmount As Double = 0
            Dim pos As Integer = 0
            For Each kvp As KeyValuePair(Of String, Double) In dic
                receiptAmount = MIRound(kvp.Value * percent / 100, 2)
                totalReceiptAmount += receiptAmount

                ' Only a shortfall is corrected; a rounded total above the amount is left as it
                ' is.
                If pos = dic.Count - 1 AndAlso MIRound(totalReceiptAmount, 2) < MIRound(amount, 2) Then
                    receiptAmount += MIRound(amount - totalReceiptAmount, 2)
                End If

                Dim dr As DataRow = dt.NewRow
                dr("SaleSum") = receiptAmount
                dr("VATCode") = kvp.Key
                dr("VATValue") = CDbl(dt1.Select(String.Format("VATCode = '{0}'", kvp.Key))(0)("VATValue"))
                dt.Rows.Add(dr)
                pos += 1
            Next
            Return dt
        End If
    End Function

    ''' <summary>
    ''' New (ID 0) payment rows of ordinary documents count toward the amount, except those tagged
    ''' as advance payments, and advance-payment rows with Mode 1 are subtracted. For example, 100
    ''' paid and an advance row of 30 give 70. A negative result is clamped to 0.
    ''' </summary>
    Private Function GetPaidAmount() As Double
        Dim res As Double = 0

        For Each r As DataRow In m_paymentTable.Rows
            If CInt(r("OperType")) <> TOperType.AdvancePayment Then
                If CInt(r("Mode")) = 1 AndAlso CStr(r("TransactionNumber")) <> Dictionary.GetResource("strAdvancePayment") AndAlso CLng(r("ID")) = 0 Then
                    res += CDbl(r("Qtty"))
                End If
            Else
                If CInt(r("Mode")) = 1 Then
                    res -= CDbl(r("Qtty"))
                End If
            End If
        Next
        If res < 0 Then
            res = 0
        End If
        Return res
    End Function

    ''' <summary>
    ''' Returns an empty string when the document has no row, which sends PrintReceiptForDoc down
    ''' the branches without an invoice.
    ''' </summary>
    Private Function GetInvoiceNumber(ByVal Acct As Long, ByVal Opertype As Integer) As String
        Dim invoiceNumber As String = String.Empty
        Dim sql As String
        Dim result As Object

        sql = "SELECT InvoiceNumber FROM documents WHERE Acct = ? AND OperType = ?"
        result = DbApplication.ExecuteScalar(sql, Acct, Opertype)
        If Not result Is Nothing Then
            invoiceNumber = CStr(result)
        End If

        Return invoiceNumber
    End Function

    ''' <summary>
    ''' Falls back to the current time when the document has no row.
    ''' </summary>
    Private Function GetInvoiceDate(ByVal Acct As Long, ByVal Opertype As Integer) As Date
        Dim invoiceDate As Date = Now
        Dim sql As String
        Dim result As Object

        sql = "SELECT InvoiceDate FROM documents WHERE Acct = ? AND OperType = ?"
        result = DbApplication.ExecuteScalar(sql, Acct, Opertype)
        If Not result Is Nothing Then
            invoiceDate = CDate(result)
        End If

        Return invoiceDate
    End Function

    ''' <summary>
    ''' Falls back to the current time when the operation has no row.
    ''' </summary>
    Private Function GetOperationDate(ByVal Acct As Long, ByVal Opertype As Integer) As Date
        Dim operationDate As Date = Now
        Dim sql As String
        Dim result As Object

        sql = "SELECT Date FROM operations WHERE Acct = ? AND OperType = ?"
        result = DbApplication.ExecuteScalar(sql, Acct, Opertype)
        If Not result Is Nothing Then
            operationDate = CDate(result)
        End If

        Return operationDate
    End Function

    ''' <summary>
    ''' Builds a receipt line per operation line. The gross price is PriceOut + VATOut * (1 + the
    ''' integer value of VATPrice), and the VAT percentage is divided by 100. A read error is
    ''' reported, and the lines read so far are returned; the reader is always closed.
    ''' </summary>
    Private Function GetReceipt(ByVal Acct As Long, ByVal Opertype As Integer) As WarehousePro.CashReceipt
        Dim receipt As New WarehousePro.CashReceipt
        Dim sql As String = "SELECT g.Code, g.Name2, o.Qtty, (o.PriceOut + o.VATOut * (1 + (" & CInt(Config.VATPrice) & "))) AS PriceOut, vg.Code AS VATCode, vg.VATValue/100 AS VatValue "
        sql += " FROM ((operations o "
        sql += " LEFT JOIN goods g ON g.ID = o.GoodID)"
        sql += " LEFT JOIN vatgroups vg ON vg.ID = g.TaxGroup)"
        sql += " WHERE Acct = ? AND OperType = ?"
        Dim dr As IDataReader = DbApplication.ExecuteReader(sql, Acct, Opertype)
        Try
            While dr.Read
                Dim line As New WarehousePro.ReceiptLine
                line.Code = dr.GetString(0)
                line.Name = dr.GetString(1)
                line.Quantity = dr.GetDouble(2)
                line.Price = dr.GetDouble(3)
                line.VATCode = dr.GetString(4)
                line.VATValue = dr.GetDouble(5)
                receipt.ReceiptLines.Add(line)
            End While
        Catch ex As Exception
            Controls.ErrorReport.ShowError(ex, "GetReceipt", "")
        Finally
            dr.Close()
            dr.Dispose()
        End Try

        Return receipt
    End Function

    ''' <summary>
    ''' Sales of the operation per VAT group, priced the same way as GetReceipt. A query error is
    ''' reported and an empty table is returned.
    ''' </summary>
    Private Function GetOperationGroupedByVAT(ByVal Acct As Long, ByVal Opertype As Integer) As DataTable
        Dim result As New DataTable
        Dim sql As String = "SELECT SUM(o.Qtty*(o.PriceOut + o.VATOut * (1 + (" & CInt(Config.VATPrice) & ")))) AS [SaleSum], vg.Code AS VATCode, vg.VATValue/100 AS VatValue "
        sql += " FROM ((operations o "
        sql += " LEFT JOIN goods g ON g.ID = o.GoodID)"
        sql += " LEFT JOIN vatgroups vg ON vg.ID = g.TaxGroup)"
        sql += " WHERE Acct = ? AND OperType = ?"
        sql += " GROUP BY vg.Code, vg.VATValue"
        Try
            result = DbApplication.ExecuteDataset(sql, Acct, Opertype).Tables(0).Copy
        Catch ex As Exception
            Controls.ErrorReport.ShowError(ex, "GetOperationGroupedByVAT", "")
        End Try

        Return result

    End Function


    ''' <summary>
    ''' Reserves the next payment-document number by inserting its PA key into nextacct. For
    ''' example, "PA0000000041" leads to 42 and "PA0000000042". A failed insert recomputes the
    ''' number and retries for up to 120 seconds; after that the conflict is logged and 0 is
    ''' returned, which PrintDocument turns into an exception.
    ''' </summary>
    Private Function GetNextAcct() As Long
        Dim supposedNextAcct As Long
        Dim supposedNextAcctString As String

        supposedNextAcct = GetSupposedNextAcct()
        supposedNextAcctString = CreateNextAcctStringFromNextAcct(supposedNextAcct)

        Dim timeOut As DateTime = DateTime.Now.AddSeconds(120) 'System could hang for 2-3 minutes
        Dim success As Boolean = False
        While success = False
            Try
                DbApplication.ExecuteNonQuery("INSERT INTO nextacct (NextAcct) VALUES (?)", supposedNextAcctString)
                success = True
            Catch ex As Exception
                If DateTime.Now <= timeOut Then
                    supposedNextAcct = GetSupposedNextAcct()
                    supposedNextAcctString = CreateNextAcctStringFromNextAcct(supposedNextAcct)
                Else
                    WriteError(New Exception(Dictionary.GetResource("strNextAcctConflict")), "Payments.GetNextAcct.TimeOut")
                    supposedNextAcct = 0
                    Exit While
                End If
            End Try
        End While
        If success Then
            Return supposedNextAcct
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Because keys are zero-padded to ten digits, the text MAX of the PA keys is also the numeric
    ''' maximum. A NULL maximum fails the cast and returns 1, and any other error returns 0.
    ''' </summary>
    Private Function GetSupposedNextAcct() As Long

        Dim nextAcctString As String
        Try
            Dim sql As String = "SELECT MAX(NextAcct) FROM nextacct WHERE NextAcct LIKE 'PA%'"
            nextAcctString = CStr(DbApplication.ExecuteScalar(sql))
        Catch ex As InvalidCastException
            Return 1 ' Should always insert
        Catch ex As Exception
            Return 0 ' Error in database
        End Try

        'Everything is all right - get the next number
        Return GetNextAcctFromString(nextAcctString) + 1
    End Function

    ''' <summary>
    ''' Drops the two-character prefix and parses the rest, so "PA0000000041" gives 41.
    ''' </summary>
    Private Function GetNextAcctFromString(ByVal nextAcctString As String) As Long
        Return CLng(nextAcctString.Substring(paymentPrefix.Length))
    End Function

    Private Function CreateNextAcctStringFromNextAcct(ByVal docNo As Long) As String
        Return String.Format("{0}{1}", paymentPrefix, Format(docNo, acctFormat))
    End Function

#End Region 'Methods

#End Region 'Functions/Subs

    ''' <summary>
    ''' SingleDocument comes from the constructors that take one account or a Payment.
    ''' MultipleDocuments and Deduction come from the list constructor and change the operation-type
    ''' filter and the per-document object lookup.
    ''' </summary>
    Public Enum CalculationMode
        SingleDocument = 0
        MultipleDocuments = 1
        Deduction = 2
    End Enum

End Class
End Namespace
