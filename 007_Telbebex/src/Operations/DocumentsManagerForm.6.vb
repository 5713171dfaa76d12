' Code-behind for the documents manager's context actions: editing, paying for and cancelling the
' first selected operation, plus helpers that rebind and sort the operations and items grids. Each
' action reads the account number and operation type from m_SelectedOperations(0), confirms the
' document still exists, and then builds the matching operation object that owns the database
' work. Editing and cancelling first pass a per-type permission check, IsDocumentEditAllowed, and
' a fiscal receipt check before anything changes. Payments are committed only after the optional
' fiscal receipt prints. UpdateOperationsDataSource is the single rebinding path, and it replaces
' the selection list every time it runs.
Imports System.Data.SqlClient
Imports System.Net
Imports Telbebex.Common
Imports Telbebex.CommonDatabase
Imports Telbebex.Controls
Imports Telbebex.Controls.MIMessageBox
Imports Telbebex.CustomerOrdering.Panels
Imports Telbebex.Data
Imports Telbebex.DBConfiguration
Imports Telbebex.Nomenclatures
Imports Telbebex.Operations.DocumentsSearchForm
Imports Telbebex.Resources
Imports Telbebex.Setup
Imports Telbebex.WarehousePro
Imports Number2String

Namespace Operations
Partial Public Class DocumentsManagerForm
    Inherits MIForm

#Region " Context Menu items handling "

#Region "'Edit'"


    ''' <summary>
    ''' Opens the editor form for the first selected operation; only one document is edited even
    ''' when several rows are selected.
    ''' </summary>
    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click

        If m_SelectedOperations.Count > 0 Then

            ' Every Exit Sub below sits inside this Try, so the Finally block still runs
            ' Busy(False), including the early exit before Busy(True) is called.
            Try

                Dim Acct As Integer = m_SelectedOperations(0).Acct
                Dim OperType As TOperType = m_SelectedOperations(0).OperType
                Dim currentOperation As operations = Nothing
                Dim currentForm As OperationsForm = Nothing

                ' Stops quietly when the document was removed after the grid was loaded.
                If Not OperationExists(OperType, Acct) Then
                    Exit Sub
                End If

                Busy(True)

                ' Each branch follows the same order: construct the operation, check edit
                ' permission, load it from the database, then wrap it in its editor form. Loading
                ' after the permission check means a refused document is never read.
                Select Case OperType
                    Case TOperType.Sale
                        currentOperation = New Sale(dbApplication, dbReplication, m_config, TOperType.Sale)
                        CType(currentOperation, Sale).DocNumber = Acct
                        ' Only Sale and Delivery pass IgnoreInvoiceCheck(), so holding Shift can
                        ' bypass the invoice check for users above the plain User level. Every
                        ' other type always passes False.
                        If Not currentOperation.IsDocumentEditAllowed(Acct, String.Empty, IgnoreInvoiceCheck()) Then
                            MIMessageBox.Show(currentOperation.InvalidData.Message, Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                            Exit Sub
                        End If

                        ' Under regulation 18, a sale that already has a fiscal receipt is
                        ' refused, even when the general edit check allowed it.
                        If m_config.isRegulation18 AndAlso OperationHasFiscalReceipt(Acct, TOperType.Sale) Then
                            MIMessageBox.Show("Операцията не може да бъде редактирана, тъй като има издаден Фискален бон!", Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                            Exit Sub
                        End If

                        currentOperation.LoadOperationFromDatabase(Acct)
                        currentForm = New SaleForm(currentOperation)
                    Case TOperType.Delivery
                        currentOperation = New Delivery(dbApplication, dbReplication, m_config) With {.DocNumber = Acct}
                        If Not currentOperation.IsDocumentEditAllowed(Acct, String.Empty, IgnoreInvoiceCheck()) Then
                            MIMessageBox.Show(currentOperation.InvalidData.Message, Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        currentOperation.LoadOperationFromDatabase(Acct)
                        currentForm = New DeliveryForm(currentOperation)
                    Case TOperType.Waste
                        currentOperation = New Waste(dbApplication, dbReplication, m_config) With {.DocNumber = Acct}
                        If Not currentOperation.IsDocumentEditAllowed(Acct, String.Empty, False) Then
                            MIMessageBox.Show(currentOperation.InvalidData.Message, Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        currentOperation.LoadOperationFromDatabase(Acct)
                        currentForm = New WasteForm(currentOperation)
                    Case TOperType.DebitNote
                        ' The debit note gets no DocNumber here, unlike the other types. Its
                        ' permission is checked against a menu path built from localized menu
                        ' captions joined with "/".
                        currentOperation = New DebitNote(dbApplication, dbReplication, m_config, False)
                        Dim DefaultOperationsGroup As String = String.Empty
                        DefaultOperationsGroup = Dictionary.GetResource("mnuOperations.Text") & "/" & Dictionary.GetResource("mnuOperInvoice.Text") & "/" &
                            Dictionary.GetResource("mnuOperIssueTaxDocuments.Text") & "/" & Dictionary.GetResource("mnuOperInvoiceDebitCancel.Text")
                        If Not currentOperation.IsDocumentEditAllowed(Acct, DefaultOperationsGroup, False) Then
                            MIMessageBox.Show(currentOperation.InvalidData.Message, Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                            Exit Sub
                        End If

                        currentOperation.LoadOperationFromDatabase(Acct)

                        ' A sign of tosNone marks a note raised by sum rather than by items, so
                        ' BySum is set before the form opens. The sign is read after the operation
                        ' is loaded.
                        If currentOperation.GetOperationSign(currentOperation.OperType, Acct) = OperationSign.tosNone Then
                            CType(currentOperation, DebitNote).BySum = True
                        End If
                        ' A second permission check runs against the shorter invoice menu path.
                        ' The note opens only if both the cancel-level path and the invoice-level
                        ' path allow it.
                        DefaultOperationsGroup = Dictionary.GetResource("mnuOperations.Text") & "/" & Dictionary.GetResource("mnuOperInvoice.Text")
                        If Not currentOperation.IsDocumentEditAllowed(Acct, DefaultOperationsGroup, False) Then
                            MIMessageBox.Show(currentOperation.InvalidData.Message, Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        currentForm = New DebitCreditNoteForm(currentOperation)
                    Case TOperType.CreditNote
                        Dim DefaultOperationsGroup As String = String.Empty
                        currentOperation = New CreditNote(dbApplication, dbReplication, m_config, False)
                        DefaultOperationsGroup = Dictionary.GetResource("mnuOperations.Text") & "/" & Dictionary.GetResource("mnuOperInvoice.Text") & "/" &
                                                Dictionary.GetResource("mnuOperIssueTaxDocuments.Text") & "/" & Dictionary.GetResource("mnuOperInvoiceCreditCancel.Text")

                        If Not currentOperation.IsDocumentEditAllowed(Acct, DefaultOperationsGroup, False) Then
                            MIMessageBox.Show(currentOperation.InvalidData.Message, Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                            Exit Sub
                        End If

                        currentOperation.LoadOperationFromDatabase(Acct)


                        ' Same by-sum detection as for debit notes; both note kinds share
                        ' DebitCreditNoteForm.
                        If currentOperation.GetOperationSign(currentOperation.OperType, Acct) = OperationSign.tosNone Then
                            CType(currentOperation, CreditNote).BySum = True
                        End If
                        DefaultOperationsGroup = Dictionary.GetResource("mnuOperations.Text") & "/" & Dictionary.GetResource("mnuOperInvoice.Text")
                        If Not currentOperation.IsDocumentEditAllowed(Acct, DefaultOperationsGroup, False) Then
                            MIMessageBox.Show(currentOperation.InvalidData.Message, Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        currentForm = New DebitCreditNoteForm(currentOperation)
                    Case TOperType.WriteOut
                        currentOperation = New WriteOff(dbApplication, dbReplication, m_config) With {.DocNumber = Acct}
                        If Not currentOperation.IsDocumentEditAllowed(Acct, String.Empty, False) Then
                            MIMessageBox.Show(currentOperation.InvalidData.Message, Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        currentOperation.LoadOperationFromDatabase(Acct)
                        currentForm = New WriteOffForm(currentOperation)
                    Case TOperType.Order
                        currentOperation = New Order(dbApplication, dbReplication, m_config) With {.DocNumber = Acct}
                        If Not currentOperation.IsDocumentEditAllowed(Acct, String.Empty, False) Then
                            MIMessageBox.Show(currentOperation.InvalidData.Message, Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        currentOperation.LoadOperationFromDatabase(Acct)
                        currentForm = New OrderForm(currentOperation)
                    Case TOperType.Offer
                        currentOperation = New Offer(dbApplication, dbReplication, m_config) With {.DocNumber = Acct}
                        If Not currentOperation.IsDocumentEditAllowed(Acct, String.Empty, False) Then
                            MIMessageBox.Show(currentOperation.InvalidData.Message, Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        currentOperation.LoadOperationFromDatabase(Acct)
                        currentForm = New OfferForm(currentOperation)
                    Case TOperType.ProformaInvoice
                        ' In Ukraine, Belarus and China no proforma object is created, so
                        ' currentForm stays Nothing and nothing opens.
                        If (m_config.Country <> TCountry.Ukraine) And (m_config.Country <> TCountry.Belarus) And (m_config.Country <> TCountry.China) Then
                            currentOperation = New ProformInvoice(dbApplication, dbReplication, m_config) With {.DocNumber = Acct}
                            If Not currentOperation.IsDocumentEditAllowed(Acct, String.Empty, False) Then
                                MIMessageBox.Show(currentOperation.InvalidData.Message,
                                                  Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                                Exit Sub
                            End If
                            currentOperation.LoadOperationFromDatabase(Acct)
                            currentForm = New ProformInvoiceForm(currentOperation)
                        End If
                    Case TOperType.Request
                        currentOperation = New Request(dbApplication, dbReplication, m_config) With {.DocNumber = Acct}
                        If Not currentOperation.IsDocumentEditAllowed(Acct, String.Empty, False) Then
                            MIMessageBox.Show(currentOperation.InvalidData.Message,
                                              Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        currentOperation.LoadOperationFromDatabase(Acct)
                        currentForm = New RequestForm(currentOperation)
                    Case TOperType.Revision
                        currentOperation = New Revision(dbApplication, dbReplication, m_config) With {.DocNumber = Acct}

                        If Not currentOperation.IsDocumentEditAllowed(Acct, String.Empty, False) Then
                            MIMessageBox.Show(currentOperation.InvalidData.Message,
                                              Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        currentOperation.LoadOperationFromDatabase(Acct)
                        currentForm = New RevisionForm(currentOperation)

                    Case Else
                        ' An operation type without an editor raises an exception, which the Catch
                        ' below reports as a load error.
                        Throw New NotImplementedException()
                End Select
                ' The form is shown as an MDI sibling of this manager and is not modal. The Shift
                ' flag is cleared so the next action does not inherit the invoice-check bypass.
                If currentForm IsNot Nothing Then
                    currentForm.MdiParent = Me.MdiParent
                    currentForm.Show()
                    m_ShiftPressed = False
                End If
            Catch ex As Exception
                ErrorReport.ShowError(ex, "DocumentManager.btnEdit_Click", Dictionary.GetResource("strOperLoadError"))
            Finally
                Busy(False)
            End Try
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Decides whether the invoice check may be skipped. A plain User never skips it; any other
    ''' level skips it only while m_ShiftPressed is set.
    ''' </summary>
    Public Function IgnoreInvoiceCheck() As Boolean
        ' Users are loaded lazily on first use, then the active user is located so m_users.User
        ' reflects it.
        If m_users.NomenclatureDataSet Is Nothing Then
            m_users.Load()
        End If
        m_users.Find(m_config.ActiveUserID)

        Return IIf(m_users.User.UserLevel = UserLevel.User, False, m_ShiftPressed)

    End Function

    ''' <summary>
    ''' True when at least one row in ecrreceipts has this operation type, this account number and
    ''' the fiscal receipt type. For example, a count of 1 returns True and a count of 0 returns
    ''' False.
    ''' </summary>
    Private Function OperationHasFiscalReceipt(Acct As Integer, Opertype As Integer) As Boolean
        Dim FCount As Integer = dbReplication.ExecuteScalar("SELECT COUNT(ID) FROM ecrreceipts WHERE OperType = " & Opertype & " AND Acct = " & Acct & " AND ReceiptType = " & CType(TFPReceiptType.frcFiscal, Integer))
        Return FCount > 0
    End Function

#Region "'Payment'"

    ''' <summary>
    ''' Opens the payments dialog for the first selected document and, on OK, commits the payment.
    ''' It may print a fiscal receipt before committing and a payment document after.
    ''' </summary>
    Private Sub btnPayment_Click(sender As Object, e As EventArgs) Handles btnPayment.Click

        If m_SelectedOperations.Count = 0 Then
            Return
        End If

        Dim Acct As Integer = m_SelectedOperations(0).Acct
        Dim OperType As TOperType = m_SelectedOperations(0).OperType

        If Not OperationExists(OperType, Acct) Then
            Exit Sub
        End If

        ' When another object's documents are forbidden and this document belongs to a different
        ' object, the user is warned and nothing opens.
        If CheckObjectRestriction(Acct, OperType, True) Then
            Exit Sub
        End If

        Dim doPrint As Boolean
        Dim doPrintReceipt As Boolean
        Dim payments As New Payments(dbApplication, dbReplication, m_config, Acct, OperType,
                                     m_SelectedOperations(0).PartnerID, m_SelectedOperations(0).ObjectID, m_config.ActiveUserID)
        Dim PaymentForm As New PaymentsEditForm(payments)
        ' PrintReceipt is nullable. Sales, shop sales and, in Bulgaria, services start with False;
        ' every other type starts with Nothing.
        Select Case OperType
            Case TOperType.Sale, TOperType.TradeShop
                PaymentForm.PrintReceipt = False
            Case TOperType.otService
                'SERVICE
                If m_config.Country = TCountry.Bulgaria Then
                    PaymentForm.PrintReceipt = False
                Else
                    PaymentForm.PrintReceipt = Nothing
                End If
            Case Else
                PaymentForm.PrintReceipt = Nothing
        End Select

        ' The dialog's results are copied out before Dispose. GetValueOrDefault turns Nothing into
        ' False, so no receipt is printed unless the dialog set True.
        Dim doShowDialog = PaymentForm.ShowDialog()
        doPrint = PaymentForm.PrintDocument
        doPrintReceipt = PaymentForm.PrintReceipt.GetValueOrDefault

        PaymentForm.Dispose()

        If doShowDialog = Windows.Forms.DialogResult.OK Then
            Busy(True)
            ' When a receipt is requested, the device must be reachable and the print must succeed
            ' before CommitChanges runs. Otherwise the payments object is disposed without
            ' committing.
            If doPrintReceipt Then
                If IsConnected() Then
                    If payments.PrintReceipt(-1, Nothing, Nothing) Then
                        payments.CommitChanges()
                    Else
                        MIMessageBox.Show(Dictionary.GetResource("strPrintError"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                        payments.Dispose()
                        Busy(False)
                        Exit Sub
                    End If
                Else
                    payments.Dispose()
                    Busy(False)
                    Exit Sub
                End If
            Else
                ' Without a receipt, the payment is committed straight away.
                payments.CommitChanges()
            End If
            ' The log line reads "host (ip) - payment label: operation name account". The label
            ' gains the edit caption when the sender button is named btnEdit, and the account is
            ' padded to ten digits, so Acct 42 becomes 0000000042.
            If m_config.MustLogAdvancedData Then
                m_config.LogAdvancedData(dbApplication,
                                         String.Format("{0} ({1}) - {2}: {3} {4}",
                                                       Dns.GetHostName,
                                                       CommonModule.GetComputerIP(),
                                                       Dictionary.GetResource("strPayment") & IIf(DirectCast(sender, MIButton).Name = "btnEdit", String.Format("({0})", Dictionary.GetResource("btnEdit.Text")), String.Empty),
                                                       GetOperationName(OperType),
                                                       Format(Acct, "0000000000")))
            End If
            ' The payment document prints only after the commit, so a printed document always
            ' follows saved data.
            If doPrint Then
                payments.PrintDocument("Payment")
            End If
            Busy(False)
        End If
        ' Runs on the normal path for every dialog result, including Cancel.
        payments.Dispose()
    End Sub

    ''' <summary>
    ''' Проверка дали трябва да се забрани операции с други обекти 
    ''' </summary>
    ''' <param name="currentAcct">Номер на документ</param>
    ''' <param name="showWarningMessage">Показва frmWarning при забранен обект</param>
    ''' <returns>Ако е true се забранява, ако е false не прави нищо.</returns>
    Private Function CheckObjectRestriction(currentAcct As Long, currentOpertype As TOperType, Optional showWarningMessage As Boolean = True) As Boolean
        ' Restriction applies only at the Forbidden level. Here the document's ObjectID is
        ' compared with the configured object, and a mismatch blocks the action and returns True.
        If ObjectRestriction() = ObjectRestrict.Forbidden Then
            Dim conObjID = m_config.GetObjectID(dbApplication, True)
            Dim docObjID As Integer = dbReplication.ExecuteScalar("SELECT TOP 1 ObjectID FROM operations WHERE Acct = ? AND OperType = ?", currentAcct, CInt(currentOpertype))
            If docObjID <> conObjID Then
                ' The name looked up for the message is that of the configured object, not the
                ' document's object.
                Dim objName As String = dbReplication.ExecuteScalar("SELECT Name FROM objects WHERE ID = " & conObjID)
                If showWarningMessage Then MIMessageBox.Show(Common.CommonModule.GetResStringWithParams(Dictionary.GetResource("strObjectRestrict"), objName), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns None when no object is configured (ID 0), Forbidden on SQL Server databases and Hide
    ''' on any other database type.
    ''' </summary>
    Private Function ObjectRestriction() As ObjectRestrict
        If m_config.GetObjectID(dbApplication, True) = 0 Then Return ObjectRestrict.None
        Dim restrictLevel = dbApplication.DatabaseType
        If restrictLevel = Data.Database.DatabaseTypes.SQLServer Then
            Return ObjectRestrict.Forbidden
        End If
        Return ObjectRestrict.Hide
    End Function

    ''' <summary>
    ''' Reports whether fiscal receipts can be printed, and shows a warning whenever the answer is
    ''' False.
    ''' </summary>
    Private Function IsConnected() As Boolean
        Dim ecr             As PrintToFiscalPrinterBase

        ' Picks the printer client that matches the configured receipt source. An unrecognised
        ' source leaves it Nothing.
        Select Case m_config.FPPrintSource
            Case Configuration.TPrintReceiptSource.PrintToFPServerOld
                ecr = New PrintToFPServerOld(dbReplication, m_config)
            Case Configuration.TPrintReceiptSource.PrintToFPManagerNew
                ecr = New PrintToFPManagerNew(dbReplication, m_config)
            Case Configuration.TPrintReceiptSource.PrintToDeviceManager
                ecr = New PrintToDeviceManager(dbReplication, m_config)
            Case Configuration.TPrintReceiptSource.PrintToSmartPrinter
                ecr = New PrintToSmartPrinter(dbReplication, m_config)
            Case Else
                ecr = Nothing
        End Select

        Dim result As Boolean
        ' Outside regulation 18 the result is always True. Under regulation 18 a known device must
        ' report itself connected, and an unknown source gives False.
        If ecr Is Nothing = False Then
            result = IIf(m_config.isRegulation18, ecr.IsConnected(), True)
        Else
            result = Not m_config.isRegulation18
        End If

        If Not result Then MIMessageBox.Show(Dictionary.GetResource("strNoECRConnection"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)

        Return result
    End Function

#End Region

#Region "'Delete'"

    ''' <summary>
    ''' Cancels the first selected document after the permission check, the fiscal receipt check and
    ''' a confirmation, then removes that row from the grid.
    ''' </summary>
    Private Sub btnAnnulment_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        If m_SelectedOperations.Count = 0 Then
            Exit Sub
        End If
        Dim Acct As Integer = m_SelectedOperations(0).Acct
        Dim OperType As TOperType = m_SelectedOperations(0).OperType
        Dim DefaultOperationsGroup As String = String.Empty
        If Not OperationExists(OperType, Acct) Then
            Exit Sub
        End If

        Busy(True)
        Dim aOperation As operations
        ' Only the listed types can be cancelled. Any other type clears the busy state and returns
        ' without a message.
        Select Case OperType
            Case TOperType.Delivery
                aOperation = New Delivery(dbApplication, dbReplication, m_config)
            Case TOperType.Sale
                aOperation = New Sale(dbApplication, dbReplication, m_config, TOperType.Sale)
            Case TOperType.Waste
                aOperation = New Waste(dbApplication, dbReplication, m_config)
            Case TOperType.WriteOut
                aOperation = New WriteOff(dbApplication, dbReplication, m_config)
            ' Debit and credit notes take the cancel menu path for the permission check and detect
            ' by-sum notes, as in editing.
            Case TOperType.DebitNote
                aOperation = New DebitNote(dbApplication, dbReplication, m_config, False)
                DefaultOperationsGroup = Dictionary.GetResource("mnuOperations.Text") & "/" & Dictionary.GetResource("mnuOperInvoice.Text") & "/" &
                    Dictionary.GetResource("mnuOperIssueTaxDocuments.Text") & "/" & Dictionary.GetResource("mnuOperInvoiceDebitCancel.Text")

                If aOperation.GetOperationSign(aOperation.OperType, Acct) = OperationSign.tosNone Then
                    CType(aOperation, DebitNote).BySum = True
                End If
            Case TOperType.CreditNote
                aOperation = New CreditNote(dbApplication, dbReplication, m_config, False)
                DefaultOperationsGroup = Dictionary.GetResource("mnuOperations.Text") & "/" & Dictionary.GetResource("mnuOperInvoice.Text") & "/" &
                        Dictionary.GetResource("mnuOperIssueTaxDocuments.Text") & "/" & Dictionary.GetResource("mnuOperInvoiceCreditCancel.Text")

                If aOperation.GetOperationSign(aOperation.OperType, Acct) = OperationSign.tosNone Then
                    CType(aOperation, CreditNote).BySum = True
                End If
            Case TOperType.Order
                aOperation = New Order(dbApplication, dbReplication, m_config)
            Case TOperType.Offer
                aOperation = New Offer(dbApplication, dbReplication, m_config)
            Case TOperType.Request
                aOperation = New Request(dbApplication, dbReplication, m_config)
            Case TOperType.ProformaInvoice
                aOperation = New ProformInvoice(dbApplication, dbReplication, m_config)
            Case TOperType.Revision
                aOperation = New Revision(dbApplication, dbReplication, m_config)
            Case Else
                aOperation = Nothing
                Busy(False)
                Exit Sub
        End Select
        ' The permission check may also be bypassed with Shift. Proforma invoices in Ukraine,
        ' Belarus and China skip the refusal, so they can be cancelled whatever the check returns.
        If Not aOperation.IsDocumentEditAllowed(Acct, DefaultOperationsGroup, IgnoreInvoiceCheck()) AndAlso
        Not (
            (m_config.Country = TCountry.Ukraine Or
             m_config.Country = TCountry.Belarus Or
             m_config.Country = TCountry.China) And
             OperType = TOperType.ProformaInvoice) Then

            MIMessageBox.Show(aOperation.InvalidData.Message, Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            Busy(False)
            Exit Sub
        End If

        ' Under regulation 18, a document with a fiscal receipt cannot be deleted; the message
        ' points the user to a reversal instead.
        If m_config.isRegulation18 AndAlso OperationHasFiscalReceipt(Acct, aOperation.OperType) Then
            MIMessageBox.Show("За настоящата операция има издаден ФБ и следва да спазвате нормативните изисквания!" & vbNewLine &
                              "Моля, направете Сторно!", Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Information)
            Busy(False)
            Exit Sub
        End If

        If MIMessageBox.Show(Dictionary.GetResource("strConfirmDocumentCancel"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then

            ' Only sales look up a source document id, reading it before deletion while the row
            ' still exists. It is used afterwards to offer cancelling related production.
            Dim srcDocId = Nothing
            If OperType = TOperType.Sale Then
                srcDocId = dbApplication.ExecuteScalar("SELECT srcdocid FROM operations WHERE srcdocid <> 0 AND acct = ? AND opertype = ?", Acct, CInt(TOperType.Sale))
            End If

            If Not aOperation.DeleteOperation(Acct) Then
                MIMessageBox.Show(aOperation.InvalidData.Message, Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            Else
                ' On success the deleted row is dropped from the bound list and the grid is
                ' rebound through Invoke. The rebind also resets the selection.
                Invoke(Sub()
                           Dim newDataSource = CType(bsOperations.DataSource, List(Of OperationResultInfo)).Where(Function(oi) Not m_SelectedOperations.Take(1).Contains(oi)).ToList()
                           UpdateOperationsDataSource(newDataSource)
                       End Sub)

                ' Only a sale whose source document id is non-zero leads to the follow-up question
                ' about related production and recipe operations, which are matched by the sale's
                ' account number in their note field.
                If srcDocId IsNot Nothing AndAlso CInt(srcDocId) <> 0 Then
                    If MIMessageBox.Show(Dictionary.GetResource("strConfirmAutoProduceCancel"), Dictionary.GetResource("strWarning"), MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then

                        Dim prod_raw = New List(Of Integer)()
                        Dim prod_fin = New List(Of Integer)()

                        Using reader As IDataReader = dbApplication.ExecuteReader("SELECT DISTINCT(acct) FROM operations WHERE opertype = ? AND [note] LIKE ?", CInt(TOperType.Production), Acct)
                            While reader.Read()
                                prod_raw.Add(CInt(reader!acct))
                            End While
                            reader.Close()
                        End Using

                        If prod_fin.Count > 0 Then
                            Dim strList As String = String.Empty
                            For Each item In prod_fin
                                strList += item.ToString() & ", "
                            Next
                            strList = strList.Substring(0, strList.Length - 2)

                            MIMessageBox.Show(Dictionary.GetResource("strCannotCancelAutoProduction", strList), Dictionary.GetResource("strProductionToolbar"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                        End If
                    Else
                        dbApplication.ExecuteNonQuery("UPDATE operations SET [note] = ' ' WHERE opertype IN (?, ?) AND [note] LIKE ?", CInt(TOperType.otRecipy), CInt(TOperType.Production), Acct)
                    End If
                End If
            End If
        End If

        ' Reached on every path after the busy state is set, except the early exits above that
        ' clear it themselves.
        Busy(False)

    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Change the sort direction of operations data source and update the UI
    ''' </summary>
    ''' <param name="newSource">The new data source</param>
    ''' <param name="columnIndex">Index of the sorted column in the data grid view</param>
    ''' <param name="sortOrder">Current sort direction</param>
    Private Sub ChangeOperationsSortDirection(newSource As List(Of OperationResultInfo), columnIndex As Integer, sortOrder As SortOrder)
        ' Rebinding comes first so the grid has its new rows before the header's sort glyph is set
        ' on the given column.
        UpdateOperationsDataSource(newSource)
        dgvOperations.Columns(columnIndex).HeaderCell.SortGlyphDirection = sortOrder
    End Sub

    ''' <summary>
    ''' Change the sort direction of items data source and update the UI
    ''' </summary>
    ''' <param name="newSource">The new data source</param>
    ''' <param name="columnIndex">Index of the sorted column in the data grid view</param>
    ''' <param name="sortOrder">Current sort direction</param>
    Private Sub ChangeItemsSortDirection(newSource As List(Of OperationItemInfo), columnIndex As Integer, sortOrder As SortOrder)
        ' Same as the operations variant but for the items grid. The item selection list is left
        ' untouched here.
        UpdateItemsDataSource(newSource)
        dgvItems.Columns(columnIndex).HeaderCell.SortGlyphDirection = sortOrder
    End Sub

    ''' <summary>
    ''' Update the data source of the data grid view with operations
    ''' </summary>
    Private Sub UpdateOperationsDataSource(newSource As List(Of OperationResultInfo))

        ' m_DataLoading is True only while the binding is replaced, and it is cleared before
        ' SelectFirstOperationRow runs.
        m_DataLoading = True

        ' clean the bindings first
        bsItems.DataSource = Nothing

        ' The items binding is already cleared at this point, so the items grid does not keep
        ' showing lines from the previously selected operation.
        bsOperations.DataSource = newSource
        dgvOperations.DataSource = bsOperations
        ' ResetBindings(False) refreshes values without signalling a schema change, so the
        ' existing grid columns are kept.
        bsOperations.ResetBindings(False)

        ' The selection list is replaced rather than filtered. Callers that need the old selection
        ' must read it before calling.
        m_SelectedOperations = New List(Of OperationResultInfo)()

        m_DataLoading = False

        ' After a rebind the first row becomes selected, which in turn drives what the items grid
        ' shows.
        SelectFirstOperationRow()

    End Sub

    ''' <summary>
    ''' Update the data source of the data grid view with items
    ''' </summary>
    Private Sub UpdateItemsDataSource(newSource As List(Of OperationItemInfo))

        ' Rebinds the items grid; ResetBindings(False) keeps its columns.
        bsItems.DataSource = newSource
        dgvItems.DataSource = bsItems
        bsItems.ResetBindings(False)
    End Sub

    ''' <summary>
    ''' Get the stored width for current column
    ''' </summary>
    ''' <param name="colName">The name of the column</param>
    ''' <param name="defaultWeight">The default width if none is stored</param>
    Private Function GetColumnWeight(colName As String, defaultWeight As Single) As Single

        ' Falls back to the default when no widths are stored or this column has none. For
        ' example, a column missing from the collection with a default of 80 returns 80, while a
        ' stored value is converted with CSng.
        If operationsColumnsWidthCollection Is Nothing Then
            Return defaultWeight
        Else
            Return If(operationsColumnsWidthCollection.ContainsKey(colName), CSng(operationsColumnsWidthCollection(colName)), defaultWeight)
        End If

    End Function

End Class
End Namespace
