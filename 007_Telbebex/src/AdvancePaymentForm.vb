' Records an advance payment for one partner, optionally prints a payment document and a fiscal
' receipt, and lets permitted users delete a partner's advance payment data. The constructor
' builds the nomenclature and payment-type helpers over both databases, and the Load handler fills
' them, resolves a preset partner, binds the combos, restores saved control state and sets up the
' receipt checkbox. Partner lookup through F4, Enter or double-click sets m_partnerID and
' m_partnerType and shows the balance using a short-lived Payments object. OK validates the input,
' records the signed amount through a new Payments object and then prints. When a receipt is
' requested, dbApplication's transaction is committed or rolled back according to
' PrintCashReceipt, which reads the account from that same m_payments and so must run after
' AdvancePayment.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Operations
Imports MIMessageBoxButtons = Telbebex.Controls.MIMessageBox.MIMessageBoxButtons
Imports MIMessageBoxIcon = Telbebex.Controls.MIMessageBox.MIMessageBoxIcon

Public Class AdvancePaymentForm

    ' The current database
    Private dbApplication As Database
    ''' <summary>
    ''' Second database handed to every helper; DeletePartnerAdvancedPaymentData reads the advance
    ''' accounts from it while all writes go through dbApplication.
    ''' </summary>
    Private dbReplication As Database

    Private m_config As Setup.Configuration
    Private m_partners As Nomenclatures.Partners
    Private m_objects As Nomenclatures.Objects
    ''' <summary>
    ''' Replaced by a new instance on each partner selection, each OK and each delete;
    ''' PrintCashReceipt and the balance refresh after a delete read whichever instance was created
    ''' last.
    ''' </summary>
    Private m_payments As Payments
    Private m_paymentTypes As PaymentTypes
    Private m_VATGroups As Nomenclatures.VATGroup

    ''' <summary>
    ''' Zero means no partner has been chosen yet; both OK and delete refuse to continue while it is
    ''' 0. It is set by the four-argument constructor or by the partner lookup in tbPartner_KeyDown.
    ''' </summary>
    Private m_partnerID As Integer
    ''' <summary>
    ''' Decides the sign of the recorded amount in btnOK_Click: only Partner_Customer amounts are
    ''' negated.
    ''' </summary>
    Private m_partnerType As PartnerType

    ''' <summary>
    ''' Set at the start of each handled key in tbPartner_KeyDown and cleared at its end, so a key
    ''' pressed while the lookup dialog or search is running is ignored.
    ''' </summary>
    Private m_disableKeys As Boolean

#Region "Constructors"

    ''' <summary>
    ''' Creates a new instance of the Advance Form
    ''' </summary>
    ''' <param name="dbApp">The current Database</param>
    ''' <param name="currentConfig">The System Setup</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal currentConfig As Setup.Configuration)

        ' Only creates the helpers here; their data is not read until AdvancePaymentForm_Load
        ' calls Load on each of them.
        MyBase.New()

        InitializeComponent()

        ' Assign the current database
        dbApplication = dbApp
        dbReplication = dbRepl

        ' Assign the current config
        m_config = currentConfig

        ' The partner and object nomenclatures are later handed to the fiscal printer, and their
        ' tables feed the autocomplete and the object combo.
        m_partners = New Nomenclatures.Partners(dbApplication, dbReplication, m_config)
        m_objects = New Nomenclatures.Objects(dbApplication, dbReplication, m_config)

        m_paymentTypes = New PaymentTypes(dbApplication, dbReplication)
        ' Its table becomes the VAT combo's data source, from which both the OK handler and
        ' PrintCashReceipt read VATValue and Code by ID.
        m_VATGroups = New Nomenclatures.VATGroup(dbApplication, dbReplication, m_config)
    End Sub

    ''' <summary>
    ''' Creates a new instance of the Advance Form
    ''' </summary>
    ''' <param name="dbApp">The current Database</param>
    ''' <param name="currentConfig">The System Setup</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal dbApp As Database,
                   ByVal dbRepl As Database,
                   ByVal currentConfig As Setup.Configuration,
                   ByVal partnerID As Integer)

        ' Chains to the three-argument constructor so every helper exists before the preset
        ' partner ID is stored; Load then looks up this ID, fills the name and shows the balance.
        Me.New(dbApp, dbRepl, currentConfig)

        m_partnerID = partnerID

    End Sub

#End Region

    ''' <summary>
    ''' Validates the partner and amount, records the advance payment, prints the requested
    ''' documents and closes the form. The form also closes after a handled exception; it stays open
    ''' only when the receipt fails to print.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' The body runs only while the button is enabled; it is disabled for the duration of the
        ' save.
        If btnOK.Enabled Then

            ' The typed text is searched again so that an ambiguous name is rejected even if a
            ' partner ID was chosen earlier; the ID itself still comes from the earlier lookup,
            ' not from this search.
            If m_partners.Search(tbPartner.Text.Trim) = Nomenclatures.INomenclature.SearchResultsType.MultipleResults Then
                MIMessageBox.Show(Resources.Dictionary.GetResource("strPartnerNameError"),
                                  Text, MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
                tbPartner.Focus()
                Exit Sub
            End If

            ' A zero ID means the name was typed without being resolved through the lookup or the
            ' constructor.
            If m_partnerID = 0 Then
                MIMessageBox.Show(Resources.Dictionary.GetResource("strPartnerSelectError"),
                                  Text, MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
                tbPartner.Focus()
                Exit Sub
            End If

            ' Val reads only the leading numeric part, so empty or non-numeric text yields 0 and
            ' is rejected here.
            If Val(tbDebtSum.Text) = 0.0 Then
                MIMessageBox.Show(Resources.Dictionary.GetResource("strAmountError"),
                                  Text, MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
                tbDebtSum.Focus()
                Exit Sub
            End If

            Try
                ' It is re-enabled only on the failed-receipt path; on every other path the form
                ' closes at the end.
                btnOK.Enabled = False

                Dim advanceAmt As Double
                Dim paymentID As Integer = cbPaymentType.SelectedValue
                Dim paymentType As TPaymentType = m_paymentTypes.GetPaymentMethodByID(paymentID)
                Dim objectID As Integer = cbObject.SelectedValue
                Dim vatID As Integer = cbVATGroup.SelectedValue
                ' Finds the selected VAT group's row in the combo's own DataTable and reads
                ' VATValue unchanged; PrintCashReceipt divides the same value by 100, so a stored
                ' 20 is passed here as 20 and reaches the receipt line as 0.2.
                Dim vat As Double = CDbl(CType(cbVATGroup.DataSource, DataTable).
                                   Select("ID=" & vatID)(0)("VATValue"))

                ' Calculate the amount
                Double.TryParse(tbDebtSum.Text, advanceAmt)

                ' Customer amounts are stored negative: an entered 150.00 becomes -150.00, while
                ' every other partner type keeps the positive value.
                If m_partnerType = PartnerType.Partner_Customer Then
                    advanceAmt = -1.0 * advanceAmt
                End If

                ' Unlike the balance lookups, which pass object 0, this instance is bound to the
                ' object chosen in cbObject.
                m_payments = New Payments(dbApplication,
                                          dbReplication,
                                          m_config,
                                          TOperType.OPER_INCOM_AV_PAY,
                                          m_partnerID,
                                          Nothing,
                                          False,
                                          objectID)

                ' The last argument is True only when no receipt is requested. When a receipt is
                ' requested, this method commits or rolls back dbApplication's transaction itself
                ' after printing.
                m_payments.AdvancePayment(advanceAmt,
                                          paymentType, paymentID,
                                          m_partnerID, objectID, vatID, vat, chbPrintReceipt.Checked = False)

                ' AdvancePaymentAcct is read only after AdvancePayment has run in this same click.
                If chbPrintDocument.Checked Then
                    m_payments.PrintAdvancePaymentDocument(m_payments.AdvancePaymentAcct)
                End If

                If chbPrintReceipt.Checked Then
                    ' A successful print commits. A failed print rolls back, reports the error,
                    ' re-enables OK and returns without closing the form, so the user can retry.
                    If PrintCashReceipt() Then
                        dbApplication.CommitTransaction()
                    Else
                        dbApplication.RollBackTransaction()
                        MIMessageBox.Show(Resources.Dictionary.GetResource("strPrintError"),
                                          Resources.Dictionary.GetResource("strWarning"),
                                          MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
                        btnOK.Enabled = True
                        m_payments.Dispose()
                        Exit Sub
                    End If
                End If

                ' Reached after a commit or when no receipt was requested.
                m_payments.Dispose()

            Catch connEx As DatabaseConnectionException
                ' Each database-specific failure rolls back dbApplication, logs the failure
                ' through WriteError and shows its own warning. The form still closes afterwards.
                dbApplication.RollBackTransaction()
                WriteError(connEx, "AdvancePaymentForm.btnOK_Click")
                MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"),
                                  Resources.Dictionary.GetResource("strWarning"),
                                  MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            Catch spaceEx As DatabaseNoSpaceException
                dbApplication.RollBackTransaction()
                WriteError(spaceEx, "AdvancePaymentForm.btnOK_Click")
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"),
                                  Resources.Dictionary.GetResource("strWarning"),
                                  MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            Catch corruptEx As DatabaseCorruptedException
                dbApplication.RollBackTransaction()
                WriteError(corruptEx, "AdvancePaymentForm.btnOK_Click")
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"),
                                  Resources.Dictionary.GetResource("strWarning"),
                                  MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            Catch identEx As ReplicationIdentityRangeException
                dbApplication.RollBackTransaction()
                WriteError(identEx, "AdvancePaymentForm.btnOK_Click")
                MIMessageBox.Show(Resources.Dictionary.GetResource("strReplicationIdentityRangeException"),
                                  Resources.Dictionary.GetResource("strWarning"),
                                  MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            Catch msgEx As DatabaseTriggerMessageException
                ' Trigger exceptions carry their own text, so their Message is shown instead of a
                ' resource string.
                dbApplication.RollBackTransaction()
                WriteError(msgEx, "AdvancePaymentForm.btnOK_Click")
                MIMessageBox.Show(msgEx.Message, Resources.Dictionary.GetResource("strWarning"),
                                  MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            Catch ex As Exception
                ' Any other failure also rolls back, but it is reported through
                ' ErrorReport.ShowError rather than WriteError.
                dbApplication.RollBackTransaction()
                ErrorReport.ShowError(ex, "AdvancePaymentForm.btnOK_Click",
                                      Resources.Dictionary.GetResource("strAdvancePaymentError"))
            End Try

            ' Runs after success and after any caught exception alike.
            Close()

        End If
    End Sub

    ''' <summary>
    ''' Requires a selected partner, asks for confirmation, deletes the partner's advance payment
    ''' data and refreshes the shown balance. The confirmation text depends on whether the partner
    ''' has already used part of the advance.
    ''' </summary>
    Private Sub btnDeleteDoc_Click(sender As System.Object, e As System.EventArgs) Handles btnDeleteDoc.Click

        If m_partnerID = 0 Then
            MIMessageBox.Show(Resources.Dictionary.GetResource("strPartnerSelectError"),
                              Text, MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)
            tbPartner.Focus()
            Exit Sub
        End If

        Try
            Dim msgInfo As String

            ' A row with Mode = -1 for this partner selects the stronger confirmation, which warns
            ' that all advance payments will be deleted.
            If PartnerHasUsedAdvancedPayment(m_partnerID) Then
                msgInfo = Resources.Dictionary.GetResource("strConfirmDeleteAllAdvancedPayments")
            Else
                msgInfo = Resources.Dictionary.GetResource("strConfirmDeleteAdvancedPayment")
            End If

            Dim result As MIMessageBox.DialogResult = MIMessageBox.Show(msgInfo,
                                                                 Resources.Dictionary.GetResource("strWarning"),
                                                                 MIMessageBoxButtons.YesNo,
                                                                 MIMessageBoxIcon.Question)
            If result = MIMessageBox.DialogResult.Yes Then

                ' Busy(False) below is reached only on the success path; the Activated handler
                ' also resets it.
                Busy(True)

                DeletePartnerAdvancedPaymentData(m_partnerID)


                ' The balance is re-read after the deletion and shown with two decimals, for
                ' example 0 shows as 0.00.
                lblPartnerBalance.Text = Format(m_payments.GetAdvancePaymentBalance(m_partnerID), "0.00")

                Busy(False)

            End If


        Catch connEx As DatabaseConnectionException
            ' Unlike btnOK_Click, the form stays open after a failed delete; each branch rolls
            ' back, logs the failure and warns.
            dbApplication.RollBackTransaction()

            WriteError(connEx, "AdvancePaymentForm.btnDeleteDoc_Click")

            MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"),
                              Resources.Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
        Catch spaceEx As DatabaseNoSpaceException
            dbApplication.RollBackTransaction()

            WriteError(spaceEx, "AdvancePaymentForm.btnDeleteDoc_Click")

            MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"),
                              Resources.Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)

        Catch corruptEx As DatabaseCorruptedException
            dbApplication.RollBackTransaction()

            WriteError(corruptEx, "AdvancePaymentForm.btnDeleteDoc_Click")

            MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"),
                              Resources.Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
        Catch identEx As ReplicationIdentityRangeException
            dbApplication.RollBackTransaction()

            WriteError(identEx, "AdvancePaymentForm.btnDeleteDoc_Click")

            MIMessageBox.Show(Resources.Dictionary.GetResource("strReplicationIdentityRangeException"),
                              Resources.Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
        Catch msgEx As DatabaseTriggerMessageException
            dbApplication.RollBackTransaction()

            WriteError(msgEx, "AdvancePaymentForm.btnDeleteDoc_Click")

            MIMessageBox.Show(msgEx.Message,
                              Resources.Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)

        Catch ex As Exception
            dbApplication.RollBackTransaction()
            ' ShowError gets an empty text here, and the generic advance-payment error is then
            ' shown in a separate message box.
            ErrorReport.ShowError(ex, "AdvancePaymentForm.btnDeleteDoc_Click", "")

            MIMessageBox.Show(Resources.Dictionary.GetResource("strAdvancePaymentError"),
                              Resources.Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Exclamation)

        End Try
    End Sub

    ''' <summary>
    ''' Resets the busy cursor every time the form becomes active, for example after the partner
    ''' dialog closes.
    ''' </summary>
    Private Sub AdvancePaymentForm_Activated(ByVal sender As Object,
                                             ByVal e As System.EventArgs) Handles Me.Activated
        ' Set the cursor for busy
        Busy(False)

    End Sub

    ''' <summary>
    ''' Saves the window state and the payment type and both checkboxes to the same file, and with
    ''' the same controls, that the Load handler restores.
    ''' </summary>
    Private Sub AdvancePaymentForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Save the form state        
        Serialization.Save("AdvancePaymentForm.dat", Me, cbPaymentType, chbPrintDocument, chbPrintReceipt)
    End Sub

    ''' <summary>
    ''' Order matters here: the nomenclatures must be loaded before the preset partner is found and
    ''' before FillCombos binds to their tables. FillCombos must run before Restore so that the
    ''' saved payment type can be selected.
    ''' </summary>
    Private Sub AdvancePaymentForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Set the Context Help ID
        SetHelpKeyword(Me, Me.Text)

        Try
            ' Load data
            m_partners.Load()
            m_objects.Load()
            m_VATGroups.Load()

            ' A preset partner from the four-argument constructor is resolved by ID. Its balance
            ' is read through a temporary Payments object bound to object 0 and disposed right
            ' away.
            If m_partnerID > 0 Then
                m_partners.Find(m_partnerID)
                tbPartner.Text = m_partners.Partner.Company
                m_partnerType = m_partners.Partner.Type
                m_payments = New Payments(dbApplication,
                                          dbReplication,
                                          m_config,
                                          TOperType.OPER_INCOM_AV_PAY,
                                          m_partnerID,
                                          Nothing,
                                          False,
                                          0)
                lblPartnerBalance.Text = Format(m_payments.GetAdvancePaymentBalance(m_partnerID), "0.00")
                m_payments.Dispose()
            End If

            ' Binds cbObject and cbVATGroup to the tables loaded just above.
            FillCombos()

            ' Set the autocue source
            tbPartner.AutoCompleteSource = AutoCompleteSource.CustomSource
            tbPartner.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            ' Suggestions come from the partner nomenclature loaded at the start of this method.
            tbPartner.AutoCompleteCustomSource = m_partners.AutoCompleteSource

            ' Restore the form state
            Serialization.Restore("AdvancePaymentForm.dat", Me, cbPaymentType, chbPrintDocument, chbPrintReceipt)

            ' Check if the Cash Register is active
            chbPrintReceipt.Text = Resources.Dictionary.GetResource("mnuPrintReceipt.Text")
            ' The receipt checkbox is usable only when the configuration allows printing to the
            ' fiscal printer.
            chbPrintReceipt.Enabled = m_config.PrintToFP

            ' Задава се стойност по подразбиране на Касова бележка
            If (m_config.isRegulation18 OrElse m_config.Country = 1) AndAlso chbPrintReceipt.Enabled Then
                ' Under isRegulation18 or Country = 1, with printing allowed, the receipt is
                ' forced on and locked. This overrides whatever state Restore brought back.
                chbPrintReceipt.Checked = True
                ' Locking the checkbox keeps the user from skipping the receipt.
                chbPrintReceipt.Enabled = False
            Else
                ' Ако не е поръчано печатане, не отмяташ пускане на бележка
                If Not chbPrintReceipt.Enabled Then chbPrintReceipt.Checked = False
            End If

            'button Delete
            btnDeleteDoc.Visible = (Security.UserSecurity.Security.GetControlSetting(Security.UserSecurity.Security.ActiveUserID, "mnuEditPaysbtnDeleteDoc") = PermisionType.Available)

            ' Показва се номер на данъчния документ, ако е активен ФУ и е сменена държавата с България
            If m_config.isRegulation18 Then
                ' A placeholder receipt with account 0 and total 0 is built only so Regulation18
                ' can report the next number; nothing is printed here.
                Dim rcp As New WarehousePro.ECRReceipt()
                Dim src As New WarehousePro.ReceiptSource()
                src.Acct = 0 'Temp source acct
                src.OperType = TOperType.AdvancePayment  'True OperType
                src.Total = 0
                rcp.ReceiptType = DeviceManagerSettings.CommonEnums.ReceiptTypes.Fiscal
                rcp.SourceDocs.Add(src)
                Dim fp As WarehousePro.PrintToFiscalPrinterBase
                ' The printer class is chosen from FPPrintSource. PrintCashReceipt repeats the
                ' same selection, so a new print source has to be added in both places.
                Select Case m_config.FPPrintSource
                    Case Setup.Configuration.TPrintReceiptSource.PrintToFPServerOld
                        fp = New WarehousePro.PrintToFPServerOld(dbApplication, m_config)
                    Case Setup.Configuration.TPrintReceiptSource.PrintToFPManagerNew
                        fp = New WarehousePro.PrintToFPManagerNew(dbApplication, m_config)
                    Case Setup.Configuration.TPrintReceiptSource.PrintToDeviceManager
                        fp = New WarehousePro.PrintToDeviceManager(dbApplication, m_config)
                    Case Setup.Configuration.TPrintReceiptSource.PrintToSmartPrinter
                        fp = New WarehousePro.PrintToSmartPrinter(dbApplication, m_config)
                    Case Else
                        fp = Nothing
                End Select

                ' Without a printer connection the user is warned and the rest of the setup is
                ' skipped, so the checkbox keeps its resource text.
                If Not fp.IsConnected Then
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strNoECRConnection"),
                                      Resources.Dictionary.GetResource("strWarning"),
                                      MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
                    Exit Sub
                End If

                ' The printer is given the partner and object nomenclatures loaded by this form.
                fp.Partners = m_partners
                fp.Locations = m_objects

                ' Only for Bulgaria, the checkbox caption is replaced by the next unique sale
                ' number in bold. This instance passes the active user ID and False, whereas
                ' PrintCashReceipt passes 0 and True.
                If m_config.Country = TCountry.Bulgaria Then
                    'Дай следващия номер на документ
                    Dim r18 As New Operations.Regulation18(dbApplication, m_config, fp, rcp, m_config.ActiveUserID, 0, False)
                    chbPrintReceipt.Text = $"УНП: {r18.GetNextUniqueSaleNumber}"
                    chbPrintReceipt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8, System.Drawing.FontStyle.Bold)
                    r18 = Nothing
                    rcp = Nothing
                End If
            End If


        Catch connEx As DatabaseConnectionException
            ' No transaction is rolled back on load failures; they are only logged and reported,
            ' and the form stays open.
            WriteError(connEx, "AdvancePaymentForm_Load")

            MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"),
                              Resources.Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
        Catch spaceEx As DatabaseNoSpaceException
            WriteError(spaceEx, "AdvancePaymentForm_Load")

            MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"),
                              Resources.Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
        Catch corruptEx As DatabaseCorruptedException
            WriteError(corruptEx, "AdvancePaymentForm_Load")

            MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"),
                              Resources.Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
        Catch identEx As ReplicationIdentityRangeException
            WriteError(identEx, "AdvancePaymentForm_Load")

            MIMessageBox.Show(Resources.Dictionary.GetResource("strReplicationIdentityRangeException"),
                              Resources.Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
        Catch msgEx As DatabaseTriggerMessageException
            WriteError(msgEx, "AdvancePaymentForm_Load")

            MIMessageBox.Show(msgEx.Message,
                              Resources.Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
        Catch ex As Exception
            ErrorReport.ShowError(ex, "AdvancePaymentForm_Load", "")
        End Try
    End Sub

    ''' <summary>
    ''' Double-click is routed to the F4 branch of tbPartner_KeyDown, which always opens the partner
    ''' dialog.
    ''' </summary>
    Private Sub tbPartner_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbPartner.DoubleClick
        tbPartner_KeyDown(Me, New KeyEventArgs(Keys.F4))
    End Sub

    ''' <summary>
    ''' F4 positions the partner list on the typed text and always opens the dialog. Enter accepts a
    ''' single match directly and opens the dialog otherwise. On acceptance, both paths set the
    ''' partner ID and type, show the balance and move focus to the amount. A cancelled dialog
    ''' leaves the previous partner values unchanged.
    ''' </summary>
    Private Sub tbPartner_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbPartner.KeyDown

        If Not m_disableKeys Then
            Select Case e.KeyCode
                Case Keys.F4
                    m_disableKeys = True
                    Busy(True)

                    ' The search result is ignored here; the call only positions the nomenclature
                    ' before the dialog opens on it.
                    m_partners.Find(tbPartner.Text.Trim, False)

                    Dim nomenclaturesForm As New Nomenclatures.PartnersForm(m_partners, False, True)

                    If nomenclaturesForm.ShowDialog = DialogResult.OK Then

                        tbPartner.Text = m_partners.Partner.Company
                        m_partnerID = m_partners.Partner.ID
                        m_partnerType = m_partners.Partner.Type
                        m_payments = New Payments(dbApplication, dbReplication, m_config, TOperType.OPER_INCOM_AV_PAY, m_partnerID, Nothing, False, 0)
                        lblPartnerBalance.Text = Format(m_payments.GetAdvancePaymentBalance(m_partnerID), "0.00")
                        m_payments.Dispose()
                        tbDebtSum.Focus()


                    End If

                    ' The dialog is disposed whether or not the user confirmed it.
                    nomenclaturesForm.Dispose()
                    Busy(False)
                    m_disableKeys = False
                Case Keys.Enter
                    m_disableKeys = True
                    Busy(True)

                    ' A single match skips the dialog, for example when the typed text names
                    ' exactly one company.
                    If m_partners.Find(tbPartner.Text.Trim, False) = Nomenclatures.INomenclature.SearchResultsType.SingleResult Then

                        tbPartner.Text = m_partners.Partner.Company
                        m_partnerID = m_partners.Partner.ID
                        m_partnerType = m_partners.Partner.Type
                        m_payments = New Payments(dbApplication,
                                                  dbReplication,
                                                  m_config, TOperType.OPER_INCOM_AV_PAY,
                                                  m_partnerID, Nothing, False, 0)
                        lblPartnerBalance.Text = Format(m_payments.GetAdvancePaymentBalance(m_partnerID), "0.00")
                        m_payments.Dispose()
                        tbDebtSum.Focus()

                        Busy(False)
                        m_disableKeys = False

                    Else

                        Dim nomenclaturesForm As New Nomenclatures.PartnersForm(m_partners, False, True)

                        If nomenclaturesForm.ShowDialog = DialogResult.OK Then
                            tbPartner.Text = m_partners.Partner.Company
                            m_partnerID = m_partners.Partner.ID
                            m_partnerType = m_partners.Partner.Type
                            m_payments = New Payments(dbApplication, dbReplication, m_config, TOperType.OPER_INCOM_AV_PAY, m_partnerID, Nothing, False, 0)
                            lblPartnerBalance.Text = Format(m_payments.GetAdvancePaymentBalance(m_partnerID), "0.00")
                            m_payments.Dispose()
                            tbDebtSum.Focus()
                        End If

                        nomenclaturesForm.Dispose()

                        Busy(False)
                        m_disableKeys = False
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Normalizes the amount to two decimals through Val, so non-numeric text becomes 0.00 and the
    ''' OK check then rejects it.
    ''' </summary>
    Private Sub tbDebtSum_LostFocus(sender As System.Object, e As System.EventArgs) Handles tbDebtSum.LostFocus
        tbDebtSum.Text = Format(Val(tbDebtSum.Text), "0.00")
    End Sub

#Region "Fill combos"

    ''' <summary>
    ''' Binds the three combos by Name and ID. DisplayMember and ValueMember are set before
    ''' DataSource so each binding uses them from the start.
    ''' </summary>
    Private Sub FillCombos()

        cbPaymentType.DisplayMember = "Name"
        cbPaymentType.ValueMember = "ID"
        ' The offered payment types depend on whether the configuration allows cash payment.
        cbPaymentType.DataSource = m_paymentTypes.GetAvailablePaymentTypes(m_config.IsPaymentCashAllowed, 0, False)

        cbObject.DisplayMember = "Name"
        cbObject.ValueMember = "ID"
        cbObject.DataSource = m_objects.NomenclatureDataSet.Tables(0)

        cbVATGroup.DisplayMember = "Name"
        cbVATGroup.ValueMember = "ID"
        cbVATGroup.DataSource = m_VATGroups.NomenclatureDataSet.Tables(0)

        ' A positive object ID from the configuration fixes the object: it is selected and the
        ' combo is locked. Otherwise the user picks the object.
        Dim objectId As Integer = m_config.GetObjectID(dbApplication, True)
        If objectId > 0 Then
            cbObject.SelectedValue = objectId
            cbObject.Enabled = False
        End If

    End Sub

#End Region

#Region "Print fiscal receipt"
    ''' <summary>
    ''' Печат на касова бележка за плащане
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function PrintCashReceipt() As Boolean

        ' Starts as True, so when no line is printed (a bank payment, or a zero amount without
        ' PrintZeroPayment) the caller treats the receipt as printed and commits.
        Dim receiptPrinted As Boolean = True
        Dim rcp As New WarehousePro.CashReceipt()
        Dim paymentTypes As New PaymentTypes(dbApplication, dbReplication)
        Dim paymentType As TPaymentType
        Dim amount As Double
        Dim fp As WarehousePro.PrintToFiscalPrinterBase

        ' Payment type and amount are re-read from the controls, unsigned: a customer's stored
        ' -150.00 is printed as 150.00.
        paymentType = paymentTypes.GetPaymentMethodByID(CInt(cbPaymentType.SelectedValue))
        Double.TryParse(tbDebtSum.Text, amount)

        ' Setup the official receipt
        Dim officialReceipt As New WarehousePro.ECRReceipt()

        Dim src As New WarehousePro.ReceiptSource()
        ' Links the receipt to the account just created by AdvancePayment, so this function must
        ' run after that call in btnOK_Click.
        src.Acct = m_payments.AdvancePaymentAcct
        src.OperType = TOperType.AdvancePayment  'True OperType
        src.Total = amount
        officialReceipt.ReceiptType = DeviceManagerSettings.CommonEnums.ReceiptTypes.Fiscal
        officialReceipt.SourceDocs.Add(src)

        ' Same printer selection as in AdvancePaymentForm_Load.
        Select Case m_config.FPPrintSource
            Case Setup.Configuration.TPrintReceiptSource.PrintToFPServerOld
                fp = New WarehousePro.PrintToFPServerOld(dbApplication, m_config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToFPManagerNew
                fp = New WarehousePro.PrintToFPManagerNew(dbApplication, m_config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToDeviceManager
                fp = New WarehousePro.PrintToDeviceManager(dbApplication, m_config)
            Case Setup.Configuration.TPrintReceiptSource.PrintToSmartPrinter
                fp = New WarehousePro.PrintToSmartPrinter(dbApplication, m_config)
            Case Else
                fp = Nothing
        End Select

        ' No connection returns False, which makes btnOK_Click roll back the payment.
        If Not fp.IsConnected Then
            MIMessageBox.Show(Resources.Dictionary.GetResource("strNoECRConnection"),
                              Resources.Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
            receiptPrinted = False
            Return receiptPrinted
        End If

        fp.Partners = m_partners
        fp.Locations = m_objects

        'Регистрирай продажбата и вземи следващия номер на документ

        If m_config.Country = TCountry.Bulgaria Then
            'Дай следващия номер на документ        
            Dim r18 As New Operations.Regulation18(dbApplication, m_config, fp, officialReceipt, 0, 0, True)
            ' Only for Bulgaria, the next unique sale number is stored on the receipt's single
            ' source document before printing.
            officialReceipt.SourceDocs(0).UniqueSerialNumber = r18.GetNextUniqueSaleNumber
        End If

        ' A line is printed only for non-bank payments, and a zero amount only when
        ' PrintZeroPayment is set.
        If paymentType <> TPaymentType.Bank AndAlso
            (m_config.PrintZeroPayment OrElse amount <> 0.0) Then

            Dim line As New WarehousePro.ReceiptLine()

            line.Code = String.Empty
            ' The receipt line is named after the form's title.
            line.Name = Me.Text
            line.Quantity = 1
            line.Price = amount
            ' Добавяне на НДС
            line.VATCode = CType(cbVATGroup.DataSource, DataTable).
                               Select("ID=" & CInt(cbVATGroup.SelectedValue))(0)("Code").ToString
            ' VATValue is stored as a percentage and the receipt expects a fraction: 20 becomes
            ' 0.2.
            line.VATValue = CDbl(CType(cbVATGroup.DataSource, DataTable).
                               Select("ID=" & CInt(cbVATGroup.SelectedValue))(0)("VATValue")) / 100.0

            ' GoodType and PaymentType are set only when the form title matches the
            ' advance-payment resource text.
            If Me.Text = Resources.Dictionary.GetResource("strAdvancePayment") Then
                line.GoodType = 9
                line.PaymentType = 3
            End If

            ' A single line with quantity 1, so the receipt total equals the amount.
            rcp.ReceiptLines.Add(line)
            rcp.Total = amount

            ' Обхождане на бъг с неработеща функционалност Платено с банка в Datecs DP-25
            Select Case paymentType
                Case TPaymentType.Cash
                    rcp.PaidCash = amount
                Case TPaymentType.Bank
                    rcp.PaidBank = amount
                Case TPaymentType.Card
                    rcp.PaidCard = amount
                Case TPaymentType.Voucher
                    rcp.PaidVoucher = amount
                Case TPaymentType.ElectronicPoints
                    rcp.PaidElectronicPoints = amount
                Case TPaymentType.Other1
                    rcp.PaidOther1 = amount
                Case TPaymentType.Other2
                    rcp.PaidOther2 = amount
                Case TPaymentType.Other3
                    rcp.PaidOther3 = amount
                Case TPaymentType.Other4
                    rcp.PaidOther4 = amount
            End Select
            ' The printer's result becomes the return value that decides commit or rollback in
            ' btnOK_Click.
            receiptPrinted = fp.PrintReceipt(rcp, officialReceipt, False)
        End If

        Return receiptPrinted

    End Function

#End Region

    ''' <summary>
    ''' Returns True when ExecuteScalar gives back anything other than Nothing, that is, when the
    ''' query finds a Mode = -1 advance row for the partner.
    ''' </summary>
    Private Function PartnerHasUsedAdvancedPayment(ByVal partnerID As Integer) As Boolean
        Dim sql As String = "SELECT Qtty FROM payments WHERE PartnerID = ? AND OperType = ? AND Mode = -1"
        Dim value As Object = dbApplication.ExecuteScalar(sql, New Object() {partnerID, CInt(TOperType.AdvancePayment)})
        Return value IsNot Nothing

    End Function

    ''' <summary>
    ''' Removes the nextacct entries for the partner's advance accounts, then posts an advance
    ''' payment equal to the negated sum of Qtty*Mode. For example, rows of 100 with Mode 1 and 40
    ''' with Mode -1 sum to 60, so -60 is posted with VAT group 0 and VAT 0.
    ''' </summary>
    Private Sub DeletePartnerAdvancedPaymentData(ByVal partnerID As Integer)
        Dim command As String
        Dim value As Object

        ' Delete NextAcct
        Dim prefix As String = "AP"
        ' Only the nextacct entries for the advance accounts of the selected partner are removed.
        ' The accounts are read through dbReplication and deleted through dbApplication.
        command = "SELECT Acct FROM payments WHERE OperType = ? AND PartnerID = ? GROUP BY Acct"
        Dim dt As DataTable = dbReplication.ExecuteDataset(command, New Object() {CInt(TOperType.AdvancePayment), partnerID}).Tables(0)
        For Each row As DataRow In dt.Rows
            command = "DELETE FROM nextacct WHERE NextAcct = ?"
            If Not IsDBNull(row("Acct")) Then
                ' The nextacct key is the "AP" prefix followed by the account, for example account
                ' 15 becomes AP15; rows with a null account are skipped.
                dbApplication.ExecuteNonQuerySpecial(command, New Object() {prefix & CStr(row("Acct"))})
            End If
        Next

        ' SUM yields DBNull when the partner has no advance rows, in which case nothing is posted.
        command = "SELECT SUM(Qtty*Mode) FROM payments WHERE PartnerID = ? AND OperType = ?"
        value = dbApplication.ExecuteScalar(command, New Object() {partnerID, CInt(TOperType.AdvancePayment)})

        If Not IsDBNull(value) Then
            ' The offsetting payment uses whatever payment type and object are currently selected
            ' in the combos.
            Dim paymentID As Integer = CInt(cbPaymentType.SelectedValue)
            Dim paymentType As TPaymentType = m_paymentTypes.GetPaymentMethodByID(paymentID)
            Dim objectID As Integer = cbObject.SelectedValue


            m_payments = New Payments(dbApplication,
                                      dbReplication,
                                      m_config,
                                      TOperType.OPER_INCOM_AV_PAY,
                                      partnerID,
                                      Nothing,
                                      False,
                                      objectID)

            ' The last argument is True, the same value btnOK_Click passes when no receipt is
            ' printed; no commit or rollback follows in this method.
            m_payments.AdvancePayment(CDbl(value) * -1, paymentType, paymentID, partnerID, objectID, 0, 0, True)

        End If

    End Sub

End Class
