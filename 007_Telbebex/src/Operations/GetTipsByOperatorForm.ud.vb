' Lets a user pick an operator, shows the total of that operator's tip payments (cash-order
' payments whose type name starts with the German tip label), and on confirmation books that total
' out and prints an expense cash order. Loading fills the operator list, and the resulting
' selection change computes the total into the caption and into paidAmount. The button then saves,
' prints and closes, in that order. GetPrintData reads paidAmount as set by the last selection, so
' the printed total is the one shown when the user confirmed. Reads go through dbReplication,
' while the inserts run inside a transaction on dbApplication.
Imports Telbebex.Common
Imports Telbebex.Common.Delegates
Imports Telbebex.Resources
Imports Telbebex.Controls
Imports Telbebex.WarehousePro.Entities
Imports System.Globalization

Namespace Operations
    'The form is used in Ukraine for package Kurs
    'System operator gets tips for cashier(operator)
    Public Class GetTipsByOperatorForm

#Region "Class Variables and Properties"

        Private dbApplication As Telbebex.Data.Database
        Private dbReplication As Telbebex.Data.Database
        Private config As Telbebex.Setup.Configuration
        Private paidAmount As Double
        ''' <summary>
        ''' Used only for looking up the tip payment-type name, so the LIKE match stays the same
        ''' whatever the interface language is.
        ''' </summary>
        Private germanCulture As CultureInfo

#End Region

#Region "Constructor"

        Public Sub New(ByVal dbApp As Telbebex.Data.Database, ByVal dbRepl As Telbebex.Data.Database, ByVal cfg As Telbebex.Setup.Configuration)
            InitializeComponent()
            dbApplication = dbApp
            dbReplication = dbRepl
            config = cfg
            germanCulture = New CultureInfo("de-DE")
        End Sub

#End Region

#Region "Event handling"

        ''' <summary>
        ''' form load event handler
        ''' </summary>
        Private Sub GetTipsByOperatorForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            FillOperators()
        End Sub

        ''' <summary>
        ''' Handles the KeyDown event of the GetTipsByOperatorForm control.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="System.Windows.Forms.KeyEventArgs"/> instance containing the event data.</param>
        Private Sub GetTipsByOperatorForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            'close form by pressing <escape> key
            Select Case e.KeyData
                Case Keys.Escape
                    ' Escape closes without saving or printing anything.
                    Me.Close()
            End Select

        End Sub 'end GetTipsByOperatorForm_KeyDown


        ''' <summary>
        ''' operator selecting event handler
        ''' </summary>
        Private Sub cmbOperators_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbOperators.SelectedIndexChanged
            ' The currency label comes from the currency row with ID 1 and is only appended to the
            ' displayed amount; the amount itself is not converted.
            Dim query As String = "SELECT [Currency] FROM currencies WHERE ID = 1"
            Dim currency As String = CStr(dbReplication.ExecuteScalar(query))

            ' Example: a total of 15 gives the caption "15.00" followed by a space and the
            ' currency label, with N2 always showing two decimals.
            lblCaption.Text = String.Join(" ", GetTipsAmountByOperator(CType(cmbOperators.SelectedItem, User).UserID).ToString("N2"), currency)
        End Sub

        ''' <summary>
        ''' get tips click event handler
        ''' </summary>
        Private Sub btnGetTip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetTip.Click
            ' Save runs before print and close. SaveTipsForOperator catches and reports its own
            ' errors; after a rollback nothing is printed and the form stays open.
            If Not SaveTipsForOperator(CType(cmbOperators.SelectedItem, User).UserID) Then Exit Sub
            PrintCashOrder()
            Me.Close()
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Methods fill operator list
        ''' </summary>
        Private Sub FillOperators()
            ' If the active user is not in the list, index 0 is selected and operatorLevel keeps
            ' its default of 0, which disables the list below.
            Dim selectedIndex As Integer = 0
            Dim counter As Integer = 0
            Dim operatorLevel As UserLevel

            Dim operatorService As New UsersService(dbApplication, dbReplication, config)

            For Each u As User In operatorService.GetAllUsers()
                cmbOperators.Items.Add(u)

                If u.UserID = config.ActiveUserID Then
                    operatorLevel = u.UserLevel
                    selectedIndex = counter
                End If
                counter += 1
            Next
            ' Setting the index raises SelectedIndexChanged, which fills the caption and
            ' paidAmount for the preselected operator.
            cmbOperators.SelectedIndex = selectedIndex

            ' Users at level 1 or lower can only see their own entry because the list is locked.
            If CInt(operatorLevel) <= 1 Then cmbOperators.Enabled = False
        End Sub

        ''' <summary>
        ''' Gets the tips amount for given operator.
        ''' </summary>
        ''' <param name="operatorID">The operator identifier.</param>
        ''' <returns>Tips amount</returns>
        Private Function GetTipsAmountByOperator(ByVal operatorID As Integer) As Double
            Try
                'Set paidAmount to zero 
                paidAmount = 0
                ' Quotes in the resource text are doubled so it stays a valid SQL literal, and the
                ' trailing % makes it a prefix match on the payment-type name.
                Dim query As String = "SELECT SUM(Qtty) FROM payments p, paymenttypes pt WHERE p.Type = pt.ID AND pt.Name LIKE '" & Replace(Dictionary.GetResource("strTip", germanCulture), "'", "''") &
                    "%' AND OperType = " & CInt(TOperType.otCashOrder) & " AND UserID = " & operatorID
                Dim result As Object = dbReplication.ExecuteScalar(query)
                ' SUM over no matching rows gives DBNull rather than 0, so this check keeps CDbl
                ' from failing on an operator with no tips.
                If result IsNot Convert.DBNull Then
                    paidAmount = CDbl(result)
                    Return paidAmount
                End If
            Catch ex As Exception
                Return 0.0
            End Try
            Return 0.0
        End Function 'end GetTipsAmountByOperator

        ''' <summary>
        ''' Set in cashbook the tips amount for operator. Returns False when the save was rolled back.
        ''' </summary>
        Private Function SaveTipsForOperator(ByVal operatorID As Integer) As Boolean
            Dim query As String
            Dim reader As IDataReader

            Dim tipPayment As New Payment()

            Try
                dbApplication.BeginTransaction()
                ' Grouping yields one row per distinct account, partner, object, type, transaction
                ' and end date, with the tips summed within each row.
                query = "SELECT Acct, PartnerID, ObjectID, [Type], TransactionNumber, EndDate, SUM(Qtty) AS TipAmount FROM payments p, paymenttypes pt " &
                    "WHERE p.Type = pt.ID AND pt.Name LIKE '" & Replace(Dictionary.GetResource("strTip", germanCulture), "'", "''") & "%' AND OperType = " & CInt(TOperType.otCashOrder) & " AND UserID = " & operatorID &
                    " GROUP BY Acct, PartnerID, ObjectID, [Type], TransactionNumber, EndDate"

                Dim tipPayments As New List(Of Payment)()

                ' This read runs on the replication database, so it lies outside the transaction
                ' opened on dbApplication.
                reader = dbReplication.ExecuteReader(query)
                While reader.Read()
                    tipPayment.Acct = CInt(reader("Acct"))
                    tipPayment.OperType = TOperType.otCashOrder
                    tipPayment.PartnerID = CInt(reader("PartnerID"))
                    tipPayment.PaymentMode = PaymentMode.pmNone
                    tipPayment.PaymentSign = CInt(OperationSign.Out)
                    tipPayment.PaymentDate = statusBarTag
                    tipPayment.UserID = operatorID
                    tipPayment.ID = CInt(reader("ObjectID"))
                    tipPayment.PaymentTypeID = CInt(reader("Type"))
                    tipPayment.TransactionNumber = CStr(reader("TransactionNumber"))
                    tipPayment.EndDate = CStr(reader("EndDate"))
                    ' The sum is negated so the inserted payment offsets the existing tips.
                    ' Example: a TipAmount of 15 is inserted as Qtty -15.
                    tipPayment.DebtSum = -CDbl(reader("TipAmount"))
                    tipPayments.Add(tipPayment)
                End While
                reader.Close()

                Dim tempEndDate As DateTime
                For Each p As Payment In tipPayments
                    ' Groups whose tips already net to zero produce no payment and no cashbook
                    ' row.
                    If p.DebtSum <> 0 Then
                        query = " INSERT INTO payments (Acct, OperType, PartnerID, [Date], EndDate, [Mode], [Type],  Qtty, TransactionNumber, UserID, ObjectID, [Sign], UserRealTime) " &
                            "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE())"
                        ' If EndDate cannot be parsed, TryParse sets tempEndDate to
                        ' DateTime.MinValue, so no value from an earlier row carries over.
                        DateTime.TryParse(p.EndDate, tempEndDate)
                        Dim cmdParams As Object() = New Object() _
                        {
                            CInt(p.Acct),
                            CInt(p.OperType),
                            p.PartnerID,
                            p.PaymentDate,
                            tempEndDate,
                            CInt(p.PaymentMode),
                            p.PaymentTypeID,
                            p.DebtSum,
                            p.TransactionNumber,
                            p.UserID,
                            p.ID,
                            p.PaymentSign
                        }
                        dbApplication.ExecuteNonQuery(query, cmdParams)
                        ' The cashbook row records the tip as an expense. Sign is -1 and Profit is
                        ' -DebtSum, which is positive again: 15 in the example above.
                        query = "INSERT INTO cashbook ([Date], [Desc], OperType, Sign, Profit, ObjectID, UserID, UserRealTime) " &
                                "VALUES (?, ?, ?, ?, ?, ?, ?, GETDATE())"
                        cmdParams = New Object() _
                        {
                            tipPayment.PaymentDate,
                            String.Format("{0} No. {1} - {2}",
                            p.TransactionNumber,
                            Format(p.Acct, "0000000000"),
                            Dictionary.GetResource("strTip")),
                            Math.Abs(CInt(TCashBookMovType.cbmExpense)),
                            -1,
                            -p.DebtSum,
                            CInt(p.ID),
                            p.UserID
                        }
                        dbApplication.ExecuteNonQuery(query, cmdParams)
                    End If
                Next
                ' The payment and cashbook rows are committed together, so after a failure neither
                ' kind remains.
                dbApplication.CommitTransaction()
                Return True
            Catch ex As Exception
                ' The rollback is followed by an error report and a False result, which makes the
                ' click handler stop before printing.
                dbApplication.RollBackTransaction()
                ErrorReport.ShowError(ex, "GetTipsByOperator.SaveTipsForOperator", "")
                Return False
            End Try
        End Function 'end SaveTipsForOperator

        ''' <summary>
        ''' print cash order
        ''' </summary>
        Private Sub PrintCashOrder()
            Try
                Dim ds As DataSet
                ' The user is asked how to proceed before any data is gathered, so cancelling
                ' costs no query.
                Dim selectedAction As PrintAction = config.GetPrintAction(False, Dictionary.GetResource("strWarning"), dbApplication, False)

                ' Only a real print continues. None, PrintPreview and DontPrint end here without printing.
                Select Case selectedAction
                    Case PrintAction.None, PrintAction.Preview, PrintAction.DontPrint
                        Return
                    Case Else
                End Select

                ' This sets the status text. The catch below clears it again if building or
                ' printing fails.
                ds = GetPrintData()

                Dim pc As New PrintCenter(ds, dbReplication, config)
                ' The single registration row is printed with the expense cash-order template, and
                ' no email is sent.
                pc.Print("CashBookExpenseOrder", PrintAndSendEmail.None)
                pc.Dispose()

            Catch ex As Exception
                SetMDIStatus(String.Empty)
                ErrorReport.ShowError(ex, "GetTipsByOperator.PrintCashOrder", "")
            End Try
        End Sub

        ''' <summary>
        ''' retrieve data to print
        ''' </summary>
        Private Function GetPrintData() As DataSet
            Dim query As String
            ' The default filter takes the registration record marked as default, which is the
            ' company's own record.
            Dim regCondition As String = " WHERE registration.IsDefault = -1" 'the first record must be the company
            SetMDIStatus(Dictionary.GetResource("strGenerateDoc"))
            'fixed company ID
            If config.GetObjectRegID() > 0 Then
                ' A configured positive registration ID replaces the default-record filter.
                regCondition = " WHERE registration.ID = " & config.GetObjectRegID()
            End If
            ' The amount is formatted with the invariant culture, so the SQL literal always uses a
            ' dot as the decimal separator, whatever the user's regional settings.
            query = "SELECT Company, Bulstat, Note2, ' ' AS AcceptedBy, '" & Replace(Dictionary.GetResource("strTip"), "'", "''") &
                "' AS Reason, " & paidAmount.ToString(CultureInfo.InvariantCulture) & " AS OrderTotal,"

            Select Case config.Country
                Case TCountry.Bulgaria, TCountry.Macedonia
                    ' A negative total is passed as its absolute value, so the amount in words
                    ' never carries a sign.
                    If paidAmount >= 0 Then
                        query &= "'" & Replace(Telbebex.Common.NumberToText.Convert(paidAmount, config.Language, config.Country), "'", "''") & "' AS InWords, "
                    Else
                        query &= "'" & Replace(Telbebex.Common.NumberToText.Convert(paidAmount * -1, config.Language, config.Country), "'", "''") & "' AS InWords, "
                    End If
                Case Else
                    ' Other countries get a blank amount in words, which keeps the InWords column
                    ' that the template reads.
                    query &= "' ' AS InWords, "
            End Select

            ' The order date is today's date in the current culture's short format, embedded as
            ' text rather than taken from the database.
            query &= "'" & Now.ToShortDateString() & "' AS OrderDate, "
            query &= "'' AS OrderNumber, "   'TransactionNumber missed
            query &= "'' AS CountedTo, "
            query &= "'' AS IdentityDoc, "
            query &= "'' AS IdentityDocDate, "
            query &= "'' AS IdentityDocPublishedBy, "
            query &= "'' AS Address, "
            query &= "'' AS Accountant "
            query &= " FROM  registration "
            query &= regCondition

            ' The result is one row per matching registration record, carrying fixed or computed
            ' print fields next to the company columns.
            Return dbReplication.ExecuteDataset(query, "registration")
        End Function

#End Region

    End Class 'end GetTipsByOperatorForm class
End Namespace 'end namespace
