Imports System.IO
Imports System.Windows.Forms
Imports NPOI.HSSF.UserModel
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Nomenclatures
Imports Telbebex.Operations
Imports Telbebex.Operations.PaymentsImport
Imports Telbebex.Setup
Imports Xunit

''' <summary>
''' Payments of sales on the warehouse database (MariaDB): the payment window (a part of a sale), the mixed payment of
''' the touch screen sale (split in two, or with an advance the partner paid before in the advance payment window), and
''' the import of a bank statement. A partner, location and user of their own; the sales are saved as the sale saves
''' them (operations row, its due in payments).
''' </summary>
' Its windows and the program's shared settings (Security, Delegates) are not used side by side with other tests.
<Collection("Whole database")>
Public Class PaymentsTests
    Implements IDisposable

    ''' <summary>
    ''' The partner's bank account: the constructor stores it as the partner's BankAcct, and the
    ''' statement rows carry it so the bank import can match the partner by IBAN.
    ''' </summary>
    Private Const Iban As String = "BG80BNBG96611020345678"
    ''' <summary>
    ''' The number this test instance draws. It serves as the sale's document number and is built
    ''' into every code and name the test adds, which is how Dispose finds those rows again.
    ''' </summary>
    Private ReadOnly m_Key As Integer = TestData.UniqueNumber()
    ''' <summary>
    ''' Each test instance opens its own connection, and Dispose closes it.
    ''' </summary>
    Private ReadOnly m_Database As Data.Database = TestData.OpenDatabase()
    Private ReadOnly m_Config As Configuration
    Private ReadOnly m_UserID As Integer
    Private ReadOnly m_PartnerID As Integer
    Private ReadOnly m_ObjectID As Integer
    ''' <summary>
    ''' Collects the texts of the message boxes that CloseMessages, Answer and WhenShown dismiss, so
    ''' tests can assert that an error was shown or that none was.
    ''' </summary>
    Private ReadOnly m_Messages As New List(Of String)
    ''' <summary>
    ''' Read before the constructor changes the thread's culture, so Dispose can put it back for the
    ''' tests that run after this one.
    ''' </summary>
    Private ReadOnly m_Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
    ''' <summary>
    ''' Holds the written bank statements and the device manager's fiscal printer journal; Dispose
    ''' deletes it with everything in it.
    ''' </summary>
    Private ReadOnly m_Folder As String = TestData.NewFolder()

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test gets its own user, partner and
    ''' location. The order matters: the user must exist before NewConfig takes its ID, and the
    ''' location before it is set on the configuration.
    ''' </summary>
    Public Sub New()
        ' The program's dates and sums as in its country (dd.MM.yyyy, a point), as the documents manager sets them.
        Threading.Thread.CurrentThread.CurrentCulture = SetCultureBG()
        m_UserID = TestData.AddUser(m_Database, m_Key)
        ' Company is set to "Client " plus the key, the text the statements put in their
        ' ordering-party column; the import can then find the partner by company when no IBAN is
        ' given.
        m_Database.ExecuteNonQuery("INSERT INTO partners (Code, Company, Company2, BankAcct) VALUES (?, ?, ?, ?)", "P" & m_Key, "Client " & m_Key, "Client " & m_Key, Iban)
        ' The insert returns no ID, so the row is read back by the code just inserted.
        m_PartnerID = CInt(m_Database.ExecuteScalar("SELECT ID FROM partners WHERE Code = ?", "P" & m_Key))
        m_Database.ExecuteNonQuery("INSERT INTO objects (Code, Name, Name2) VALUES (?, ?, ?)", "O" & m_Key, "Shop " & m_Key, "Shop " & m_Key)
        m_ObjectID = CInt(m_Database.ExecuteScalar("SELECT ID FROM objects WHERE Code = ?", "O" & m_Key))
        ' The advance payment window picks this VAT group by its name; cleanup also deletes it by
        ' name.
        m_Database.ExecuteNonQuery("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "B", "VAT " & m_Key, 20)
        ' Standard printing is set to Never, so saving a payment opens no print step.
        m_Config = DocumentsTestData.NewConfig(m_Database, m_UserID, Configuration.TStandartPrint.Never)
        m_Config.ObjectID = m_ObjectID
        ' The payment forms open with no paid sum filled in, and each test types its own. SaveSale
        ' depends on this to save a sale unpaid.
        m_Config.PaymentMethod = Configuration.TPaymentMethod.pmAlwaysEmpty
    End Sub

    ''' <summary>
    ''' The steps run in a fixed order. The advance numbers are read from payments before those rows
    ''' are deleted. The location's payment, cash book and operation rows go before the partner and
    ''' location they point to.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = m_Culture
        ' The numbers the advance payments took.
        For Each row As DataRow In m_Database.ExecuteDataset("SELECT Acct FROM payments WHERE PartnerID = ? AND OperType = ?", m_PartnerID, CInt(TOperType.AdvancePayment)).Tables(0).Rows
            ' Each advance payment takes a document number; it is kept in nextacct as "AP"
            ' followed by the payment's Acct. Each such number is released here.
            m_Database.ExecuteNonQuery("DELETE FROM nextacct WHERE NextAcct = ?", "AP" & CStr(row("Acct")))
        Next
        For Each table As String In New String() {"payments", "cashbook", "operations"}
            m_Database.ExecuteNonQuery("DELETE FROM " & table & " WHERE ObjectID = ?", m_ObjectID)
        Next
        ' Catches the partner's payment rows that carry another location or none, which the loop
        ' above does not reach.
        m_Database.ExecuteNonQuery("DELETE FROM payments WHERE PartnerID = ?", m_PartnerID)
        ' The payment type that NewPaymentType_IsSavedAndSelected_AndCanBeEdited renames; it is
        ' found by its final name.
        m_Database.ExecuteNonQuery("DELETE FROM paymenttypes WHERE Name = ?", "Gift voucher " & m_Key)
        m_Database.ExecuteNonQuery("DELETE FROM partners WHERE ID = ?", m_PartnerID)
        m_Database.ExecuteNonQuery("DELETE FROM objects WHERE ID = ?", m_ObjectID)
        m_Database.ExecuteNonQuery("DELETE FROM vatgroups WHERE Name = ?", "VAT " & m_Key)
        TestData.Remove(m_Database, m_Key)
        m_Database.Dispose()
        ' The second argument makes the delete recursive, so the statements and the printer
        ' journal go with the folder.
        Directory.Delete(m_Folder, True)
    End Sub

    ''' <summary>The goods of a sale of the partner, number acct, of total (its operations row).</summary>
    Private Sub AddSale(ByVal acct As Integer, ByVal total As Double)
        ' One row of quantity 1 priced at the whole total, so the sale's sum equals total.
        m_Database.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceOut, [Date], UserID) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                   CInt(TOperType.Sale), acct, 0, m_PartnerID, m_ObjectID, m_UserID, 1, -1, total, Date.Today, m_UserID)
    End Sub

    ''' <summary>A sale saved unpaid (its payment dialog left empty): its goods and its due.</summary>
    Private Sub SaveSale(ByVal acct As Integer, ByVal total As Double)
        ' The goods come first. The due row that follows is then booked through the Payments
        ' class, as the sale saves it: a debt of total with nothing paid.
        AddSale(acct, total)
        Dim due As New Payment With {.Acct = acct, .OperType = TOperType.Sale, .PartnerID = m_PartnerID, .PaymentDate = Date.Today,
                                     .EndDate = Date.Today.ToShortDateString(), .DebtSum = total, .PaymentTypeID = 1, .TransactionNumber = " "}
        Using payment As New Payments(m_Database, m_Database, m_Config, due, m_ObjectID, m_UserID)
            payment.CommitChanges(acct)
        End Using
    End Sub

    ''' <summary>What is still due of a sale (its due less its payments).</summary>
    Private Function Due(ByVal acct As Integer) As Double
        ' A due row counts with Mode -1 and a paid row with Mode 1, so the two cancel. For
        ' example, a due of 7.20 gives +7.20 and a payment of 3.60 gives -3.60, leaving 3.60.
        Return CDbl(m_Database.ExecuteScalar("SELECT SUM(Qtty * Mode * -1) FROM payments WHERE Acct = ? AND OperType = ?", acct, CInt(TOperType.Sale)))
    End Function

    ''' <summary>
    ''' Sums only the paid rows (Mode 1) of one payment type on the sale. Tests use it to see which
    ''' type a sum was booked under.
    ''' </summary>
    Private Function Paid(ByVal acct As Integer, ByVal paymentType As Integer) As Double
        Return CDbl(m_Database.ExecuteScalar("SELECT SUM(Qtty) FROM payments WHERE Acct = ? AND OperType = ? AND Mode = 1 AND Type = ?",
                                             acct, CInt(TOperType.Sale), paymentType))
    End Function

    ''' <summary>The cash book total of the location (in less out).</summary>
    Private Function CashBalance() As Double
        ' Profit times Sign adds money in and subtracts money out, so a payment lowered after it
        ' was booked shows as the net amount.
        Return CDbl(m_Database.ExecuteScalar("SELECT SUM(Profit * Sign) FROM cashbook WHERE ObjectID = ?", m_ObjectID))
    End Function

    ''' <summary>The touch screen sale's payment (MixedPaymentForm) of a sale of debt: paid by the amounts per payment type ID.</summary>
    Private Function MixedPayment(ByVal debt As Double, ByVal ParamArray amounts() As Double) As MixedPaymentForm
        ' amounts comes in pairs of payment type ID and sum. For example, MixedPayment(7.2, 1,
        ' 4.0) puts 4.00 on type 1. The type's row must already exist in PaymentsTable, or Select
        ' returns nothing and indexing it fails.
        Dim form As New MixedPaymentForm(m_Database, m_Database, m_Config)
        form.InitPaymentData(debt, m_PartnerID)
        form.InitializeData(TPaymentType.Combined, 0)
        For i As Integer = 0 To amounts.Length - 1 Step 2
            form.PaymentsTable.Select("PaymentTypeID = " & CInt(amounts(i)))(0)("PaidAmount") = amounts(i + 1)
        Next
        Return form
    End Function

    ''' <summary>Books the due and the mixed payment of the sale acct, as the touch screen sale does when it is saved.</summary>
    Private Sub SaveSalePayment(ByVal acct As Integer, ByVal debt As Double, ByVal form As MixedPaymentForm)
        ' The sale is given the same document number as the goods row from AddSale, so its payment
        ' books against that sale.
        Dim sale As New Sale(m_Database, m_Database, m_Config) With {.DocNumber = acct, .DocDate = Date.Today, .ObjectID = m_ObjectID, .OperatorID = m_UserID}
        sale.PartnerID = m_PartnerID
        sale.InitPayment(True, acct)
        ' Copies the sums typed in the mixed payment form into the sale's own payment table
        ' against the debt. The commit below then writes both the due and the paid rows.
        sale.PatchPaymentTable(debt, form.PaymentsTable)
        sale.Payment.CommitChanges(acct)
    End Sub

    <Fact>
    Public Sub PayingHalfOfASale_LeavesTheOtherHalfDue()
        ' A sale of 7.20 saved with nothing paid; the window below should show all of it as the
        ' debt.
        SaveSale(m_Key, 7.2)

        ' PaymentsForm, Pay on the sale: the payment window, its paid sum typed in, OK; the payment is then saved.
        Dim payment As New Payments(m_Database, m_Database, m_Config, m_Key, TOperType.Sale, m_PartnerID, m_ObjectID, m_UserID)
        Using form As New PaymentsEditForm(payment)
            ' Shown so the form's controls are created and bound before they are read and typed
            ' into.
            form.Show()
            ' Two decimals and a point, because the constructor set the culture the program uses.
            Assert.Equal("7.20", Find(Of TextBox)(form, "tbDebtSum").Text)
            Find(Of TextBox)(form, "tbPaidSum").Text = "3.60"
            Find(Of Button)(form, "btnOK").PerformClick()
            Assert.Equal(DialogResult.OK, form.DialogResult)
        End Using
        ' The form only fills the payment object; nothing reaches the database until
        ' CommitChanges. Trace: 7.20 due less 3.60 paid leaves 3.60 due, and the 3.60 paid in cash
        ' enters the cash book.
        payment.CommitChanges()
        payment.Dispose()

        Assert.Equal(3.6, Due(m_Key), 6)
        Assert.Equal(3.6, Paid(m_Key, 1), 6)
        Assert.Equal(3.6, CashBalance(), 6)
    End Sub

    <Fact>
    Public Sub PaymentInElectronicPoints_Lowered_TakesTheDifferenceOutOfTheCashBook()
        SaveSale(m_Key, 7.2)
        ' Paid in full in electronic points (type 5), then the payment lowered to 3.60.
        Using payment As New Payments(m_Database, m_Database, m_Config, m_Key, TOperType.Sale, m_PartnerID, m_ObjectID, m_UserID)
            ' The last row of PaymentTable is the payment row the window fills, after the loaded
            ' due.
            Dim paid As DataRow = payment.PaymentTable.Rows(payment.PaymentTable.Rows.Count - 1)
            paid("Qtty") = 7.2
            paid("Type") = 5
            payment.CommitChanges()
        End Using
        ' A second Payments object reloads the sale, so the type 5 row is the one saved by the
        ' first commit.
        Using payment As New Payments(m_Database, m_Database, m_Config, m_Key, TOperType.Sale, m_PartnerID, m_ObjectID, m_UserID)
            payment.PaymentTable.Select("Mode = 1 AND Type = 5")(0)("Qtty") = 3.6
            payment.CommitChanges()
        End Using

        Assert.Equal(3.6, Paid(m_Key, 5), 6)
        ' The cash book gets 7.20 in from the first commit and 3.60 out from the second, leaving
        ' 3.60.
        Assert.Equal(3.6, CashBalance(), 6)
    End Sub

    <Fact>
    Public Sub PartPaymentOfASale_OutsideBulgaria_PrintsItsReceiptByTheDocumentNumber()
        SaveSale(m_Key, 7.2)
        ' Receipts go to the fiscal printer of the device manager (its journal in the test's folder).
        Environment.SetEnvironmentVariable("TELBEBEX_DEVICES_DIR", m_Folder)
        m_Config.Country = TCountry.Croatia
        m_Config.FPPrintSource = Configuration.TPrintReceiptSource.PrintToDeviceManager
        ' Dismisses any message box the receipt printing opens while the test waits, and records
        ' its text.
        Dim closer As Timer = CloseMessages(m_Messages)
        Try
            Using payment As New Payments(m_Database, m_Database, m_Config, m_Key, TOperType.Sale, m_PartnerID, m_ObjectID, m_UserID)
                payment.PaymentTable.Rows(payment.PaymentTable.Rows.Count - 1)("Qtty") = 3.6
                ' Only the paid row is filled in memory; the receipt is printed without committing
                ' the payment.
                Assert.True(payment.PrintReceipt())
            End Using
        Finally
            closer.Dispose()
            ' The variable and the receipt rows are cleared even when printing throws, so later
            ' tests do not print into this folder.
            Environment.SetEnvironmentVariable("TELBEBEX_DEVICES_DIR", Nothing)
            m_Database.ExecuteNonQuery("DELETE FROM ecrreceipts WHERE UserID = ?", m_UserID)
        End Try

        ' The document number is padded to ten digits. For example, a key of 123 prints as
        ' "0000000123".
        Assert.Contains("Paid by document " & m_Key.ToString("0000000000"), File.ReadAllText(Path.Combine(m_Folder, "fiscal-printer.txt")))
    End Sub

    <Fact>
    Public Sub PaymentOfThePartnersDocuments_GivenNone_PrintsItsPaymentDocument()
        SaveSale(m_Key, 7.2)
        ' No documents chosen: the payment takes every document of the partner that is still due.
        Using payment As New Payments(m_Database, m_Database, m_Config, TOperType.Sale, m_PartnerID, New List(Of DocumentData), False, m_ObjectID)
            Assert.Equal(7.2, CDbl(payment.PaymentTable.Rows(0)("Qtty")), 6)
            payment.PrintDocument("GroupPayment")
        End Using
    End Sub

    <Fact>
    Public Sub MixedPayment_SplitsTheSaleInCashAndCard()
        ' Only the goods row is added; the due is booked together with the payment by
        ' SaveSalePayment.
        AddSale(m_Key, 7.2)

        Dim form As MixedPaymentForm = MixedPayment(7.2, 1, 4.0)
        ' 4.00 in cash covers only part of 7.20, so OK stays disabled while 3.20 is unpaid.
        Assert.False(Find(Of Button)(form, "btnOK").Enabled)
        ' With 3.20 on type 3, the sums reach 7.20 and OK becomes enabled.
        form.PaymentsTable.Select("PaymentTypeID = 3")(0)("PaidAmount") = 3.2
        Assert.True(Find(Of Button)(form, "btnOK").Enabled)
        SaveSalePayment(m_Key, 7.2, form)
        form.Dispose()

        ' 4.00 plus 3.20 settles the 7.20 due in full.
        Assert.Equal(0, Due(m_Key), 6)
        Assert.Equal(4.0, Paid(m_Key, 1), 6)
        Assert.Equal(3.2, Paid(m_Key, 3), 6)
        ' Only the cash goes into the cash book.
        Assert.Equal(4.0, CashBalance(), 6)
    End Sub

    <Fact>
    Public Sub MixedPayment_OfAmountsThatMakeUpTheDebt_EnablesOK()
        ' 0.70 + 0.10 comes out a hair below 0.80 in floating point.
        Dim form As MixedPaymentForm = MixedPayment(0.8, 1, 0.7, 3, 0.1)
        ' The button is expected to be enabled even though the two floating-point sums miss 0.80
        ' by a rounding error.
        Assert.True(Find(Of Button)(form, "btnOK").Enabled)
        form.Dispose()
    End Sub

    <Fact>
    Public Sub AdvancePayment_IsUsedByALaterSale()
        ' The advance payment window for the partner: 5.00 in cash.
        Using form As New AdvancePaymentForm(m_Database, m_Database, m_Config, m_PartnerID)
            form.Show()
            ' The sum is typed as text, read in the culture the constructor set.
            Find(Of TextBox)(form, "tbDebtSum").Text = "5.00"
            Find(Of ComboBox)(form, "cbPaymentType").SelectedValue = 1
            ' The VAT group is chosen by the ID of the group the constructor added.
            Find(Of ComboBox)(form, "cbVATGroup").SelectedValue = CInt(m_Database.ExecuteScalar("SELECT ID FROM vatgroups WHERE Name = ?", "VAT " & m_Key))
            ' OK saves the advance for the partner.
            Find(Of Button)(form, "btnOK").PerformClick()
        End Using
        ' Built before the sale exists, this form reads the partner's advances; 5.00 should be
        ' offered.
        Dim before As New MixedPaymentForm(m_Database, m_Database, m_Config)
        before.InitPaymentData(7.2, m_PartnerID)
        Assert.Equal(5.0, before.GetAdvancedPaymentAmount(), 6)

        ' A later sale of 7.20: the mixed payment offers the advance; 5.00 of it and 2.20 in cash.
        AddSale(m_Key, 7.2)
        ' Cash of 2.20 plus the 5.00 advance below makes up the 7.20 debt.
        Dim sale As MixedPaymentForm = MixedPayment(7.2, 1, 2.2)
        ' The advance is a row of the payments table flagged IsAdvancedPayment; the boolean
        ' column's name alone serves as the filter.
        sale.PaymentsTable.Select("IsAdvancedPayment")(0)("PaidAmount") = 5.0
        Assert.True(Find(Of Button)(sale, "btnOK").Enabled)
        SaveSalePayment(m_Key, 7.2, sale)

        Assert.Equal(0, Due(m_Key), 6)
        ' Once the sale is saved, the advance is used up, so the same form reports nothing left.
        Assert.Equal(0, sale.GetAdvancedPaymentAmount(), 6)
        sale.Dispose()
        before.Dispose()
    End Sub

    <Fact>
    Public Sub AdvancePayment_WhoseReceiptFailsToPrint_IsNotKept()
        ' Receipts are printed, but no fiscal printer is chosen to print them.
        m_Config.PrintToFP = True
        Dim closer As Timer = CloseMessages(m_Messages)
        Using form As New AdvancePaymentForm(m_Database, m_Database, m_Config, m_PartnerID)
            form.Show()
            Find(Of TextBox)(form, "tbDebtSum").Text = "5.00"
            Find(Of ComboBox)(form, "cbPaymentType").SelectedValue = 1
            Find(Of ComboBox)(form, "cbVATGroup").SelectedValue = CInt(m_Database.ExecuteScalar("SELECT ID FROM vatgroups WHERE Name = ?", "VAT " & m_Key))
            Find(Of CheckBox)(form, "chbPrintReceipt").Checked = True
            Find(Of Button)(form, "btnOK").PerformClick()
        End Using
        ' Stopped only after the window is closed, so the error message raised by OK is dismissed
        ' and recorded.
        closer.Dispose()

        Assert.NotEmpty(m_Messages)
        ' The failed receipt must leave no payment row for the partner.
        Assert.Equal(0, CInt(m_Database.ExecuteScalar("SELECT COUNT(*) FROM payments WHERE PartnerID = ?", m_PartnerID)))
    End Sub

    <Fact>
    Public Sub AdvancePayment_WhoseCashBookEntryIsRefused_IsNotKept()
        ' A trigger of the database refuses the cash book entry of the advance.
        Dim trigger As String = "refuse_" & m_Key
        ' SIGNAL with state 45000 raises an error that aborts the insert. The condition limits it
        ' to this test's location, so other cash book inserts pass.
        m_Database.ExecuteNonQuery("CREATE TRIGGER " & trigger & " BEFORE INSERT ON cashbook FOR EACH ROW " &
                                   "IF NEW.ObjectID = " & m_ObjectID & " THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Refused'; END IF")
        Dim kept As Integer
        Try
            Using payment As New Payments(m_Database, m_Database, m_Config, TOperType.OPER_INCOM_AV_PAY, m_PartnerID, Nothing, False, m_ObjectID)
                ' The refused cash book insert must reach the caller as an exception.
                Assert.ThrowsAny(Of Exception)(Sub() payment.AdvancePayment(5.0, TPaymentType.Cash, 1, m_PartnerID, m_ObjectID, 0, 0))
            End Using
            ' Counted before the trigger is dropped; the finally block runs even when the
            ' assertion above fails.
            kept = CInt(m_Database.ExecuteScalar("SELECT COUNT(*) FROM payments WHERE PartnerID = ?", m_PartnerID))
        Finally
            ' Dropped in finally so the trigger never outlives the test.
            m_Database.ExecuteNonQuery("DROP TRIGGER IF EXISTS " & trigger)
        End Try

        Assert.Equal(0, kept)
    End Sub

    <Fact>
    Public Sub AnnullingTheAdvancesOfAPartner_KeepsTheAdvanceNumberOfAnotherPartner()
        Using form As New AdvancePaymentForm(m_Database, m_Database, m_Config, m_PartnerID)
            form.Show()
            Find(Of TextBox)(form, "tbDebtSum").Text = "5.00"
            Find(Of ComboBox)(form, "cbPaymentType").SelectedValue = 1
            Find(Of ComboBox)(form, "cbVATGroup").SelectedValue = CInt(m_Database.ExecuteScalar("SELECT ID FROM vatgroups WHERE Name = ?", "VAT " & m_Key))
            Find(Of Button)(form, "btnOK").PerformClick()
        End Using
        ' Another partner's advance, number m_Key.
        m_Database.ExecuteNonQuery("INSERT INTO partners (Code, Company, Company2) VALUES (?, ?, ?)", "Q" & m_Key, "Other " & m_Key, "Other " & m_Key)
        Dim other As Integer = CInt(m_Database.ExecuteScalar("SELECT ID FROM partners WHERE Code = ?", "Q" & m_Key))
        ' The other partner's advance uses the key as its number. It carries this location, so
        ' Dispose removes its payment row.
        m_Database.ExecuteNonQuery("INSERT INTO payments (Acct, OperType, PartnerID, Qtty, Mode, ObjectID) VALUES (?, ?, ?, ?, ?, ?)", m_Key, CInt(TOperType.AdvancePayment), other, 3.0, 1, m_ObjectID)
        ' The number the other partner's advance holds; annulling this partner's advances must
        ' leave it.
        m_Database.ExecuteNonQuery("INSERT INTO nextacct (NextAcct) VALUES (?)", "AP" & m_Key)

        ' Annul: the advances of this partner only.
        Using answers As Timer = DocumentsTestData.Answer("Yes", m_Messages), form As New AdvancePaymentForm(m_Database, m_Database, m_Config, m_PartnerID)
            form.Show()
            Find(Of Button)(form, "btnDeleteDoc").PerformClick()
        End Using
        ' Read before the cleanup below. A count of 1 means the other partner's number survived.
        Dim kept As Integer = CInt(m_Database.ExecuteScalar("SELECT COUNT(*) FROM nextacct WHERE NextAcct = ?", "AP" & m_Key))
        ' Removed here because Dispose releases only the numbers of this test's own partner.
        m_Database.ExecuteNonQuery("DELETE FROM nextacct WHERE NextAcct = ?", "AP" & m_Key)
        m_Database.ExecuteNonQuery("DELETE FROM partners WHERE ID = ?", other)

        Assert.Equal(1, kept)
    End Sub

    <Fact>
    Public Sub BankStatement_OfTwoRows_IsImportedAsTwoPayments()
        ' Two unpaid sales, numbered key and key + 1, of 7.20 and 12.30.
        SaveSale(m_Key, 7.2)
        SaveSale(m_Key + 1, 12.3)
        Dim statement As String = Path.Combine(m_Folder, "statement.xls")
        ' Each row's reason names its invoice, and its sum equals that sale's due, so each payment
        ' can settle exactly one sale.
        WriteStatement(statement, New Object() {Date.Today.ToString("dd.MM.yyyy"), 7.2, Iban, "Client " & m_Key, "Invoice " & m_Key},
                                  New Object() {Date.Today.ToString("dd.MM.yyyy"), 12.3, Iban, "Client " & m_Key, "Invoice " & (m_Key + 1)})

        ImportStatement(statement)

        Assert.Equal(0, Due(m_Key), 6)
        Assert.Equal(0, Due(m_Key + 1), 6)
        ' Bank payments are booked as payment type 2.
        Assert.Equal(7.2, Paid(m_Key, 2), 6)
        Assert.Equal(12.3, Paid(m_Key + 1, 2), 6)
        ' The partner owes nothing more, as the next sale's payment window counts it.
        Using payment As New Payments(m_Database, m_Database, m_Config, m_Key, TOperType.Sale, m_PartnerID, m_ObjectID, m_UserID)
            ' Counts the partner's due from the database as the payment window does; both sales
            ' are settled, so nothing remains.
            Assert.Equal(0, payment.CalculatePartnerDueFromDatabase(m_PartnerID, TOperType.Sale), 6)
        End Using
    End Sub

    <Fact>
    Public Sub BankStatement_OfTwoEqualPaymentsForOneDebt_GivesTheDebtToTheFirstOnly()
        SaveSale(m_Key, 7.2)
        Dim statement As String = Path.Combine(m_Folder, "statement.xls")
        ' Two payments of 7.20 with the same reason, both matching the one 7.20 sale.
        WriteStatement(statement, New Object() {Date.Today.ToString("dd.MM.yyyy"), 7.2, Iban, "Client " & m_Key, "Invoice " & m_Key},
                                  New Object() {Date.Today.ToString("dd.MM.yyyy"), 7.2, Iban, "Client " & m_Key, "Invoice " & m_Key})

        Dim closer As Timer = CloseMessages(m_Messages)
        Using form As New PaymentsImportForm(m_Database, m_Config)
            form.Show()
            Find(Of TextBox)(form, "tbImportFile").Text = statement
            Find(Of ComboBox)(form, "cmbBankName").SelectedIndex = 0
            ' Next only builds the preview. Finish is never clicked, so nothing is booked.
            Find(Of Button)(form, "btnNext").PerformClick()

            ' The debt is the one group of both payments (listed once) and is marked for the first of them only.
            Dim debt As DataRow = CType(Find(Of DataGridView)(form, "dgvImportPreview").DataSource, DataTable).Rows(0)
            ' Both payments fall in group "0", so the debt is listed once.
            Assert.Equal("0", CStr(debt("Group")))
            ' PaymentID 0 ties the debt to the first payment of the statement; the second is left
            ' without it.
            Assert.Equal(0, CInt(debt("PaymentID")))
        End Using
        closer.Dispose()
    End Sub

    <Fact>
    Public Sub BankStatement_PaymentOfTwoDebtsWithCents_PaysBoth()
        ' 1.10 + 2.20 comes out a hair above 3.30 in floating point.
        SaveSale(m_Key, 1.1)
        SaveSale(m_Key + 1, 2.2)
        Dim statement As String = Path.Combine(m_Folder, "statement.xls")
        ' One payment of 3.30 whose reason names neither sale, so it can match only by adding up
        ' both dues.
        WriteStatement(statement, New Object() {Date.Today.ToString("dd.MM.yyyy"), 3.3, Iban, "Client " & m_Key, "Invoices"})

        ImportStatement(statement)

        ' Both sales settled, so the sum of 1.10 and 2.20 was taken as equal to 3.30 despite the
        ' rounding error.
        Assert.Equal(0, Due(m_Key), 6)
        Assert.Equal(0, Due(m_Key + 1), 6)
    End Sub

    <Fact>
    Public Sub BankStatement_PaymentThatMatchesNoDebt_KeepsItsWholeSumRemaining()
        SaveSale(m_Key, 7.2)
        Dim statement As String = Path.Combine(m_Folder, "statement.xls")
        ' 5.00 matches neither the 7.20 due nor any other, so none of it is applied.
        WriteStatement(statement, New Object() {Date.Today.ToString("dd.MM.yyyy"), 5.0, Iban, "Client " & m_Key, "Invoice " & m_Key})

        Dim closer As Timer = CloseMessages(m_Messages)
        Using form As New PaymentsImportForm(m_Database, m_Config)
            form.Show()
            Find(Of TextBox)(form, "tbImportFile").Text = statement
            Find(Of ComboBox)(form, "cmbBankName").SelectedIndex = 0
            Find(Of Button)(form, "btnNext").PerformClick()
            ' Each row of the payments preview is bound to an ExternalPayment; its PaidBalance is
            ' what remains unapplied.
            Dim payment As ExternalPayment = CType(Find(Of DataGridView)(form, "dgvPaymentsPreview").Rows(0).DataBoundItem, ExternalPayment)
            Assert.Equal(5.0, payment.PaidBalance, 6)
        End Using
        closer.Dispose()
    End Sub

    <Fact>
    Public Sub BankStatement_OfALayoutWithoutIBAN_FindsThePartnerByCompany()
        SaveSale(m_Key, 7.2)
        Dim statement As String = Path.Combine(m_Folder, "statement.xls")
        ' The IBAN cell is left empty, so only the company can identify the partner.
        WriteStatement(statement, New Object() {Date.Today.ToString("dd.MM.yyyy"), 7.2, "", "Client " & m_Key, "Invoice " & m_Key})
        ' The bank's layout maps no IBAN column.
        Dim layouts As String = Path.Combine(GetApplicationDataPath(), "ImportBanks.xml")
        File.WriteAllText(layouts, "<ImportBanks><Bank><Name>No IBAN</Name><Country>BG</Country><Date>A</Date><Sum>B</Sum><IBAN></IBAN>" &
                                   "<Company>D</Company><Description1>E</Description1><Description2></Description2></Bank></ImportBanks>")

        Try
            ImportStatement(statement)
        Finally
            ' Deleted in finally so the next import tests read their usual layouts.
            File.Delete(layouts)
        End Try

        ' The sale is settled, so the partner was found by the company in column D.
        Assert.Equal(0, Due(m_Key), 6)
    End Sub

    <Fact>
    Public Sub BankPaymentsImport_FromThePaymentsMenu_IsClosedByCancel()
        Using main As MainForm = TestData.OpenMainWindow(m_UserID)
            ' Menu texts include the ampersand of their access key, so the search matches them as
            ' written.
            Dim payments As ToolStripMenuItem = main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(menu) menu.Text = "P&ayments")
            payments.DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(item) item.Text = "&Bank payments import").PerformClick()
            ' Assert.Single both checks that exactly one import window opened and returns it for
            ' the Cancel click.
            Find(Of Button)(Assert.Single(main.MdiChildren.OfType(Of PaymentsImportForm)()), "btnCancel").PerformClick()
            ' Gives the window's closing a turn of the message loop before the children are
            ' checked.
            Application.DoEvents()
            Assert.Empty(main.MdiChildren.OfType(Of PaymentsImportForm)())
        End Using
    End Sub

    <Fact>
    Public Sub NewPaymentType_IsSavedAndSelected_AndCanBeEdited()
        Using form As New PaymentTypesForm(m_Database, m_Database)
            form.Show()
            ' New: the edit window, a name and its method, Save.
            Using dialog As Timer = WhenShown(Of PaymentTypesEditForm)(
                Sub(box)
                    Find(Of TextBox)(box, "tbName").Text = "Gift card " & m_Key
                    ' The combo box index follows the payment method's enum value.
                    Find(Of ComboBox)(box, "cmbPaymentType").SelectedIndex = CInt(TPaymentType.Card)
                    Find(Of Button)(box, "btnSave").PerformClick()
                End Sub, m_Messages)
                Find(Of Button)(form, "btnNew").PerformClick()
            End Using
            Dim types As DataGridView = Find(Of DataGridView)(form, "dgView")
            ' Exactly one row is selected after saving, and it must be the type just added.
            Dim added As DataGridViewRow = Assert.Single(types.SelectedRows.Cast(Of DataGridViewRow)())
            Assert.Equal("Gift card " & m_Key, CStr(CType(added.DataBoundItem, DataRowView)("Name")))

            ' The type the user added is the current one and not a built-in one: Edit opens it.
            Using dialog As Timer = WhenShown(Of PaymentTypesEditForm)(
                Sub(box)
                    Find(Of TextBox)(box, "tbName").Text = "Gift voucher " & m_Key
                    Find(Of Button)(box, "btnSave").PerformClick()
                End Sub, m_Messages)
                Find(Of Button)(form, "btnEdit").PerformClick()
            End Using
        End Using
        ' An empty list means neither save raised a message.
        Assert.Empty(m_Messages)
        ' The stored PaymentMethod is the combo box index plus one.
        Assert.Equal(CInt(TPaymentType.Card) + 1, CInt(m_Database.ExecuteScalar("SELECT PaymentMethod FROM paymenttypes WHERE Name = ?", "Gift voucher " & m_Key)))
    End Sub

    ''' <summary>Imports the statement in the bank payments window with the first bank layout: Next, then Finish.</summary>
    Private Sub ImportStatement(ByVal statement As String)
        ' Next builds the preview from the first bank layout, and Finish books the matched
        ' payments. Any message box on the way is closed and recorded.
        Using closer As Timer = CloseMessages(m_Messages), form As New PaymentsImportForm(m_Database, m_Config)
            form.Show()
            Find(Of TextBox)(form, "tbImportFile").Text = statement
            Find(Of ComboBox)(form, "cmbBankName").SelectedIndex = 0
            Find(Of Button)(form, "btnNext").PerformClick()
            Find(Of Button)(form, "btnFinish").PerformClick()
        End Using
    End Sub

    ''' <summary>A bank statement as the bank gives it: a header, then date, sum, IBAN, company and reason a row.</summary>
    Private Shared Sub WriteStatement(ByVal fileName As String, ByVal ParamArray rows As Object()())
        ' HSSFWorkbook writes the older binary .xls format of the spreadsheet program.
        Dim book As New HSSFWorkbook()
        Dim sheet As NPOI.SS.UserModel.ISheet = book.CreateSheet("Statement")
        Dim header As NPOI.SS.UserModel.IRow = sheet.CreateRow(0)
        ' The header takes row 0. Each title goes into the next free column, since the row's cell
        ' count grows by one per title.
        For Each title As String In New String() {"Date", "Amount", "IBAN", "Ordering party", "Reason"}
            header.CreateCell(header.Cells.Count).SetCellValue(title)
        Next
        For r As Integer = 0 To rows.Length - 1
            Dim row As NPOI.SS.UserModel.IRow = sheet.CreateRow(r + 1)
            For c As Integer = 0 To rows(r).Length - 1
                ' Doubles become numeric cells; everything else, the dates included, is written as
                ' text in the form given.
                If TypeOf rows(r)(c) Is Double Then
                    row.CreateCell(c).SetCellValue(CDbl(rows(r)(c)))
                Else
                    row.CreateCell(c).SetCellValue(CStr(rows(r)(c)))
                End If
            Next
        Next
        ' FileMode.Create overwrites a statement left by an earlier write in the same folder.
        Using stream As New FileStream(fileName, FileMode.Create)
            book.Write(stream)
        End Using
    End Sub

End Class
