' Records cash movements in a cash book: it builds an entry from a trading operation, inserts,
' updates or deletes it in the cashbook table, and can print a credit or expense order for it. The
' full constructor turns an operation type, account number and amount into a description, an
' expense type and a sign. Save and Update write through the application database, while partner
' names and print data are read from the replication database. Edits are logged by comparing the
' current entry against a string snapshot that SaveInitialState must take before the changes, so
' that Update can log what changed. Printing runs PrintDocument, then FillPrintData (dialog plus
' query), then PrintCenter.
Imports Telbebex.Common

Namespace Operations
    ''' <summary>
    ''' Class for identify cash operations
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CashBook
        ''' <summary>
        ''' Ten digits, used to pad document numbers in descriptions and exposed through
        ''' AcctFormatLength.
        ''' </summary>
        Private Const acctFormat As String = "0000000000"
        ''' <summary>
        ''' Holds the entry being saved, updated or deleted. The full constructor fills it, or
        ''' callers set it through CashBookData after using the short constructor. LogMessage and
        ''' ConvertFromStructureToArray read its fields by position through reflection.
        ''' </summary>
        Private m_cashBookData As CommonModule.TCashBook
        ''' <summary>
        ''' Database Application Variable
        ''' </summary>
        ''' <remarks></remarks>
        Private dbApplication As Telbebex.Data.Database
        ''' <summary>
        ''' Database Replication data Variable
        ''' </summary>
        ''' <remarks></remarks>
        Private dbReplication As Telbebex.Data.Database
        ''' <summary>
        ''' Property for identifing is separate DocCreditNote or DocExpencesNote has to be printed
        ''' </summary>
        ''' <remarks></remarks>
        Private m_PrintOrderDocument As Boolean = False
        ''' <summary>
        ''' DataSet with data for print
        ''' </summary>
        ''' <remarks></remarks>
        Protected m_printData As DataSet
        ''' <summary>
        ''' Current Configuration Variable
        ''' </summary>
        ''' <remarks></remarks>
        Private m_config As Setup.Configuration
        ''' <summary>
        ''' Array for save the initial state of Cash Book before the changes
        ''' </summary>
        ''' <remarks></remarks>
        Private m_initialState() As String

#Region "Constructors"
        ''' <summary>
        ''' Default Constructor  of CashBook Class
        ''' </summary>
        ''' <param name="dbApp">Database Application Variable</param>
        ''' <param name="dbRepl">Database Replication data Variable</param>
        ''' <param name="currentConfig">Current Configuration Variable</param>
        ''' <param name="operType">Operation Type Variable</param>
        ''' <param name="acct">Account Number Variable</param>
        ''' <param name="operDate">Operation Date Variable</param>
        ''' <param name="paidSum">Sum Variable</param>
        ''' <param name="objectID">ObjectID Variable</param>
        ''' <param name="paymentAction">Payment Action Variable</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal dbApp As Telbebex.Data.Database, _
                       ByVal dbRepl As Telbebex.Data.Database, _
                       ByVal currentConfig As Setup.Configuration, _
                       ByVal operType As CommonModule.TOperType, _
                       ByVal acct As Long, _
                       ByVal operDate As String, _
                       ByVal paidSum As Double, _
                       ByVal objectID As Integer, _
                       Optional ByVal paymentAction As Common.PaymentAction = Nothing)
            ' Both databases and the configuration are kept for later calls. GetDescription,
            ' called just below, already needs dbReplication to look up the partner name, so this
            ' assignment must come before it.
            dbApplication = dbApp
            dbReplication = dbRepl
            m_config = currentConfig
            ' The date stays a string here and is converted with CDate only when saving, updating
            ' or printing, so it must be in a form CDate accepts.
            m_cashBookData.Date = operDate
            ' The description is built once, at construction, from the operation type, the
            ' zero-padded account number and the partner name. Later changes to the account are
            ' not reflected unless Desc is reassigned.
            m_cashBookData.Desc = GetDescription(operType, acct, paymentAction)
            ' A negative advance payment is stored as a positive amount, and its direction is
            ' expressed through the type and sign set below. For example, AdvancePayment with
            ' paidSum -50 gives Profit 50, OperType Delivery and Sign -1. A negative amount for
            ' any other type is kept negative.
            If operType = CommonModule.TOperType.AdvancePayment AndAlso paidSum < 0 Then
                m_cashBookData.Profit = Math.Abs(paidSum)
            Else
                m_cashBookData.Profit = paidSum
            End If
            m_cashBookData.ObjectID = objectID
            ' Maps the operation type onto the narrower expense-type set. Several operation types
            ' share one expense type, and any type not listed here, such as Transfer or Offer,
            ' becomes Undefined.
            Select Case operType
                Case CommonModule.TOperType.Delivery, CommonModule.TOperType.Refund, CommonModule.TOperType.ReceiveConsignationAccounting
                    m_cashBookData.OperType = CommonModule.TExpenceType.Delivery
                Case CommonModule.TOperType.Sale, CommonModule.TOperType.TradeShop, CommonModule.TOperType.ConsignationAccounting
                    m_cashBookData.OperType = CommonModule.TExpenceType.Sale
                Case CommonModule.TOperType.DebitNote
                    m_cashBookData.OperType = CommonModule.TExpenceType.Salary
                Case CommonModule.TOperType.CreditNote, CommonModule.TOperType.ReceivedDebitNote
                    m_cashBookData.OperType = CommonModule.TExpenceType.OwnSpendings
                Case CommonModule.TOperType.ReceivedCreditNote
                    m_cashBookData.OperType = CommonModule.TExpenceType.Salary
                Case CommonModule.TOperType.AdvancePayment
                    m_cashBookData.OperType = CommonModule.TExpenceType.AdvancePayment
                Case Else
                    m_cashBookData.OperType = CommonModule.TExpenceType.Undefined
            End Select
            ' This override has to run after the Select above, which has already set
            ' AdvancePayment. Without it, a negative advance would be counted as income.
            If operType = CommonModule.TOperType.AdvancePayment AndAlso paidSum < 0 Then
                m_cashBookData.OperType = CommonModule.TExpenceType.Delivery
            End If
            ' The sign is derived only from the expense type chosen above. Salary, Sale and
            ' AdvancePayment count as income (1), Undefined counts as 0, and everything else
            ' counts as an expense (-1). For example, Sale 120 gives Sign 1, and CreditNote gives
            ' OwnSpendings, so Sign -1.
            Select Case m_cashBookData.OperType
                Case CommonModule.TExpenceType.Salary, CommonModule.TExpenceType.Sale, CommonModule.TExpenceType.AdvancePayment
                    m_cashBookData.Sign = 1 'в приход
                Case CommonModule.TExpenceType.Undefined
                    m_cashBookData.Sign = 0
                Case Else
                    m_cashBookData.Sign = -1 'в разход
            End Select
        End Sub
        ''' <summary>
        ''' Default Constructor  of CashBook Class
        ''' </summary>
        ''' <param name="dbApp">Database Application Variable</param>
        ''' <param name="dbRepl">Database Replication data Variable</param>
        ''' <param name="currentConfig">Current Configuration Variable</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal dbApp As Telbebex.Data.Database, ByVal dbRepl As Telbebex.Data.Database, ByVal currentConfig As Setup.Configuration)
            ' This constructor leaves the entry at its default values. It is used when the entry
            ' is loaded or assigned later through CashBookData, for example before Update or
            ' Delete.
            dbApplication = dbApp
            dbReplication = dbRepl
            m_config = currentConfig
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' ReadOnly Database Application Property
        ''' </summary>
        ''' <value></value>
        ''' <returns>Returns Database Application Variable</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DatabaseApplication() As Telbebex.Data.Database
            Get
                Return dbApplication
            End Get
        End Property
        ''' <summary>
        ''' Cash Book data Property
        ''' </summary>
        ''' <value></value>
        ''' <returns>Returns Cash Book data Variable</returns>
        ''' <remarks></remarks>
        Public Property CashBookData() As CommonModule.TCashBook
            Get
                Return m_cashBookData
            End Get
            Set(ByVal value As CommonModule.TCashBook)
                m_cashBookData = value
            End Set
        End Property
        ''' <summary>
        ''' Property for identifing is separate DocCreditNote or DocExpencesNote has to be printed
        ''' </summary>
        ''' <value></value>
        ''' <returns>Returns True if DocCreditNote or DocExpencesNote has to be printed and false if not</returns>
        ''' <remarks></remarks>
        Public Property PrintOrder() As Boolean
            Get
                Return m_PrintOrderDocument
            End Get
            Set(ByVal value As Boolean)
                m_PrintOrderDocument = value
            End Set
        End Property
        ''' <summary>
        ''' DataSet with data for print
        ''' </summary>
        ''' <value></value>
        ''' <returns>Returns DataSet with data for print</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property dsPrint() As DataSet
            Get
                Return m_printData
            End Get
        End Property
        ''' <summary>
        ''' Current Configuration Variable
        ''' </summary>
        ''' <value></value>
        ''' <returns>Returns current Configuration Variable</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Config() As Setup.Configuration
            Get
                Return m_config
            End Get
        End Property
        ''' <summary>
        ''' Number of digits in 0000000000 format
        ''' </summary>
        ''' <value></value>
        ''' <returns>Returns length of 0000000000 format</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property AcctFormatLength() As Integer
            Get
                ' Always 10, the length of the zero-padding pattern that GetDescription applies to
                ' account numbers.
                Return acctFormat.Length
            End Get
        End Property
#End Region

#Region "New functions"
        ''' <summary>
        ''' Returns description for cash operation
        ''' </summary>
        ''' <param name="operType">Operation Type Variable</param>
        ''' <param name="acct">Account Number Variable</param>
        ''' <param name="paymentAction">Payment Action Variable</param>
        ''' <returns>Returns description for cash operation</returns>
        ''' <remarks></remarks>
        Private Function GetDescription(ByVal operType As CommonModule.TOperType, _
                                        ByVal acct As Long, _
                                        Optional ByVal paymentAction As Common.PaymentAction = Nothing) As String
            Dim opDesc As String
            Dim desc As String = String.Empty
            ' A prefix is added only for Update and Delete. Any other value, including the default
            ' when the argument is omitted, leaves desc empty.
            Select Case paymentAction
                Case Common.PaymentAction.Update
                    desc = RTrim(Telbebex.Resources.Dictionary.GetResource("strEditPaymentOfDocument")) + " "
                Case Common.PaymentAction.Delete
                    desc = RTrim(Telbebex.Resources.Dictionary.GetResource("strDeletePaymentOfDocument")) + " "
            End Select
            ' Each operation type picks a localized label from the resource dictionary. Unlisted
            ' types get an empty label, which still produces text such as " No. 0000000042, ...".
            Select Case operType
                Case CommonModule.TOperType.ConsignationAccounting
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strHelpConsigAcct")
                Case CommonModule.TOperType.ReceiveConsignationAccounting
                    opDesc = Telbebex.Resources.Dictionary.GetResource("mnuOperReceiveConsignationAccounting.Text")
                Case CommonModule.TOperType.ConsignationGiving
                    ' The two consignation-giving cases return early, so their description has no
                    ' document number and no partner name.
                    Return desc + Telbebex.Resources.Dictionary.GetResource("strConsigGivingTooltip")
                Case CommonModule.TOperType.ReceiveConsignationGiving
                    Return desc + Telbebex.Resources.Dictionary.GetResource("mnuOperReceiveConsignationGive.Text")
                Case CommonModule.TOperType.ConsignationReturn
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strHelpConsigReturn")   ' "Връщане на консигнация"
                Case CommonModule.TOperType.ReceiveConsignationReturn
                    opDesc = Telbebex.Resources.Dictionary.GetResource("mnuOperReceiveConsignationReturn.Text")
                Case CommonModule.TOperType.Delivery
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strDeliveryOp")   ' "Доставка на стока"
                Case CommonModule.TOperType.None
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strNonValid")   ' "Невалиден документ"
                Case CommonModule.TOperType.Offer
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strOffer")   ' "Оферта"
                Case CommonModule.TOperType.Order
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strOrder")   ' "Поръчка"
                Case CommonModule.TOperType.ProductionOut, CommonModule.TOperType.Production
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strProductionToolbar")   ' "Производство"
                Case CommonModule.TOperType.ProformaInvoice
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strProform")   ' "Проформа"
                Case CommonModule.TOperType.Request
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strRequest")   ' "Заявка"
                Case CommonModule.TOperType.Revision
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strRevisionOp")   ' "Преоценка"
                Case CommonModule.TOperType.Sale, CommonModule.TOperType.TradeShop, CommonModule.TOperType.AdvancedSale
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strSaleOp")   ' "Продажба"
                Case CommonModule.TOperType.Transfer, CommonModule.TOperType.TransferOut
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strTransferOp")   ' "Прехвърляне"
                Case CommonModule.TOperType.Waste
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strWasteOp")   ' "Брак"
                Case CommonModule.TOperType.WriteOut
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strWriteOutToolbar")   ' "Изписване на стока"
                Case CommonModule.TOperType.DebitNote
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strDebitNote")   ' "Дебитно известие"
                Case CommonModule.TOperType.CreditNote
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strCreditNote")   ' "Кредитно известие"
                Case CommonModule.TOperType.ReceivedDebitNote
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strReceivedDebitNote")
                Case CommonModule.TOperType.ReceivedCreditNote
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strReceivedCreditNote")
                Case CommonModule.TOperType.Refund
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strRefund")
                Case CommonModule.TOperType.AdvancePayment
                    opDesc = Telbebex.Resources.Dictionary.GetResource("strAdvancePayment")
                Case Else
                    opDesc = String.Empty
            End Select
            ' The account is padded to ten digits. For example, acct 42 gives "0000000042", and an
            ' account with more than ten digits is printed in full. The partner name is looked up
            ' with the same operation type and account.
            Return desc + String.Format("{0} No. {1}, {2}", opDesc, Format(acct, acctFormat), GetPartnerName(operType, acct))
        End Function
        ''' <summary>
        ''' Procudure for print the document for cash book
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub PrintDocument()
            Dim strCaption As String = String.Empty
            Dim rptTitle As String = String.Empty
            Busy(True)

            ' Sign 0 and -1 both fall into the expense branch here and in the report choice below.
            ' Only a positive sign selects the credit order.
            If Me.CashBookData.Sign > 0 Then
                'В приход
                rptTitle = Telbebex.Resources.Dictionary.GetResource("strHelpCreditOrder")
            Else
                ' В разход
                rptTitle = Telbebex.Resources.Dictionary.GetResource("strHelpExpenseOrder")
            End If

            ' FillPrintData sets m_printData to Nothing when the user cancels the dialog. This
            ' check depends on that, so it can stop without printing and still clear the status
            ' and the busy state.
            FillPrintData()                                                 'Fill print data
            If m_printData Is Nothing Then                                  'The DataSet is empty
                SetMDIStatus.Invoke(String.Empty)                           'the status
                Busy(False)
                Exit Sub
            End If
            ' The report reads from m_printData, which was filled from the replication database.
            Dim docPrinter As PrintCenter = New PrintCenter(m_printData, _
                                                            Me.dbReplication, _
                                                            Me.Config)

            ' The report layout name follows the same sign rule as above, so an income entry
            ' prints the credit order layout and every other entry prints the expense layout.
            If Me.CashBookData.Sign > 0 Then
                'В приход
                docPrinter.Print("CashBookCreditOrder", CommonModule.PrintAndSendEmail.Print)
            Else
                ' В разход
                docPrinter.Print("CashBookExpenseOrder", CommonModule.PrintAndSendEmail.Print)
            End If

            ' The printer is disposed before the status is cleared and the busy state is released.
            ' An exception from Print would skip these three calls.
            docPrinter.Dispose()
            SetMDIStatus.Invoke(String.Empty)
            Busy(False)
        End Sub
        ''' <summary>
        ''' Method for fill the print data
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub FillPrintData()
            Dim caption As String = String.Empty
            Dim sql As String = String.Empty
            Dim paidSum As Double = 0
            Dim reason As String
            Dim wordsSum As String
            ' By default the company details come from the registration row flagged as default.
            ' The configured registration ID replaces this filter when it is positive.
            Dim filters As String = " WHERE registration.IsDefault = -1"
            Dim orderForm As New CashOrdersForm

            If Me.CashBookData.Sign > 0 Then
                'В приход
                caption = Telbebex.Resources.Dictionary.GetResource("strHelpCreditOrder")
            Else
                ' В разход
                caption = Telbebex.Resources.Dictionary.GetResource("strHelpExpenseOrder")
            End If

            orderForm.Text = caption
            ' The dialog is prefilled from the entry: its description, its amount rounded to two
            ' decimals, and its date shown in the system short-date format.
            orderForm.tbCreditReason.Text = Me.CashBookData.Desc
            orderForm.tbCreditSum.Text = Telbebex.Common.CommonModule.MIRound(Me.CashBookData.Profit, 2).ToString
            orderForm.tbDate.Text = CDate(Me.CashBookData.Date).ToString("d", Telbebex.Common.CommonModule.SystemDTFI)
            ' The raw date string is kept in Tag, and it is this value, not the displayed text,
            ' that becomes the OrderDate parameter below.
            orderForm.tbDate.Tag = Me.CashBookData.Date

            Try
            ' The dialog must be confirmed with OK to go on. Any other result clears m_printData,
            ' and the Finally block still disposes the form.
            orderForm.ShowDialog()
            If orderForm.FormResult <> DialogResult.OK Then
                m_printData = Nothing
                Exit Sub
            End If

            SetMDIStatus.Invoke(Telbebex.Resources.Dictionary.GetResource("strGenerateDoc"))
            If Me.m_config.GetObjectRegID > 0 Then
                filters = " WHERE registration.ID = " & Me.m_config.GetObjectRegID
            End If

            ' A sum the user typed that is not numeric leaves paidSum at 0, and the order then
            ' prints 0 and its words form.
            If IsNumeric(orderForm.tbCreditSum.Text) Then
                paidSum = CDbl(orderForm.tbCreditSum.Text)
            End If
            ' The query has twelve positional placeholders, and each one becomes a computed column
            ' next to the company fields. The parameter array passed to FillDataset must list
            ' values in exactly this column order.
            sql = "SELECT Company, Bulstat, TaxNo, Note1, Note2, "
            sql &= "? AS AcceptedBy, "
            sql &= "? AS Reason, "
            sql &= "? AS OrderTotal, "
            sql &= "? AS InWords, "
            sql &= "? AS OrderDate, "
            sql &= "? AS OrderNumber, "
            sql &= "? AS CountedTo, "
            sql &= "? AS IdentityDoc, "
            sql &= "? AS IdentityDocDate, "
            sql &= "? AS IdentityDocPublishedBy, "
            sql &= "? AS Address, "
            sql &= "? AS Accountant "
            sql &= " FROM  registration "
            sql &= filters
            ' The reason text is taken from the credit box for income and from the expense box
            ' otherwise, using the same sign rule as the caption.
            If Me.CashBookData.Sign > 0 Then
                reason = orderForm.tbCreditReason.Text
            Else
                reason = orderForm.tbExpenseReason.Text
            End If
            ' The amount in words is always built from the absolute value, while OrderTotal keeps
            ' the sign. For example, -25.5 gives the words for 25.5 but a total of -25.5.
            If paidSum >= 0 Then
                wordsSum = NumberToText.Convert(paidSum, Config.Language, Config.Country)
            Else
                wordsSum = NumberToText.Convert(paidSum * -1, Config.Language, Config.Country)
            End If

            ' Each optional text field left blank or holding only whitespace is replaced by a
            ' single space before it is bound as a parameter.
            If orderForm.tbAcceptedBy.Text.Trim().Length = 0 Then
                orderForm.tbAcceptedBy.Text = " "
            End If
            If orderForm.tbNumber.Text.Trim().Length = 0 Then
                orderForm.tbNumber.Text = " "
            End If
            If orderForm.tbCountingTo.Text.Trim().Length = 0 Then
                orderForm.tbCountingTo.Text = " "
            End If
            If orderForm.tbIdentityDoc.Text.Trim().Length = 0 Then
                orderForm.tbIdentityDoc.Text = " "
            End If
            If orderForm.tbIdentityDocPublishedBy.Text.Trim().Length = 0 Then
                orderForm.tbIdentityDocPublishedBy.Text = " "
            End If
            If orderForm.tbAddress.Text.Trim().Length = 0 Then
                orderForm.tbAddress.Text = " "
            End If
            If orderForm.tbAccountant.Text.Trim().Length = 0 Then
                orderForm.tbAccountant.Text = " "
            End If

            ' A new DataSet is created on every confirmed print, with the result loaded into a
            ' table named registration. It stays available through dsPrint afterwards.
            m_printData = New DataSet
            dbReplication.FillDataset(sql, m_printData, _
                                       {"registration"}, _
                                       {orderForm.tbAcceptedBy.Text, _
                                       reason, _
                                       paidSum, _
                                       wordsSum, _
                                       CStr(orderForm.tbDate.Tag), _
                                       orderForm.tbNumber.Text, _
                                      orderForm.tbCountingTo.Text, _
                                      orderForm.tbIdentityDoc.Text, _
                                      CStr(IIf(orderForm.tbIdentityDocDate.Tag Is Nothing, " ", orderForm.tbIdentityDocDate.Tag)), _
                                      orderForm.tbIdentityDocPublishedBy.Text, _
                                       orderForm.tbAddress.Text, _
                                       orderForm.tbAccountant.Text})


            Finally
                ' The Finally block disposes the form on every path: on a cancelled dialog, after
                ' a successful fill, and when an exception propagates.
                orderForm.Dispose()
            End Try
        End Sub
        ''' <summary>
        ''' Method for return value of partner Name
        ''' </summary>
        ''' <param name="operType">Operation Type Variable</param>
        ''' <param name="acct">Account Number Variable</param>
        ''' <returns>Returns string with partner name</returns>
        ''' <remarks></remarks>
        Private Function GetPartnerName(ByVal operType As CommonModule.TOperType, ByVal acct As Long) As String
            Dim result As String
            Try
                ' The partner is found by joining payments on the account and the numeric
                ' operation type. When several payments match, ExecuteScalar yields the value from
                ' the first row returned.
                result = CStr(dbReplication.ExecuteScalar("SELECT Company FROM partners, payments WHERE partners.ID = payments.PartnerID AND payments.Acct = ? AND payments.OperType = ?", _
                                                          {acct, CInt(operType)}))
            Catch ex As Exception
                ' Any failure of the lookup, including a cast error, gives an empty partner name,
                ' so building the description never fails because of it.
                result = String.Empty
            End Try

            Return result
        End Function
        ''' <summary>
        ''' Saves cash operation in database and prints the order document if required.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Save()
            ' save the cash operation
            Dim sqlIns As String = "INSERT INTO cashbook ([Date], [Desc], OperType, Sign, Profit, ObjectID, UserID, UserRealTime) VALUES (?, ?, ?, ?, ?, ?, ?, GETDATE())"
            ' Date is converted with CDate, Desc is cut to 255 characters, and OperType is stored
            ' as the absolute value of its enum number. The user is the configuration's active
            ' user, not CashBookData.UserID, and the server supplies the real time.
            Dim params() As Object = {CDate(Me.m_cashBookData.Date), _
                                      CommonModule.Truncate(Me.m_cashBookData.Desc, 255), _
                                      Math.Abs(CInt(m_cashBookData.OperType)), _
                                      Me.m_cashBookData.Sign, _
                                      Me.m_cashBookData.Profit, _
                                      Me.m_cashBookData.ObjectID, _
                                      m_config.ActiveUserID}
            ' The insert runs before any printing, so the entry is saved even if the user then
            ' cancels the print dialog.
            dbApplication.ExecuteNonQuery(sqlIns, params)

            ' Printing happens only when the caller has set PrintOrder before calling Save.
            If Me.PrintOrder = True Then
                'печатаме документ кредитно или дебитно нареждане
                PrintDocument()
            End If

        End Sub
        ''' <summary>
        ''' Updates the given cash operation 
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Update()
            ' The row is chosen by the ID of the current entry. Unlike Save, Update writes the
            ' entry's own UserID rather than the active user.
            Dim sqlUpd As String = "UPDATE cashbook SET " & _
                " [Date] = ?, " & _
                " [Desc] = ?, " & _
                "OperType = ?, " & _
                "Sign = ?, " & _
                "Profit = ?, " & _
                "ObjectID = ?, " & _
                "UserID = ?, " & _
                "UserrealTime = GETDATE() " & _
                "WHERE ID = " & Me.m_cashBookData.ID
            Dim updParams() As Object = {CDate(Me.m_cashBookData.Date), _
                                         CommonModule.Truncate(Me.m_cashBookData.Desc, 255), _
                                         Math.Abs(CInt(Me.m_cashBookData.OperType)), _
                                         Me.m_cashBookData.Sign, _
                                         Me.m_cashBookData.Profit, _
                                         Me.m_cashBookData.ObjectID, _
                                         Me.m_cashBookData.UserID.ToString, _
                                         Me.m_cashBookData.ID}
            ' After a successful update, the change log is written. LogMessage compares against
            ' m_initialState, so SaveInitialState must have been called first with the entry as it
            ' was before editing.
            dbApplication.ExecuteNonQuery(sqlUpd, updParams)
            WriteLog(dbApplication, LogMessage)
            If Me.PrintOrder = True Then
                'печатаме документ кредитно или дебитно нареждане
                PrintDocument()
            End If

        End Sub
        ''' <summary>
        ''' Creates message with provided changes in current state and original state before edit
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function LogMessage() As String
            Dim msg As String = String.Empty
            Dim fields() As System.Reflection.FieldInfo = Me.m_cashBookData.GetType().GetFields()
            Dim ds As DataSet
            Dim sql As String = String.Empty
            Dim params() As Object
            Dim arrowSymbol As String = "->"
            ' Fields are matched by position against the snapshot from
            ' ConvertFromStructureToArray, which relies on GetFields returning the same order both
            ' times. The loop stops one short of the last field, so the last field is never
            ' compared. Values are compared as strings.
            For iCntr As Integer = 0 To fields.Length - 2
                If Not (fields(iCntr).GetValue(Me.m_cashBookData).ToString = m_initialState(iCntr)) Then
                    'Check for Profit field
                    If iCntr = 4 Then Continue For
                    'Check for OperType field
                    If iCntr = 3 Then
                        Dim currentType As Integer = Math.Abs(CInt(fields(iCntr).GetValue(Me.m_cashBookData)))
                        Dim initialType As Integer
                        Try
                            ' The snapshot holds the enum as it was rendered by ToString, which
                            ' may be a name rather than a number, so it is parsed back before the
                            ' absolute value is taken.
                            If IsNumeric(m_initialState(iCntr)) Then
                                initialType = Math.Abs(CInt(m_initialState(iCntr)))
                            Else
                                initialType = Math.Abs(CInt([Enum].Parse(GetType(CommonModule.TExpenceType), m_initialState(iCntr))))
                            End If
                            ' Expense types below 10 are shown through the resource key
                            ' "strExpence" followed by the number. Larger values all map to the
                            ' advance-payment label. Any parse or lookup error is swallowed, and
                            ' nothing is appended for this field.
                            msg &= String.Format("{0}: {1} {3} {2}; ", fields(iCntr).Name, _
                                                             Telbebex.Resources.Dictionary.GetResource(If(initialType < 10, "strExpence" & initialType, "strAdvancePayment")), _
                                                             Telbebex.Resources.Dictionary.GetResource(If(currentType < 10, "strExpence" & currentType, "strAdvancePayment")), _
                                                             arrowSymbol)
                        Catch ex As Exception
                        End Try
                        Continue For
                    End If
                    If iCntr = 6 Then ' ObjectID field
                        ' Both the old and new IDs are resolved to names in one query. If the old
                        ' and new IDs are the same, or an ID has no row, the matching name stays
                        ' empty. The result looks like "Object: old name -> new name; ".
                        sql = "SELECT ID, Name FROM Objects WHERE ID IN(?, ?)"
                        params = {CInt(m_initialState(iCntr)), CInt(fields(iCntr).GetValue(Me.m_cashBookData))}
                        ds = Me.dbApplication.ExecuteDataset(sql, params)
                        Dim initialValue As String = String.Empty
                        Dim currentValue As String = String.Empty
                        For Each row As DataRow In ds.Tables(0).Rows
                            If row("ID").ToString = m_initialState(iCntr) Then
                                initialValue = row("Name").ToString
                            End If
                            If row("ID").ToString = fields(iCntr).GetValue(Me.m_cashBookData).ToString Then
                                currentValue = row("Name").ToString
                            End If
                        Next
                        msg &= String.Format("{0}: {1} {3} {2}; ", "Object", initialValue, currentValue, arrowSymbol)
                        Continue For
                    End If
                    If iCntr = 7 Then ' UserID field
                        sql = "SELECT ID, Name FROM Users WHERE ID IN(?, ?)"
                        ' Same lookup as for objects, against the Users table. The snapshot's user
                        ' ID may have been replaced by the editing user's ID in
                        ' ConvertFromStructureToArray.
                        params = {CInt(m_initialState(iCntr)), CInt(fields(iCntr).GetValue(Me.m_cashBookData))}
                        ds = Me.dbApplication.ExecuteDataset(sql, params)
                        Dim initialValue As String = String.Empty
                        Dim currentValue As String = String.Empty
                        For Each row As DataRow In ds.Tables(0).Rows
                            If row("ID").ToString = m_initialState(iCntr) Then
                                initialValue = row("Name").ToString
                            End If
                            If row("ID").ToString = fields(iCntr).GetValue(Me.m_cashBookData).ToString Then
                                currentValue = row("Name").ToString
                            End If
                        Next
                        msg &= String.Format("{0}: {1} {3} {2}; ", "User", initialValue, currentValue, arrowSymbol)
                        Continue For
                    End If
                    ' Generic fields are appended in the form "Name: before -> after; ". For
                    ' example, a Date that changed appears as "Date: old -> new; ".
                    msg &= String.Format("{0}: {1} {3} {2}; ", fields(iCntr).Name, _
                                                            m_initialState(iCntr), _
                                                            fields(iCntr).GetValue(Me.m_cashBookData).ToString, _
                                                            arrowSymbol)
                End If
            Next
            Return msg
        End Function
        ''' <summary>
        ''' Writes message in log
        ''' </summary>
        ''' <param name="dataBase">Database for operations</param>
        ''' <param name="message">Message text to write</param>
        ''' <remarks></remarks>
        Public Sub WriteLog(ByVal dataBase As Telbebex.Data.Database, ByVal message As String)
            ' An empty message means nothing changed that could be logged, and no log entry is
            ' written.
            If Not String.IsNullOrEmpty(message) Then
                Dim logEntry As String
                ' The entry has the form "host (IP) - label - value - changes", where the value is
                ' the snapshot's third field. This needs SaveInitialState to have been called
                ' whenever a message exists.
                logEntry = String.Format("{0} ({1}) - {2} ({3}) - {4}", Net.Dns.GetHostName, _
                                                   CommonModule.GetComputerIP, _
                                                   Resources.Dictionary.GetResource("strHelpCashBookEdit"), _
                                                    m_initialState(2), _
                                                   message)
                dataBase.ApplicationLog(logEntry, Me.Config.ActiveUserID)
            End If
        End Sub
        ''' <summary>
        ''' Saves the initial state of Cash Book before the changes
        ''' </summary>
        ''' <param name="_structure"></param>
        ''' <param name="userID">User id</param>
        ''' <remarks></remarks>
        Public Sub SaveInitialState(ByVal _structure As Object, ByVal userID As String)
            ' This call must come before the entry is edited, because Update and WriteLog later
            ' read this snapshot.
            Me.m_initialState = ConvertFromStructureToArray(_structure, userID)
        End Sub
        ''' <summary>
        ''' Clear the initial state of Cash Book before the changes
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearInitialState()
            Me.m_initialState = Nothing
        End Sub
        ''' <summary>
        ''' Convert structure to Array and Save the initial state of Cash Book before the changes
        ''' </summary>
        ''' <param name="_structure">The structure which fields are required to be copied as array</param>
        ''' <param name="userID">User id</param>
        ''' <returns>The array with fields' values</returns>
        ''' <remarks></remarks>
        Private Function ConvertFromStructureToArray(ByVal _structure As Object, ByVal userID As String) As String()
            Dim initialState() As String = Nothing
            Try
                ' Only the field list is taken from the passed object. The values are read from
                ' m_cashBookData, so the snapshot reflects the entry currently held in this class.
                Dim fields() As System.Reflection.FieldInfo = _structure.GetType().GetFields()
                ' The array has one slot per field. A field whose value is Nothing leaves its slot
                ' as Nothing.
                ReDim initialState(fields.Length - 1)
                For iCntr As Integer = 0 To fields.Length - 1
                    If Not fields(iCntr).GetValue(Me.m_cashBookData) Is Nothing Then
                        initialState(iCntr) = fields(iCntr).GetValue(Me.m_cashBookData).ToString
                    End If
                    ' A user ID of "0" is replaced by the given userID, so the log records that
                    ' user instead of zero.
                    If iCntr = 7 AndAlso initialState(iCntr).Equals("0") Then
                        initialState(iCntr) = userID
                    End If
                Next
            Catch ex As Exception

            End Try

            ' Exceptions are swallowed, so the result may be Nothing, if the failure came before
            ' the ReDim, or may be only partly filled.
            Return initialState
        End Function
        ''' <summary>
        '''  Deletes the given cash operation and return True if all goes correct
        ''' </summary>
        ''' <returns>Returns True if all goes correct, False - in other cases</returns>
        ''' <remarks></remarks>
        Public Function Delete() As Boolean
            ' Deletion is by the entry's ID only. A value of zero rows affected means no such
            ' record existed.
            Try
                Dim sqlDel As String = "DELETE FROM cashbook WHERE ID = ?"
                'delete cash operation
                If dbApplication.ExecuteNonQuery(sqlDel, {CashBookData.ID}) = 0 Then
                    'failed to find that record
                    Return False
                End If
            Catch ex As Exception
                ' A database error is reported as False rather than thrown, so callers cannot tell
                ' it apart from a missing record.
                Return False
            End Try
            Return True 'retun success

        End Function
#End Region


    End Class
End Namespace
