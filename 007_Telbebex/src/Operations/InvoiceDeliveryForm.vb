' Records the supplier-side invoice for one or more operation accounts: a delivery, a received
' debit or credit note, or an import invoice. On load the form picks the default payment type,
' shows the partner and total, and adjusts its controls to the operation type. On OK it runs
' ValidateData, then InsertData, which writes one documents row per account. For received debit
' and credit notes it then chooses print and e-mail actions and calls PrintData. Import invoices
' are stored and queried under the received debit note operation type, and the first account's
' operation type drives every branch.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup
Imports Telbebex.Nomenclatures
Imports Telbebex.Resources.Dictionary
Imports Telbebex.Controls
Imports Telbebex.Controls.MIMessageBox
Imports Telbebex.Common.Serialization

Namespace Operations
Public Class InvoiceDeliveryForm

    ''' <summary>
    ''' Holds the values for the documents row that InsertData builds. Blank strings are first set
    ''' to a single space by ValidateCurrentDocument.
    ''' </summary>
    Private Structure DocumentStructure
        Dim ID As Integer
        Dim Acct As Integer
        Dim InvoiceNumber As String
        Dim OperType As TOperType
        Dim InvoiceDate As String
        Dim DocumentType As TDocumentType
        Dim ExternalInvoiceDate As String
        Dim ExternalInvoiceNumber As String
        Dim PaymentType As TPaymentType
        Dim Recipient As String
        Dim EGN As String
        Dim Provider As String
        Dim Reason As String
        Dim TaxDate As String
        Dim Description As String
        Dim Place As String
    End Structure

    ''' <summary>
    ''' Filled by InsertData and kept after it, so PrintData can read InvoiceNumber once the rows
    ''' are written.
    ''' </summary>
    Private m_CurrentDocument As DocumentStructure
    ''' <summary>
    ''' Element 0 decides the operation type, partner and payment lookup for the whole form. The
    ''' other elements only add accounts to the total and to the insert loop.
    ''' </summary>
    Private m_Accounts() As SelectedAccountDetails
    Private dbInvoiceApplication As Database
    Private config As Configuration
    ''' <summary>
    ''' May be switched off in btnOK_Click when the partner's e-mail is invalid and the user
    ''' declines to edit it.
    ''' </summary>
    Private m_sendEmail As Boolean
    ''' <summary>
    ''' Used when several accounts are selected at once. Each element keeps its own operation type,
    ''' which InsertData writes per row.
    ''' </summary>
    Public Sub New(ByVal dbApplication As Database, _
                   ByVal cfg As Configuration, _
                   ByVal acct() As SelectedAccountDetails)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        m_Accounts = acct
        dbInvoiceApplication = dbApplication
        config = cfg

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Builds a one-element account array for a single delivery account.
    ''' </summary>
    Public Sub New(ByVal dbApplication As Database, _
                   ByVal acct As Long, _
                   ByVal partnerID As Integer, _
                   ByVal cfg As Configuration)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ReDim m_Accounts(0)
        m_Accounts(0).Acct = acct
        m_Accounts(0).OperType = TOperType.Delivery
        m_Accounts(0).PartnerID = partnerID
        dbInvoiceApplication = dbApplication
        config = cfg

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Same as the delivery constructor, but any operation type can be given. It is also the only
    ''' constructor that can request e-mail sending.
    ''' </summary>
    Public Sub New(ByVal dbApplication As Database,
                   ByVal operType As TOperType, _
                    ByVal acct As Long, _
                    ByVal partnerID As Integer, _
                    ByVal cfg As Configuration, Optional sendEmail As Boolean = False)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ReDim m_Accounts(0)
        m_Accounts(0).Acct = acct
        m_Accounts(0).OperType = operType
        m_Accounts(0).PartnerID = partnerID
        dbInvoiceApplication = dbApplication
        config = cfg
        m_sendEmail = sendEmail

    End Sub


#Region " FORM STUFF "

    ''' <summary>
    ''' Clears the busy state whenever the form regains focus, for example after a child dialog
    ''' closes.
    ''' </summary>
    Private Sub InvoiceDeliveryForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Busy(False)
    End Sub

    Private Sub InvoiceParametersForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load

        Dim currentPaymentIndex As Integer
        Dim sSQL As String
        Dim defaultPaymentType As Byte
        ' Import invoices are stored under the received debit note operation type, so payments are
        ' looked up with that type.
        Dim operType As TOperType = m_Accounts(0).OperType
        If m_Accounts(0).OperType = TOperType.ImportInvoice Then
            operType = TOperType.ReceivedDebitNote
        End If

        ' Text shows the date in the system format, while Tag keeps the short date string that
        ' InsertData later parses with CDate.
        tbDate.Text = Date.Now.ToString("d", SystemDTFI)
        tbDate.Tag = Now.ToShortDateString

        Me.cmbPaymentType.Items.Clear()

        Me.cmbPaymentType.Items.Add(GetResource("strPaymentTypeCash"))
        Me.cmbPaymentType.Items.Add(GetResource("strPaymentTypeBank"))
        Me.cmbPaymentType.Items.Add(GetResource("strPaymentTypeCard"))

        sSQL = _
            "SELECT type" & _
            " FROM payments" & _
            " WHERE OperType = " & CInt(operType) & _
                " AND Acct = " & m_Accounts(0).Acct & _
                " AND Mode = 1"

        ' Reads the payment type of the account's payment row with Mode = 1. If no row exists,
        ' ExecuteScalar gives Nothing, CByte turns it into 0, and the range check below falls back
        ' to cash.
        defaultPaymentType = CByte(dbInvoiceApplication.ExecuteScalar(sSQL))

        FillInformationPanel()

        ' Stored payment types start at 1 and combo indexes at 0, in the order cash, bank, card
        ' added above. For example, type 2 gives index 1, which is bank.
        currentPaymentIndex = defaultPaymentType - 1

        ' Any type outside the three items, including the 0 from a missing row, selects index 0
        ' (cash).
        If currentPaymentIndex >= Me.cmbPaymentType.Items.Count OrElse _
        currentPaymentIndex < 0 Then
            currentPaymentIndex = 0
        End If

        Me.cmbPaymentType.SelectedIndex = currentPaymentIndex

        Select Case m_Accounts(0).OperType
            Case TOperType.ReceivedDebitNote
                SetHelpKeyword(Me, GetResource("strHelpReceiveDebitNote"))
                Me.Text = GetResource("strReceiveDebitNote")
            Case TOperType.ReceivedCreditNote
                SetHelpKeyword(Me, GetResource("strHelpIssueReceivedCreditNotes"))
                Me.Text = GetResource("strReceiveCreditNote")
            Case TOperType.ImportInvoice
                SetHelpKeyword(Me, GetResource("mnuOperManagementImportProcessing.Text"))
                Me.Text = GetResource("mnuOperManagementImportProcessing.Text")
            ' Deliveries and any other type have no referenced supplier invoice, so the
            ' note-related fields are hidden.
            Case Else
                SetHelpKeyword(Me, GetResource("strHelpReceiveInvoice"))

                HideDebitCreditNoteControls()
        End Select
        If config.Country = TCountry.Ukraine Then
            ' Ukrainian referenced invoice numbers may contain non-digits, so the numeric-only
            ' restriction is lifted. tbToInvoiceNo_LostFocus and ValidateData pad these numbers
            ' without parsing them.
            tbToInvoiceNo.NumbersOnly = False
        End If

        ' Runs after all setup, so the saved form state is applied on top of the defaults above.
        ' Save writes it back to the same file on close.
        Restore("InvoiceDeliveryForm.dat", Me)

    End Sub
    Private Sub InvoiceParametersForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Closed

        Save("InvoiceDeliveryForm.dat", Me)

    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) _
    Handles btnOK.Click

        Try
            ' Busy(False) in Finally also runs when ValidateData fails and Return leaves the Try
            ' block early.
            Busy(True)

            If Not ValidateData() Then Return

            ' InsertData must run before PrintData, because PrintData finds the document by
            ' m_CurrentDocument.InvoiceNumber, which InsertData sets.
            InsertData()

            Dim _PrintAction As PrintAction

            ' Printing and e-mail apply only to received debit and credit notes. Deliveries and
            ' import invoices close the form right after the insert.
            Select Case m_Accounts(0).OperType
                Case TOperType.ReceivedDebitNote, TOperType.ReceivedCreditNote
                    _PrintAction = config.GetPrintAction(False, GetResource("strInvoiceToolbar"), dbInvoiceApplication, False)
                    Dim toPrint As PrintAndSendEmail = PrintAndSendEmail.None

                    Dim PartnersNom As Partners = Nothing
                    PartnersNom = New Nomenclatures.Partners(dbInvoiceApplication, dbInvoiceApplication, config)
                    PartnersNom.Load()
                    PartnersNom.Find(m_Accounts(0).PartnerID)
                    ' Repeats while sending is still wanted and the partner's address fails the
                    ' check. Each Yes opens the partner editor and checks again; No turns sending
                    ' off and ends the loop.
                    While m_sendEmail AndAlso Not CommonModule.IsValidEmail(PartnersNom.Partner.email)
                        Dim result As MIMessageBox.DialogResult = MIMessageBox.Show(GetResource("strErrorParnerEmail"), GetResource("strSendEmail"), MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Question)
                        If result = MIMessageBox.DialogResult.Yes Then
                            Dim Nom As Nomenclatures.Groups = New Nomenclatures.Groups(dbInvoiceApplication, dbInvoiceApplication, "partnersgroups", "partners")
                            Nom.Load()

                            Dim PartnersForm As New PartnersEditForm(PartnersNom, Nom, True, True)

                            PartnersForm.ShowDialog()
                            PartnersForm.Dispose()

                            m_sendEmail = True
                        Else
                            m_sendEmail = False
                        End If
                    End While

                    CommonModule.EmailProperties.To = PartnersNom.Partner.email
                    ' With Ask, sending an e-mail also selects print-and-send. Without e-mail,
                    ' toPrint stays None and PrintData returns at once.
                    If m_sendEmail AndAlso _PrintAction = PrintAction.Ask Then
                        toPrint = PrintAndSendEmail.PrintAndSend
                    End If

                    ' Print prints (and sends with e-mail); DontPrint only sends with e-mail, else
                    ' toPrint stays None.
                    If _PrintAction = PrintAction.Print Then
                        toPrint = If(m_sendEmail, PrintAndSendEmail.PrintAndSend, PrintAndSendEmail.Print)
                    ElseIf _PrintAction = PrintAction.DontPrint AndAlso m_sendEmail Then
                        toPrint = PrintAndSendEmail.Send
                    End If
                    ' The partner ID comes from the loaded partner record, which may have been
                    ' edited in the loop above.
                    PrintData(toPrint, PartnersNom.Partner.ID)
            End Select

            ' Only reached when no exception was raised. After an error the form stays open so the
            ' user can retry.
            Me.Close()

        Catch dbConnEx As DatabaseConnectionException

            '<EC017>
            ' A lost or not reestablished connection with the database server has been 
            ' detected when executing ValidateData.

            ' </EC017>
            ErrorReport.ShowError(dbConnEx, "InvoiceDeliveryForm.btnOK", "")
            ' The specific database exceptions are caught before System.Exception. Moving the
            ' general handler up would hide their tailored messages.
            MIMessageBox.Show(GetResource("strNoConnection"), _
                      GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
        Catch dbSpaceEx As DatabaseNoSpaceException

            '<EC020>
            '    Free disk space is not enough to execute the SQL statement.
            '<\EC020>

            ErrorReport.ShowError(dbSpaceEx, "InvoiceDeliveryForm.btnOK", "")
            MIMessageBox.Show(GetResource("strDatabaseSpaceIsFull"), _
                      GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
        Catch dbCorEx As DatabaseCorruptedException

            '<EC021>
            'The SQL statement cannot be completed successfully. 
            'The database is corrupted.
            '<\EC021>

            ErrorReport.ShowError(dbCorEx, "InvoiceDeliveryForm.btnOK", "")

            MIMessageBox.Show(GetResource("strDatabaseIsCorrupted"), _
                      GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
        Catch identityRangeEx As ReplicationIdentityRangeException

            '<EC023> 
            'Failed to insert or update a record in the database 
            'due to exhausted identity key values. 
            '<\EC023> 

            ErrorReport.ShowError(identityRangeEx, "InvoiceDeliveryForm.btnOK", "")
            MIMessageBox.Show(GetResource("strReplicationIdentityRangeException"), _
                      GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
        Catch DbTrigMessage As DatabaseTriggerMessageException

            '<EC026>
            'A dialog cannot be opened or a message cannot be sent because 
            'an SSB error has occurred while executing a SQL statement.
            'A trigger message has been thrown by a database trigger.
            '<\EC026>

            ErrorReport.ShowError(DbTrigMessage, "InvoiceDeliveryForm.btnOK", "")
            ' A trigger message is shown with its own text instead of a resource string.
            MIMessageBox.Show(DbTrigMessage.Message, _
                   GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)

        Catch ex As System.Exception

            ErrorReport.ShowError(ex, "InvoiceDeliveryForm.btnOK", _
                             GetResource("strInvoiceError"))


        Finally
            Busy(False)
        End Try

    End Sub
#End Region

#Region " DATE "

    Private Sub tbDate_KeyDown(ByVal sender As Object, _
                               ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles tbDate.KeyDown
        ' Delete is suppressed and typing is blocked in KeyPress, so the date can only change
        ' through the calendar, which also keeps Tag in step with Text.
        If e.KeyCode = Keys.Delete Then e.Handled = True
        ' F4 opens the same calendar as a double-click.
        If e.KeyCode = Keys.F4 Then tbDate_DoubleClick(sender, e)

    End Sub
    Private Sub tbDate_KeyPress(ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles tbDate.KeyPress
        e.Handled = True
    End Sub

    Private Sub tbDate_DoubleClick(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) _
    Handles tbDate.DoubleClick

        Dim frmCalendar As New CalendarForm

        frmCalendar.ShowDialog()

        ' Only an OK result updates the field. A cancel keeps both the shown date and the stored
        ' Tag.
        If frmCalendar.DialogResult = Windows.Forms.DialogResult.OK Then
            tbDate.Text = frmCalendar.MyCalendar.SystemDate
            ' Tag keeps the short date string that InsertData parses into ExternalInvoiceDate.
            tbDate.Tag = frmCalendar.MyCalendar.Date.ToShortDateString
            tbDate.SelectAll()
        End If

        frmCalendar.Dispose()

    End Sub
    Private Sub tbToInvoiceDate_KeyDown(ByVal sender As Object, _
                              ByVal e As System.Windows.Forms.KeyEventArgs) _
   Handles tbToInvoiceDate.KeyDown
        ' Works like tbDate: Delete is ignored, typing is blocked, and F4 opens the calendar.
        If e.KeyCode = Keys.Delete Then e.Handled = True
        If e.KeyCode = Keys.F4 Then tbToInvoiceDate_DoubleClick(sender, e)

    End Sub
    Private Sub tbToInvoiceDate_KeyPress(ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles tbToInvoiceDate.KeyPress
        e.Handled = True
    End Sub

    Private Sub tbToInvoiceDate_DoubleClick(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) _
    Handles tbToInvoiceDate.DoubleClick

        Dim frmCalendar As New CalendarForm

        frmCalendar.ShowDialog()

        ' Text and Tag are set together so the shown date matches the stored one.
        If frmCalendar.DialogResult = Windows.Forms.DialogResult.OK Then
            tbToInvoiceDate.Text = frmCalendar.MyCalendar.SystemDate
            tbToInvoiceDate.Tag = frmCalendar.MyCalendar.Date.ToShortDateString
            tbToInvoiceDate.SelectAll()
        End If

        frmCalendar.Dispose()

    End Sub
    Private Sub tbNumber_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbNumber.LostFocus
        Try
            ' Left-pads the parsed number with zeros to 10 characters. For example, "123" gives
            ' seven zeros plus 123, which is "0000000123". Text that cannot be parsed, including
            ' an empty box, raises InvalidCastException.
            tbNumber.Text = StrDup(10 - CDbl(tbNumber.Text).ToString.Length, "0") & CLng(tbNumber.Text)
        Catch ex As InvalidCastException
            ' Text that cannot be parsed is replaced by zeros only. For example, "abc" gives seven
            ' zeros, and "" gives ten.
            tbNumber.Text = StrDup(10 - tbNumber.Text.Length, "0")
        End Try

        ' Handles the shorter all-zero result from the catch branch. For example, seven zeros
        ' parse to 0, so nine zeros plus "0" give ten zeros.
        If tbNumber.Text.Length < 10 Then
            tbNumber.Text = StrDup(10 - CDbl(tbNumber.Text).ToString.Length, "0") & CLng(tbNumber.Text)
        End If
    End Sub
#End Region


    Private Sub tbToInvoiceNo_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles tbToInvoiceNo.MouseDoubleClick
        ' A double-click is treated as pressing F4, so both open the document chooser.
        tbToInvoiceNo_KeyDown(sender, New KeyEventArgs(Keys.F4))

    End Sub

    Private Sub tbToInvoiceNo_KeyDown(ByVal sender As Object, _
                              ByVal e As System.Windows.Forms.KeyEventArgs) _
   Handles tbToInvoiceNo.KeyDown

        Select Case e.KeyCode
            Case Keys.F4
                ' The supplier invoice chooser is offered only for received debit and credit
                ' notes.
                Select Case m_Accounts(0).OperType
                    Case TOperType.ReceivedDebitNote, TOperType.ReceivedCreditNote
                        Dim ChInvoice As New ChooseDocumentForm(dbInvoiceApplication, dbInvoiceApplication, config)
                        ChInvoice.ChosenDocumentType = DocumentType.SelectSupplierInvoice
                        If ChInvoice.ShowDialog = Windows.Forms.DialogResult.OK Then
                            ' The chosen number is shown zero-padded to 10 digits, matching the
                            ' padding in the LostFocus handlers.
                            tbToInvoiceNo.Text = Format(ChInvoice.SelectedDocNumber, "0000000000")
                            ' Tag is set as well as Text, because InsertData reads the referenced
                            ' invoice date from Tag.
                            tbToInvoiceDate.Tag = ChInvoice.SelectedDocDate.ToShortDateString
                            tbToInvoiceDate.Text = ChInvoice.SelectedDocDate
                        End If
                End Select

        End Select
    End Sub

    Private Sub tbToInvoiceNo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbToInvoiceNo.LostFocus
        Try
            If config.Country = TCountry.Ukraine Then
                ' Ukrainian numbers are padded as text without parsing. For example, "AB12"
                ' becomes "000000AB12".
                tbToInvoiceNo.Text = StrDup(10 - tbToInvoiceNo.Text.Length, "0") + tbToInvoiceNo.Text
            Else
                ' Other countries parse and pad like tbNumber. For example, "45" becomes
                ' "0000000045". Non-numeric text falls to the catch branch and leaves only zeros.
                tbToInvoiceNo.Text = StrDup(10 - CDbl(tbToInvoiceNo.Text).ToString.Length, "0") & CLng(tbToInvoiceNo.Text)
            End If
        Catch ex As InvalidCastException
            tbToInvoiceNo.Text = StrDup(10 - tbToInvoiceNo.Text.Length, "0")
        End Try

    End Sub
    Private Sub HideDebitCreditNoteControls()
        lbExternalInvoiceDate.Visible = False
        lbExternalInvoiceNumber.Visible = False
        tbToInvoiceDate.Visible = False
        tbToInvoiceNo.Visible = False
        ' Both the group and the form shrink by the height freed by the hidden rows. The method
        ' runs once, from the Load handler, and each call would shrink them again.
        grpBase.Height -= 52
        Me.Height -= 52

    End Sub
    Private Sub FillInformationPanel()
        Dim sSQL As String
        Dim vatSQL As String
        Dim docDataSet As DataSet

        Dim accts As New List(Of String)
        Try
            Dim currencies As New Currency(dbInvoiceApplication, dbInvoiceApplication, config)
            currencies.Load()
            Dim OperationType As TOperType = m_Accounts(0).OperType
            ' Import invoices are totalled under the received debit note operation type, the same
            ' mapping used elsewhere in the form.
            If m_Accounts(0).OperType = TOperType.ImportInvoice Then
                OperationType = TOperType.ReceivedDebitNote
            End If

            ' When config.VATPrice is set, PriceIn is summed alone; otherwise VatIn is added to
            ' each unit price before multiplying by quantity.
            If config.VATPrice Then
                vatSQL = "operations.PriceIn"
            Else
                vatSQL = "(operations.PriceIn + operations.VatIn)"
            End If

            For Each acct As SelectedAccountDetails In m_Accounts
                accts.Add(acct.Acct)
            Next
            ' Joins all selected account numbers into the IN list. For example, accounts 15 and 16
            ' give "15,16".
            Dim strAccts As String = String.Join(",", accts.ToArray)
            sSQL = _
                "SELECT partners.Company2, " & _
                     "SUM(operations.Qtty * " & vatSQL & ") AS DocTotal" & _
                " FROM partners, operations" & _
                " WHERE partners.ID = operations.PartnerID AND operations.OperType = ? AND operations.Acct IN (" & strAccts & ")" & _
                " GROUP BY partners.Company2, operations.OperType"

            ' The operation type is passed as a query parameter, while the account list is written
            ' into the SQL text.
            docDataSet = dbInvoiceApplication.ExecuteDataset(sSQL, CInt(OperationType))

            ' Only the first result row is shown. If the query returns no rows, this line throws
            ' and the catch branch shows "NA" and 0.00.
            lblPartnerPreview.Text = docDataSet.Tables(0).Rows(0)("Company2")
            lblTotalSum.Text = Format(CDbl(docDataSet.Tables(0).Rows(0)("DocTotal")), "0.00") & " " & Currency.DefaultCurrency.Currency

            ' Disposed only when everything above succeeds. The catch branch does not reach this
            ' line.
            currencies.Dispose()
        Catch ex As System.Exception
            ErrorReport.ShowError(ex, "InvoiceDeliveryForm.FillInformationPanel", "")

            lblPartnerPreview.Text = "NA"
            lblTotalSum.Text = Format(0, "0.00")

        End Try


    End Sub
#Region " Save data "

    Private Function ValidateData() As Boolean

        Try
            ' Repeats the tbNumber_LostFocus padding, so the number is normalized even if the
            ' field never lost focus before OK was pressed.
            tbNumber.Text = StrDup(10 - CDbl(tbNumber.Text).ToString.Length, "0") & CLng(tbNumber.Text)
        Catch ex As InvalidCastException
            tbNumber.Text = StrDup(10 - tbNumber.Text.Length, "0")
        End Try

        If tbNumber.Text.Length < 10 Then
            tbNumber.Text = StrDup(10 - CDbl(tbNumber.Text).ToString.Length, "0") & CLng(tbNumber.Text)
        End If
        ' The referenced invoice number is padded only for note types, where that field is
        ' visible.
        Select Case m_Accounts(0).OperType
            Case TOperType.ReceivedDebitNote, TOperType.ReceivedCreditNote
                Try
                    If config.Country = TCountry.Ukraine Then
                        tbToInvoiceNo.Text = StrDup(10 - tbToInvoiceNo.Text.Length, "0") + tbToInvoiceNo.Text
                    Else
                        tbToInvoiceNo.Text = StrDup(10 - CDbl(tbToInvoiceNo.Text).ToString.Length, "0") & CLng(tbToInvoiceNo.Text)
                    End If
                Catch ex As InvalidCastException
                    tbToInvoiceNo.Text = StrDup(10 - tbToInvoiceNo.Text.Length, "0")
                End Try
        End Select

        ' After padding, the number must parse and be greater than zero. A number that padded to
        ' all zeros is rejected here.
        If MI_IsNumber(tbNumber.Text) Then
            If CLng(tbNumber.Text) <= 0 Then
                MIMessageBox.Show(GetResource("strNoNumber"), Me.Text, MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
                tbNumber.Focus()
                Return False
            End If
        Else
            MIMessageBox.Show(GetResource("strNoNumber"), Me.Text, MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
            tbNumber.Focus()
            Return False
        End If

        Dim operType As TOperType = m_Accounts(0).OperType
        If m_Accounts(0).OperType = TOperType.ImportInvoice Then
            operType = TOperType.ReceivedDebitNote
        End If
        Dim operationTypecondition As String
        ' Deliveries are checked together with consignation accounting receipts, so the same
        ' number cannot be reused across these two operation types.
        If operType = TOperType.Delivery OrElse operType = TOperType.ReceiveConsignationAccounting Then
            operationTypecondition = "OperType IN (" & GetOperTypesInRegulation18(New TOperType() {TOperType.Delivery, TOperType.ReceiveConsignationAccounting}) & ")"
        Else
            operationTypecondition = "OperType IN (" & GetOperTypesInRegulation18(New TOperType() {operType}) & ")"
        End If

        If operType = TOperType.Delivery Then
            ' Removes the text " 2001," from the generated IN list. It matches only where the
            ' entry is preceded by a space and followed by a comma.
            operationTypecondition = operationTypecondition.Replace(" 2001,", "")
        End If
        If operType = TOperType.ReceivedCreditNote Then
            operationTypecondition = operationTypecondition.Replace(" 2038,", "")
        End If

        ' Looks for an invoice, debit note, credit note or import processing document with the
        ' same number and one of the listed operation types. The document's account must also
        ' belong to operations of the same partner with those operation types. TOP 1 is enough,
        ' because one match blocks saving.
        Dim sSQL As String = _
            "SELECT TOP 1 InvoiceNumber" & _
            " FROM documents " & _
            " WHERE InvoiceNumber = '" & tbNumber.Text & "' " & _
                " AND " & operationTypecondition & " AND DocumentType IN (" & CType(TDocumentType.Invoice, String) & ", " & CType(TDocumentType.DebitNote, String) & ", " & CType(TDocumentType.CreditNote, String) & ", " & CType(TDocumentType.ImportProcessing, String) & ")" & _
                    " AND Acct IN (SELECT Acct FROM operations WHERE " & operationTypecondition & " AND PartnerID = " & m_Accounts(0).PartnerID & ")"

        Dim result As Object = dbInvoiceApplication.ExecuteScalar(sSQL)

        ' A match is shown to the user by its number, and the save is refused.
        If Not result Is Nothing Then
            MIMessageBox.Show(String.Format(GetResource("strCannotIssueDeliveryInvoice"), CStr(result)), _
                   GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
            tbNumber.Focus()
            Return False
        End If

        Select Case m_Accounts(0).OperType
            Case TOperType.ReceivedDebitNote, TOperType.ReceivedCreditNote
                ' Outside Ukraine, the referenced invoice number must be numeric and positive.
                ' Ukrainian numbers may be any text, so they skip this check.
                If Not config.Country = TCountry.Ukraine AndAlso MI_IsNumber(tbToInvoiceNo.Text) Then
                    If CLng(tbToInvoiceNo.Text) <= 0 Then
                        MIMessageBox.Show(GetResource("strNonNumericInvoice"), Me.Text, MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
                        tbToInvoiceNo.Focus()
                        Return False
                    End If
                ElseIf Not config.Country = TCountry.Ukraine Then
                    MIMessageBox.Show(GetResource("strNonNumericInvoice"), Me.Text, MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
                    tbToInvoiceNo.Focus()
                    Return False
                End If
        End Select

        Return True

    End Function
    Private Sub InsertData()

        m_CurrentDocument.InvoiceNumber = tbNumber.Text
        ' InvoiceDate and TaxDate both come from tbDate.Tag, the short date string, not from the
        ' displayed text.
        m_CurrentDocument.InvoiceDate = CType(tbDate.Tag, String)
        m_CurrentDocument.TaxDate = CType(tbDate.Tag, String)
        ' Runs before the type-specific fields below are set, so it only fills blanks in the
        ' fields set so far and in the values left from any earlier run.
        ValidateCurrentDocument()

        Select Case m_Accounts(0).OperType
            ' Regulation eighteen operations are stored as plain invoices.
            Case TOperType.RegulationEighteen
                m_CurrentDocument.DocumentType = TDocumentType.Invoice
            ' For notes and import invoices, the referenced invoice date comes from
            ' tbToInvoiceDate.Tag. If no date was chosen, Tag is empty and the ExternalInvoiceDate
            ' column is left out of the insert.
            Case TOperType.ReceivedDebitNote, TOperType.ReceivedDebitNote
                m_CurrentDocument.DocumentType = TDocumentType.DebitNote
                m_CurrentDocument.ExternalInvoiceDate = CType(tbToInvoiceDate.Tag, String)
                m_CurrentDocument.ExternalInvoiceNumber = tbToInvoiceNo.Text
            Case TOperType.ReceivedCreditNote, TOperType.ReceivedCreditNote
                m_CurrentDocument.DocumentType = TDocumentType.CreditNote
                m_CurrentDocument.ExternalInvoiceDate = CType(tbToInvoiceDate.Tag, String)
                m_CurrentDocument.ExternalInvoiceNumber = tbToInvoiceNo.Text
            Case TOperType.ImportInvoice
                m_CurrentDocument.DocumentType = TDocumentType.ImportProcessing
                m_CurrentDocument.ExternalInvoiceDate = CType(tbToInvoiceDate.Tag, String)
                m_CurrentDocument.ExternalInvoiceNumber = tbToInvoiceNo.Text

        End Select
        Dim sSQL As String

        ' Inserts one documents row per selected account, all with the same invoice number, dates
        ' and payment type.
        For Each acct As SelectedAccountDetails In m_Accounts

            Dim operType As TOperType = acct.OperType
            ' Import invoices are stored under the received debit note operation type, which is
            ' the type PrintData and ValidateData also look up.
            If acct.OperType = TOperType.ImportInvoice Then
                operType = TOperType.ReceivedDebitNote
            End If

            ' Combo index 0, 1 or 2 maps to stored payment types 1, 2 or 3, the inverse of the
            ' mapping in the Load handler.
            m_CurrentDocument.PaymentType = CType(cmbPaymentType.SelectedIndex + 1, TPaymentType)
            If m_CurrentDocument.PaymentType < 0 Then m_CurrentDocument.PaymentType = TPaymentType.Cash
            sSQL = " INSERT INTO documents (" & _
                    "Acct, InvoiceNumber, OperType, InvoiceDate, "
            sSQL &= " DocumentType, ExternalInvoiceNumber, PaymentType, "

            ' This condition must stay identical to the one used when the values are added, or the
            ' column and value lists would not match.
            If (m_Accounts(0).OperType = TOperType.ReceivedDebitNote Or m_Accounts(0).OperType = TOperType.ReceivedCreditNote _
            Or m_Accounts(0).OperType = TOperType.ImportInvoice) AndAlso Not String.IsNullOrEmpty(m_CurrentDocument.ExternalInvoiceDate) Then
                sSQL &= " ExternalInvoiceDate, "
            End If

            sSQL &= " Recipient, EGN, Provider, Reason, TaxDate, Description, Place) VALUES ( " & _
                           " " & acct.Acct & ", " & _
                           " '" & m_CurrentDocument.InvoiceNumber & "', " & _
                           " " & CInt(operType) & ", " & _
                           " '" & CDate(m_CurrentDocument.InvoiceDate).ToString("yyyy-MM-dd") & "', " & _
                           " " & CByte(m_CurrentDocument.DocumentType) & ", " & _
                           " '" & m_CurrentDocument.ExternalInvoiceNumber.Replace("'", "''") & "', " & _
                           " " & CByte(m_CurrentDocument.PaymentType) & ", " & _
                           " "

            If (m_Accounts(0).OperType = TOperType.ReceivedDebitNote Or m_Accounts(0).OperType = TOperType.ReceivedCreditNote _
            Or m_Accounts(0).OperType = TOperType.ImportInvoice) AndAlso Not String.IsNullOrEmpty(m_CurrentDocument.ExternalInvoiceDate) Then
                ' Dates are written as yyyy-MM-dd after parsing the short date string with CDate
                ' under the current culture.
                sSQL = sSQL & " '" & CDate(m_CurrentDocument.ExternalInvoiceDate).ToString("yyyy-MM-dd") & "', "
            End If

            sSQL = sSQL & _
                           " '" & m_CurrentDocument.Recipient & "', " & _
                           " '" & m_CurrentDocument.EGN & "', " & _
                           " '" & m_CurrentDocument.Provider & "', " & _
                           " '" & m_CurrentDocument.Reason & "', " & _
                           " '" & CDate(m_CurrentDocument.TaxDate).ToString("yyyy-MM-dd") & "', " & _
                           " '" & m_CurrentDocument.Description & "', " & _
                           " '" & m_CurrentDocument.Place & "' "

            sSQL = sSQL & ")"
            ' Turns every empty quoted value followed by a comma into NULL. Fields that
            ' ValidateCurrentDocument set to a single space stay as ' '. Place is the last value
            ' and is followed by a space, not a comma, so it is never turned into NULL.
            sSQL = sSQL.Replace(" '', ", " NULL ,")
            dbInvoiceApplication.ExecuteNonQuery(sSQL)


        Next

    End Sub

    Private Sub ValidateCurrentDocument()

        ' Sets only the structure field. The insert takes its operation type from each account in
        ' m_Accounts.
        m_CurrentDocument.OperType = TOperType.Delivery

        If m_CurrentDocument.DocumentType < 0 Then m_CurrentDocument.DocumentType = TDocumentType.Invoice
        ' Each empty string becomes a single space. This lets the empty-value replace in
        ' InsertData tell unset structure fields apart from values that are truly empty.
        If m_CurrentDocument.ExternalInvoiceDate = String.Empty Then m_CurrentDocument.ExternalInvoiceDate = " "
        If m_CurrentDocument.ExternalInvoiceNumber = String.Empty Then m_CurrentDocument.ExternalInvoiceNumber = " "

        ' A negative payment type, which the combo mapping cannot produce, falls back to cash.
        If m_CurrentDocument.PaymentType < 0 Then m_CurrentDocument.PaymentType = TPaymentType.Cash
        If m_CurrentDocument.Recipient = String.Empty Then m_CurrentDocument.Recipient = " "
        If m_CurrentDocument.EGN = String.Empty Then m_CurrentDocument.EGN = " "
        If m_CurrentDocument.Provider = String.Empty Then m_CurrentDocument.Provider = " "
        If m_CurrentDocument.Reason = String.Empty Then m_CurrentDocument.Reason = " "

        If m_CurrentDocument.Description = String.Empty Then m_CurrentDocument.Description = " "
        If m_CurrentDocument.Place = String.Empty Then m_CurrentDocument.Place = " "

    End Sub

#End Region
    Private Sub PrintData(ByVal printMode As CommonModule.PrintAndSendEmail, ByVal partnerID As Integer)
        ' None means neither printing nor sending, so no data is loaded.
        If printMode = PrintAndSendEmail.None Then Exit Sub
        Dim documentSource As New DocumentsSource(dbInvoiceApplication, config)
        Dim documentData As DataSet
        Dim printCenter As PrintCenter

        ' Uses the same import-to-debit-note mapping as InsertData, so the document just written
        ' is found by its stored operation type.
        Dim operType As TOperType = m_Accounts(0).OperType
        If m_Accounts(0).OperType = TOperType.ImportInvoice Then
            operType = TOperType.ReceivedDebitNote
        End If
        ' Looks the document up by the invoice number just inserted and the partner, which is why
        ' InsertData must run first.
        documentData = documentSource.GetInvoiceData(operType, m_CurrentDocument.InvoiceNumber, False, partnerID, False)
        printCenter = New PrintCenter(documentData, dbInvoiceApplication, config)

        ' Only the two received note types have a report. Any other operation type loads the data
        ' but prints nothing.
        Select Case operType
            Case TOperType.ReceivedDebitNote
                printCenter.Print("ReceivedDebitNote", printMode)
            Case TOperType.ReceivedCreditNote
                printCenter.Print("ReceivedCreditNote", printMode)
        End Select


    End Sub

End Class
End Namespace
