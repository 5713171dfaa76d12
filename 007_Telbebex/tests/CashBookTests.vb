Imports System.Windows.Forms
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Operations
Imports Telbebex.Setup
Imports Xunit

''' <summary>
''' The cash book window (entries typed in its edit window, the totals) and the tips taken by an operator, on the
''' warehouse database (MariaDB): a location and users of their own.
''' </summary>
' Its windows and the program's shared settings (Security, Delegates) are not used side by side with other tests.
<Collection("Whole database")>
Public Class CashBookTests
    Implements IDisposable

    Private ReadOnly m_Key As Integer = TestData.UniqueNumber()
    Private ReadOnly m_Database As Data.Database = TestData.OpenDatabase()
    Private ReadOnly m_Config As Configuration
    Private ReadOnly m_UserID As Integer
    Private ReadOnly m_ObjectID As Integer
    Private ReadOnly m_Messages As New List(Of String)
    Private ReadOnly m_Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    Public Sub New()
        ' The program's dates and sums as in its country (dd.MM.yyyy, a point), as the documents manager sets them.
        Threading.Thread.CurrentThread.CurrentCulture = SetCultureBG()
        m_UserID = TestData.AddUser(m_Database, m_Key)
        m_Database.ExecuteNonQuery("INSERT INTO objects (Code, Name, Name2) VALUES (?, ?, ?)", "O" & m_Key, "Till " & m_Key, "Till " & m_Key)
        m_ObjectID = CInt(m_Database.ExecuteScalar("SELECT ID FROM objects WHERE Code = ?", "O" & m_Key))
        m_Config = DocumentsTestData.NewConfig(m_Database, m_UserID, Configuration.TStandartPrint.Never)
        m_Config.ObjectID = m_ObjectID
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = m_Culture
        m_Database.ExecuteNonQuery("DELETE FROM cashbook WHERE ObjectID = ?", m_ObjectID)
        m_Database.ExecuteNonQuery("DELETE FROM payments WHERE ObjectID = ?", m_ObjectID)
        m_Database.ExecuteNonQuery("DELETE FROM paymenttypes WHERE Name = ?", "Tip " & m_Key)
        m_Database.ExecuteNonQuery("DELETE FROM users WHERE Code = ?", "V" & m_Key)
        m_Database.ExecuteNonQuery("DELETE FROM objects WHERE ID = ?", m_ObjectID)
        TestData.Remove(m_Database, m_Key)
        m_Database.Dispose()
    End Sub

    ''' <summary>Adds an entry in the cash book window (New, its edit window filled in, OK), as the user does.</summary>
    Private Sub AddEntry(ByVal form As CashBookForm, ByVal description As String, ByVal amount As String, ByVal type As Integer)
        Dim edit As Timer = WhenShown(Of CashBookEditForm)(
            Sub(box)
                Find(Of ComboBox)(box, "cmbDescription").Text = description
                Find(Of TextBox)(box, "tbSum").Text = amount
                Find(Of ComboBox)(box, "cbType").SelectedIndex = type
                Find(Of Button)(box, "btnOK").PerformClick()
            End Sub, m_Messages)
        Find(Of Button)(form, "btnNew").PerformClick()
        edit.Dispose()
    End Sub

    ''' <summary>The "Remaining" of the total row (the first) of the monthly totals.</summary>
    Private Shared Function MonthlyBalance(ByVal form As CashBookForm) As Double
        Return CDbl(Find(Of DataGridView)(form, "dgViewTotalMonthly").Rows(0).Cells("Remaining").Value)
    End Function

    <Fact>
    Public Sub EntriesInAndOut_GiveTheBalance()
        Using form As New CashBookForm(New CashBook(m_Database, m_Database, m_Config))
            form.Show()
            Assert.Equal("Cash book", Find(Of Label)(form, "lblTitle").Text)
            AddEntry(form, "Change for the till", "100.00", 8)
            AddEntry(form, "Hall rent", "20.00", 7)
            AddEntry(form, "Cleaning", "30.50", 3)

            Dim entries As DataView = CType(Find(Of DataGridView)(form, "dgView").DataSource, DataView)
            Assert.Equal(3, entries.Count)
            Assert.Equal(89.5, MonthlyBalance(form), 6)
        End Using
        ' Paid in and revenue go in, the expense out.
        Assert.Equal(120.0, CDbl(m_Database.ExecuteScalar("SELECT SUM(Profit) FROM cashbook WHERE ObjectID = ? AND Sign = 1", m_ObjectID)), 6)
        Assert.Equal(30.5, CDbl(m_Database.ExecuteScalar("SELECT Profit FROM cashbook WHERE ObjectID = ? AND Sign = -1", m_ObjectID)), 6)
    End Sub

    <Fact>
    Public Sub DescriptionEndingFilter_TotalsTheShownEntries()
        Using form As New CashBookForm(New CashBook(m_Database, m_Database, m_Config))
            form.Show()
            AddEntry(form, "Change for the till", "100.00", 8)
            AddEntry(form, "Hall rent", "20.00", 7)
            ' A leading "~" looks for descriptions that end with the rest of the text.
            Find(Of TextBox)(form, "tbDescription").Text = "~rent"

            Assert.Equal(1, CType(Find(Of DataGridView)(form, "dgView").DataSource, DataView).Count)
            Assert.Equal(20.0, MonthlyBalance(form), 6)
        End Using
    End Sub

    <Fact>
    Public Sub WeeklyTotals_OfAYearStartingOnFriday_NameTheWeekHoldingTheEntry()
        ' 2 January 2021, a Saturday, is in the week from Monday 28 December 2020.
        m_Database.ExecuteNonQuery("INSERT INTO cashbook ([Date], [Desc], OperType, [Sign], Profit, ObjectID, UserID) VALUES (?, ?, ?, ?, ?, ?, ?)",
                                   New Date(2021, 1, 2), "Hall rent", 7, 1, 20.0, m_ObjectID, m_UserID)
        Using form As New CashBookForm(New CashBook(m_Database, m_Database, m_Config))
            form.Show()
            Dim dates As MIDateFilter = Find(Of MIDateFilter)(form, "ucDateFilter")
            dates.DateFrom = New Date(2021, 1, 1)
            dates.DateTo = New Date(2021, 1, 10)
            dates.DateRangeSelectedIndex = TFilterByDateOption.ByChosenRange

            Dim weeks As DataGridView = Find(Of DataGridView)(form, "dgViewTotalWeekly")
            Assert.Equal("28.12.2020 - 03.01.2021", CStr(weeks.Rows(1).Cells("Period").Value))
        End Using
    End Sub

    <Fact>
    Public Sub EntryOfTheFirstType_IsStoredAsThatType()
        Using form As New CashBookForm(New CashBook(m_Database, m_Database, m_Config))
            form.Show()
            AddEntry(form, "Other cost", "10.00", 0)
        End Using
        ' The edit window shows the stored type's magnitude as the list index, so "Other" (index 0) must stay 0.
        Assert.Equal(0, CInt(m_Database.ExecuteScalar("SELECT OperType FROM cashbook WHERE ObjectID = ?", m_ObjectID)))
    End Sub

    <Fact>
    Public Sub Tips_AreSummedByOperator_AndTakenOut()
        m_Database.ExecuteNonQuery("INSERT INTO users (Code, Name, UserLevel) VALUES (?, ?, ?)", "V" & m_Key, "Waiter " & m_Key, 0)
        Dim waiterID As Integer = CInt(m_Database.ExecuteScalar("SELECT ID FROM users WHERE Code = ?", "V" & m_Key))
        m_Database.ExecuteNonQuery("UPDATE users SET UserLevel = 2 WHERE ID = ?", m_UserID)
        m_Database.ExecuteNonQuery("INSERT INTO paymenttypes (Name, PaymentMethod) VALUES (?, ?)", "Tip " & m_Key, CInt(TPaymentType.Cash) + 1)
        Dim tipType As Integer = CInt(m_Database.ExecuteScalar("SELECT ID FROM paymenttypes WHERE Name = ?", "Tip " & m_Key))
        For Each tip As Object() In {New Object() {m_UserID, 30.0}, New Object() {m_UserID, 20.0}, New Object() {waiterID, 15.0}}
            m_Database.ExecuteNonQuery("INSERT INTO payments (Acct, OperType, PartnerID, Qtty, Mode, [Sign], [Date], EndDate, UserID, ObjectID, Type, TransactionNumber) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                       m_Key, CInt(TOperType.otCashOrder), 1, tip(1), 1, 1, Date.Today, Date.Today, tip(0), m_ObjectID, tipType, "T15")
        Next

        Dim closer As Timer = CloseMessages(m_Messages)
        Using form As New GetTipsByOperatorForm(m_Database, m_Database, m_Config)
            form.Show()
            Dim operators As ComboBox = Find(Of ComboBox)(form, "cmbOperators")
            Dim caption As Label = Find(Of Label)(form, "lblCaption")
            Assert.StartsWith(50.0.ToString("N2") & " ", caption.Text)
            operators.SelectedItem = operators.Items.Cast(Of WarehousePro.Entities.User)().First(Function(u) u.UserID = waiterID)
            Assert.StartsWith(15.0.ToString("N2") & " ", caption.Text)

            ' The active operator takes his tips: they are booked out of the payments and out of the cash book.
            operators.SelectedItem = operators.Items.Cast(Of WarehousePro.Entities.User)().First(Function(u) u.UserID = m_UserID)
            Find(Of Button)(form, "btnGetTip").PerformClick()
        End Using
        closer.Dispose()

        Assert.Equal(0, CDbl(m_Database.ExecuteScalar("SELECT SUM(Qtty) FROM payments WHERE UserID = ? AND Type = ?", m_UserID, tipType)), 6)
        Assert.Equal(15.0, CDbl(m_Database.ExecuteScalar("SELECT SUM(Qtty) FROM payments WHERE UserID = ? AND Type = ?", waiterID, tipType)), 6)
        Assert.Equal(-50.0, CDbl(m_Database.ExecuteScalar("SELECT SUM(Profit * Sign) FROM cashbook WHERE ObjectID = ?", m_ObjectID)), 6)
    End Sub

    ''' <summary>30.00 of tips in cash, paid to the active operator.</summary>
    Private Sub AddTipsOfTheOperator()
        m_Database.ExecuteNonQuery("INSERT INTO paymenttypes (Name, PaymentMethod) VALUES (?, ?)", "Tip " & m_Key, CInt(TPaymentType.Cash) + 1)
        m_Database.ExecuteNonQuery("INSERT INTO payments (Acct, OperType, PartnerID, Qtty, Mode, [Sign], [Date], EndDate, UserID, ObjectID, Type, TransactionNumber) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                   m_Key, CInt(TOperType.otCashOrder), 1, 30.0, 1, 1, Date.Today, Date.Today, m_UserID, m_ObjectID,
                                   CInt(m_Database.ExecuteScalar("SELECT ID FROM paymenttypes WHERE Name = ?", "Tip " & m_Key)), "T15")
    End Sub

    <Fact>
    Public Sub Tips_TakenOut_WithPrintingSetToNever_PrintNoCashOrder()
        AddTipsOfTheOperator()
        ' The cash order's data is made only to print it; making it shows its status text.
        Dim statuses As New List(Of String)
        Common.Delegates.SetMDIStatus = Sub(text As String) statuses.Add(text)
        Using closer As Timer = CloseMessages(m_Messages), form As New GetTipsByOperatorForm(m_Database, m_Database, m_Config)
            form.Show()
            Find(Of Button)(form, "btnGetTip").PerformClick()
        End Using
        Assert.Empty(statuses)
    End Sub

    <Fact>
    Public Sub Tips_WhoseCashBookEntryIsRefused_KeepTheWindowOpen()
        AddTipsOfTheOperator()
        ' A trigger of the database refuses the cash book entry of the payout.
        Dim trigger As String = "refuse_" & m_Key
        m_Database.ExecuteNonQuery("CREATE TRIGGER " & trigger & " BEFORE INSERT ON cashbook FOR EACH ROW " &
                                   "IF NEW.ObjectID = " & m_ObjectID & " THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Refused'; END IF")
        Dim closer As Timer = CloseMessages(m_Messages)
        Try
            Using form As New GetTipsByOperatorForm(m_Database, m_Database, m_Config)
                form.Show()
                Find(Of Button)(form, "btnGetTip").PerformClick()
                ' Nothing was paid out: no cash order is printed and the window stays open.
                Assert.False(form.IsDisposed)
            End Using
        Finally
            closer.Dispose()
            m_Database.ExecuteNonQuery("DROP TRIGGER IF EXISTS " & trigger)
        End Try
        Assert.Equal(30.0, CDbl(m_Database.ExecuteScalar("SELECT SUM(Qtty) FROM payments WHERE ObjectID = ?", m_ObjectID)), 6)
    End Sub

End Class
