' Turns documents chosen in the documents manager into new operations, and handles the manager's
' quick-search buttons, refunds, closing and resizing. QuickSearchButtonClick puts the found
' document into m_SelectedOperations and then calls the same click handler as the matching toolbar
' button. TransformDocument shows a transformation dialog and reads the source numbers, source
' type and target type from it. It stops if the lock date or the partner's OSS note forbids the
' change; otherwise it builds an operation of the target type, loads the source documents into it
' and opens its form as a child of the manager's MDI parent. Refunds take a detour through
' ShowRefundForm, which uses the two payment queries below, and on closing the column fill weights
' are stored in each grid's Tag before the layout is saved.
Imports System.ComponentModel
Imports Telbebex.Common.Common
Imports Telbebex.Common
Imports Telbebex.Common.Tools
Imports Telbebex.Common.Serialization
Imports Telbebex.Common.Settings
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Setup
Imports Telbebex.Reports
Imports Telbebex.Resources
Imports Telbebex.Controls.MIMessageBox
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices


Namespace Operations
Partial Public Class DocumentsManagerForm
    Inherits MIForm


#Region "Private members"

#End Region

    ''' <summary>
    ''' The quick search's Edit, Print and Transform (QuickSearchForm.ButtonClickEvent): this manager's own button of
    ''' that name on the document the search found.
    ''' </summary>
    Friend Sub QuickSearchButtonClick(ByVal buttonName As String, ByVal operTypeIndex As Integer, ByVal docNumber As Integer, ByRef curForm As MIForm)
        ' Overwrites the whole selection with one entry for the found document before the handler
        ' runs; operTypeIndex is cast to TOperType as it stands, with no range check.
        m_SelectedOperations = New List(Of OperationResultInfo) From {New OperationResultInfo With {.OperType = CType(operTypeIndex, TOperType), .Acct = docNumber}}
        ' Matches on the buttons' control Name and calls each handler with Me and EventArgs.Empty,
        ' as a click would; any other name does nothing.
        Select Case buttonName
            Case btnEdit.Name : btnEdit_Click(Me, EventArgs.Empty)
            Case btnPrint.Name : btnPrint_Click(Me, EventArgs.Empty)
            Case btnTransform.Name : btnTransform_Click(Me, EventArgs.Empty)
        End Select
    End Sub

    ''' <summary>
    ''' Takes a transformation dialog that the caller has already set up and shows it modally;
    ''' nothing else happens unless it returns OK. Every exception from the dialog, the checks or
    ''' the loading is caught below and shown as a message, so the caller never sees one.
    ''' </summary>
    Friend Sub TransformDocument(ByRef frmDocTransform As MIForm)
        Try
            ' The busy state covers the whole dialog and the opening of the new form; the Finally
            ' block clears it on every exit, early ones included.
            Busy(True)
            If frmDocTransform.ShowDialog() = DialogResult.OK Then

                Dim SourceDocumentNumbers As Integer()
                Dim SourceDocumentType As TOperType
                Dim selectedOperationType As TOperType
                Dim deleteSourceDocument As TModifySourceDoc
                Dim dbValue As Object
                Dim sqlStr As String
                Dim isAdvancedPurchase As Boolean

                ' Any form that is not a QuickTransformationForm is cast to
                ' DocumentTransformationForm; a form of another type raises InvalidCastException,
                ' which the general Catch at the end reports.
                If TypeOf (frmDocTransform) Is QuickTransformationForm Then 'Бързо оформяне на документи
                    SourceDocumentNumbers = CType(frmDocTransform, QuickTransformationForm).DocNumbers
                    SourceDocumentType = CType(frmDocTransform, QuickTransformationForm).SourceOperType
                    selectedOperationType = CType(frmDocTransform, QuickTransformationForm).SelectedOperType
                    ' The quick path does not ask the user what to do with the source and sets the
                    ' enum to its zero value.
                    deleteSourceDocument = 0

                    isAdvancedPurchase = CType(frmDocTransform, QuickTransformationForm).IsAdvancedPurchase
                Else 'Стандартно оформяне на документи 
                    SourceDocumentNumbers = CType(frmDocTransform, DocumentTransformationForm).DocNumbers
                    SourceDocumentType = CType(frmDocTransform, DocumentTransformationForm).SourceOperType
                    selectedOperationType = CType(frmDocTransform, DocumentTransformationForm).SelectedOperType
                    deleteSourceDocument =
                        CType(frmDocTransform, DocumentTransformationForm).DeleteSourceDocument
                    isAdvancedPurchase = CType(frmDocTransform, DocumentTransformationForm).IsAdvancedPurchase
                End If

                ' With lock mode on, every source document's date is compared to the lock date,
                ' and the first one older than it cancels the whole transformation. The number in
                ' the message is padded to ten digits, so document 42 shows as 0000000042. A
                ' number with no operations row returns Nothing and passes the check.
                If m_config.OperationsLockMode Then
                    For Each docNumber As Integer In SourceDocumentNumbers
                        sqlStr = "SELECT [Date] FROM operations WHERE OperType = ? AND Acct = ?"
                        dbValue = dbApplication.ExecuteScalar(sqlStr, CInt(SourceDocumentType), docNumber)
                        If Not dbValue Is Nothing AndAlso
                                CDate(dbValue) < m_config.GetOperationsLockDate() Then
                            'Избраният документ не може бъде оформен, защото е извън границите зададени в кантроллиста
                            MIMessageBox.Show(
                                    String.Format(Dictionary.GetResource("strDocumentOutOfRange"),
                                                  docNumber.ToString("0000000000")), Dictionary.GetResource("strWarning"),
                                    MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                            Exit Sub
                        End If
                    Next
                End If

                ' Only the partner of SourceDocumentNumbers(0) is read, so when several documents
                ' are selected the first one alone decides the OSS block.
                Dim clientsOSSInfo As Object =
                        dbApplication.
                            ExecuteScalar(
                                "SELECT TOP 1 Note2 FROM partners, operations WHERE partners.ID = operations.PartnerID AND operations.Opertype = ? AND operations.Acct = ?",
                                CInt(SourceDocumentType), SourceDocumentNumbers(0))

                ' A missing partner row or Note2 becomes empty text and does not block. A Note2
                ' starting with "OSS=" blocks the transformation for every selected document.
                If Regex.Match(CStr(IIf(clientsOSSInfo Is Nothing OrElse IsDBNull(clientsOSSInfo), String.Empty, clientsOSSInfo)),
                               "^OSS\=(.*)").Success _
                    Then
                    ' The message uses the resource string, and the dialog is still disposed by
                    ' the Finally block after this Exit Sub.
                    MIMessageBox.Show(Dictionary.GetResource("strCannotMakeNewOperationPartnerOSS"),
                                      Dictionary.GetResource("strWarning"),
                                      MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                    Exit Sub
                End If

                ' Every branch follows the same order: build the target operation from the two
                ' connections and the config, set TransformationSourceNumber and ModifySourceDoc,
                ' call LoadOperationFromDatabase with the source type and numbers, and show the
                ' form non-modally under this form's MDI parent. A target type not listed here
                ' opens nothing and shows no message.
                Select Case selectedOperationType
                    Case TOperType.Sale 'Продажба

                        ' Sale is the only constructor here that also takes the target type,
                        ' passed as TOperType.Sale.
                        Dim opNewSale As New Sale(dbApplication, dbReplication, m_config, TOperType.Sale) _
                            With {.TransformationSourceNumber = SourceDocumentNumbers, .ModifySourceDoc = deleteSourceDocument}
                        opNewSale.LoadOperationFromDatabase(SourceDocumentType, SourceDocumentNumbers)
                        Dim frmNewSale As New SaleForm(opNewSale)
                        frmNewSale.MdiParent = Me.MdiParent
                        frmNewSale.Show()
                    Case TOperType.Delivery 'Доставка
                        ' isAdvancedPurchase chooses both the operation class and the form class.
                        ' The casts when the form is created hold only while both If expressions
                        ' test the same flag.
                        Dim deliveryBase As operations = If(isAdvancedPurchase,
                                                            New AdvancedPurchase(dbApplication, dbReplication, m_config),
                                                            CType(New Delivery(dbApplication, dbReplication, m_config),
                                                                  operations))
                        ' The two properties are set after the If because deliveryBase is typed as
                        ' the shared base class operations. As in the other branches, they must be
                        ' set before LoadOperationFromDatabase is called.
                        deliveryBase.TransformationSourceNumber = SourceDocumentNumbers
                        deliveryBase.ModifySourceDoc = deleteSourceDocument

                        deliveryBase.LoadOperationFromDatabase(SourceDocumentType, SourceDocumentNumbers)
                        Dim frmNewDelivery As MIForm = If(isAdvancedPurchase,
                                                          New AdvancedPurchaseForm(CType(deliveryBase, AdvancedPurchase)),
                                                          CType(New DeliveryForm(CType(deliveryBase, Delivery)), MIForm))
                        ' As in every branch, the new form becomes a sibling of the manager under
                        ' the same MDI parent, not a child of the manager itself.
                        frmNewDelivery.MdiParent = Me.MdiParent
                        frmNewDelivery.Show()
                    Case TOperType.Transfer 'Трансфер
                        Dim opNewTransfer As New Transfer(dbApplication, dbReplication, m_config) _
                            With {.TransformationSourceNumber = SourceDocumentNumbers, .ModifySourceDoc = deleteSourceDocument}
                        opNewTransfer.LoadOperationFromDatabase(SourceDocumentType, SourceDocumentNumbers)
                        Dim frmNewTransfer As New TransferForm(opNewTransfer)
                        frmNewTransfer.MdiParent = Me.MdiParent
                        frmNewTransfer.Show()
                    Case TOperType.Waste 'Брак
                        Dim opNewWaste As New Waste(dbApplication, dbReplication, m_config) _
                            With {.TransformationSourceNumber = SourceDocumentNumbers, .ModifySourceDoc = deleteSourceDocument}
                        opNewWaste.LoadOperationFromDatabase(SourceDocumentType, SourceDocumentNumbers)
                        Dim frmNewWaste As New WasteForm(opNewWaste)
                        frmNewWaste.MdiParent = Me.MdiParent
                        frmNewWaste.Show()
                    Case TOperType.WriteOut 'Отписване
                        Dim opNewWriteOff As New WriteOff(dbApplication, dbReplication, m_config) _
                            With {.TransformationSourceNumber = SourceDocumentNumbers, .ModifySourceDoc = deleteSourceDocument}
                        opNewWriteOff.LoadOperationFromDatabase(SourceDocumentType, SourceDocumentNumbers)
                        Dim frmNewWriteOff As New WriteOffForm(opNewWriteOff)
                        frmNewWriteOff.MdiParent = Me.MdiParent
                        frmNewWriteOff.Show()
                    ' Debit and credit notes use the same form class. They differ here only in the
                    ' last constructor argument: True for the debit note and False for the credit
                    ' note.
                    Case TOperType.DebitNote 'Дебитно известие
                        Dim opNewDebitNote As New DebitNote(dbApplication, dbReplication, m_config, True) _
                            With {.TransformationSourceNumber = SourceDocumentNumbers, .ModifySourceDoc = deleteSourceDocument}
                        opNewDebitNote.LoadOperationFromDatabase(SourceDocumentType, SourceDocumentNumbers)
                        Dim frmNewDebitNote As New DebitCreditNoteForm(opNewDebitNote)
                        frmNewDebitNote.MdiParent = Me.MdiParent
                        frmNewDebitNote.Show()
                    Case TOperType.CreditNote 'Кредитно известие
                        ' The local names repeat those of the debit branch, which is allowed
                        ' because each Case block has its own scope.
                        Dim opNewDebitNote As New CreditNote(dbApplication, dbReplication, m_config, False) _
                            With {.TransformationSourceNumber = SourceDocumentNumbers, .ModifySourceDoc = deleteSourceDocument}
                        opNewDebitNote.LoadOperationFromDatabase(SourceDocumentType, SourceDocumentNumbers)
                        Dim frmNewDebitNote As New DebitCreditNoteForm(opNewDebitNote)
                        frmNewDebitNote.MdiParent = Me.MdiParent
                        frmNewDebitNote.Show()
                    Case TOperType.Order 'Поръчка
                        Dim opNewOrder As New Order(dbApplication, dbReplication, m_config) _
                            With {.TransformationSourceNumber = SourceDocumentNumbers, .ModifySourceDoc = deleteSourceDocument}
                        opNewOrder.LoadOperationFromDatabase(SourceDocumentType, SourceDocumentNumbers)
                        Dim frmNewOrder As New OrderForm(opNewOrder)
                        frmNewOrder.MdiParent = Me.MdiParent
                        frmNewOrder.Show()

                    ' Offer, proforma invoice and request follow the shared pattern without any
                    ' extra arguments.
                    Case TOperType.Offer 'Оферта
                        Dim opNewOffer As New Offer(dbApplication, dbReplication, m_config) _
                            With {.TransformationSourceNumber = SourceDocumentNumbers, .ModifySourceDoc = deleteSourceDocument}
                        opNewOffer.LoadOperationFromDatabase(SourceDocumentType, SourceDocumentNumbers)
                        Dim frmNewOffer As New OfferForm(opNewOffer)
                        frmNewOffer.MdiParent = Me.MdiParent
                        frmNewOffer.Show()
                    Case TOperType.ProformaInvoice 'Проформа фактура
                        Dim opNewProformInvoice As New ProformInvoice(dbApplication, dbReplication, m_config) _
                            With {.TransformationSourceNumber = SourceDocumentNumbers, .ModifySourceDoc = deleteSourceDocument}
                        opNewProformInvoice.LoadOperationFromDatabase(SourceDocumentType, SourceDocumentNumbers)
                        Dim frmNewProformInvoice As New ProformInvoiceForm(opNewProformInvoice)
                        frmNewProformInvoice.MdiParent = Me.MdiParent
                        frmNewProformInvoice.Show()
                    Case TOperType.Request
                        Dim opNewRequest As New Request(dbApplication, dbReplication, m_config) _
                            With {.TransformationSourceNumber = SourceDocumentNumbers, .ModifySourceDoc = deleteSourceDocument}
                        opNewRequest.LoadOperationFromDatabase(SourceDocumentType, SourceDocumentNumbers)
                        Dim frmNewRequest As New RequestForm(opNewRequest)
                        frmNewRequest.MdiParent = Me.MdiParent
                        frmNewRequest.Show()
                    ' Revision is the only branch that touches state outside its own block, the
                    ' statusBarTag field.
                    Case TOperType.Revision 'Ревизия
                        Dim opNewRevision As New Revision(dbApplication, dbReplication, m_config) _
                            With {.TransformationSourceNumber = SourceDocumentNumbers, .ModifySourceDoc = deleteSourceDocument}
                        opNewRevision.LoadOperationFromDatabase(SourceDocumentType, SourceDocumentNumbers)
                        Dim frmNewRevision As New RevisionForm(opNewRevision)
                        frmNewRevision.MdiParent = Me.MdiParent
                        ' With Lot on, statusBarTag is overwritten with today's date and keeps
                        ' that value afterwards. With Lot off, whatever value the field already
                        ' had is passed on.
                        If m_config.Lot Then
                            statusBarTag = Now.Date
                        End If
                        frmNewRevision.Show()
                        ' Called after Show, so the date is applied to a form that is already
                        ' open.
                        frmNewRevision.ProcessDateChanged(statusBarTag)
                    ' The form is held in a variable of the base type MIForm; otherwise this
                    ' branch works like the others.
                    Case TOperType.otGuaranteeService
                        Dim oForm As MIForm
                        Dim opNewGuaranteeService As New Warranty(dbApplication, dbReplication, m_config) _
                            With {.TransformationSourceNumber = SourceDocumentNumbers, .ModifySourceDoc = deleteSourceDocument}
                        opNewGuaranteeService.LoadOperationFromDatabase(SourceDocumentType, SourceDocumentNumbers)
                        oForm = New WarrantyForm(opNewGuaranteeService)
                        oForm.MdiParent = Me.MdiParent
                        oForm.Show()
                    ' Consign is built with False for giving and True for return. Giving opens the
                    ' general OperationsForm, while return opens ConsignForm.
                    Case TOperType.ConsignationGiving 'Консигнация

                        Dim opNewConsign As New Consign(dbApplication, dbReplication, m_config, False) _
                            With {.TransformationSourceNumber = SourceDocumentNumbers, .ModifySourceDoc = deleteSourceDocument}
                        opNewConsign.LoadOperationFromDatabase(SourceDocumentType, SourceDocumentNumbers)
                        Dim frmNewOperations As New OperationsForm(opNewConsign)
                        frmNewOperations.MdiParent = Me.MdiParent
                        frmNewOperations.Show()
                    Case TOperType.ConsignationReturn 'Връщане от консигнация
                        Dim opReturnConsig As New Consign(dbApplication, dbReplication, m_config, True) _
                            With {.TransformationSourceNumber = SourceDocumentNumbers, .ModifySourceDoc = deleteSourceDocument}
                        opReturnConsig.LoadOperationFromDatabase(SourceDocumentType, SourceDocumentNumbers)
                        Dim frmReturnConsig As New ConsignForm(opReturnConsig)
                        frmReturnConsig.MdiParent = Me.MdiParent
                        frmReturnConsig.Show()
                    ' The loaded refund is handed to ShowRefundForm. In Bulgaria that method
                    ' builds its own Refund, and the one loaded here is not used.
                    Case TOperType.Refund 'Възстановяване
                        Dim opNewRefund As New Refund(dbApplication, dbReplication, m_config) _
                            With {.TransformationSourceNumber = SourceDocumentNumbers, .ModifySourceDoc = deleteSourceDocument}
                        opNewRefund.LoadOperationFromDatabase(SourceDocumentType, SourceDocumentNumbers)
                        ShowRefundForm(opNewRefund)
                End Select
            End If
        Catch ex As DatabaseConnectionException
            ' The database exceptions are logged with WriteError and each one shows its own
            ' localized message. They must stay above Catch ex As Exception, because VB takes the
            ' first Catch clause whose type matches.
            WriteError(ex, "DocumentsManagerForm.TransformDocument")
            MIMessageBox.Show(Dictionary.GetResource("strNoConnection"),
                              Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
        Catch ex As DatabaseNoSpaceException
            WriteError(ex, "DocumentsManagerForm.TransformDocument")
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseSpaceIsFull"),
                              Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
        Catch ex As DatabaseCorruptedException
            WriteError(ex, "DocumentsManagerForm.TransformDocument")
            MIMessageBox.Show(Dictionary.GetResource("strDatabaseIsCorrupted"),
                              Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
        Catch ex As ReplicationIdentityRangeException
            WriteError(ex, "DocumentsManagerForm.TransformDocument")
            MIMessageBox.Show(Dictionary.GetResource("strReplicationIdentityRangeException"),
                              Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
        Catch ex As DatabaseTriggerMessageException
            WriteError(ex, "DocumentsManagerForm.TransformDocument")
            ' A trigger exception shows the text it carries instead of a resource string.
            MIMessageBox.Show(ex.Message,
                              Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
        Catch ex As Exception
            ' Everything else goes to ErrorReport with the transformation error text, including
            ' cast failures and errors from LoadOperationFromDatabase.
            ErrorReport.ShowError(ex, "DocumentsManagerForm.TransformDocument", Dictionary.GetResource("strDocTransformError"))
        Finally
            ' Also runs after the Exit Sub of the lock-date and OSS checks, so the busy state
            ' never stays on.
            Busy(False)
            ' Disposes the dialog on every exit, after its properties have been read.
            frmDocTransform.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' In Bulgaria, the refund source is chosen again in ChooseDocumentForm. The chosen document
    ''' must pass the bank-payment and debt checks, and a new Refund is loaded from it. Elsewhere,
    ''' the refund passed in is shown with its first source number. Both checks use the operation
    ''' type literal 2 together with the chosen number.
    ''' </summary>
    Private Sub ShowRefundForm(ByVal opRefund As Refund)
        If m_config.Country = Common.TCountry.Bulgaria Then
            Dim chooseDocForm As New ChooseDocumentForm(dbApplication, dbReplication, m_config) With
                    {.ChosenDocumentType = DocumentType.IssueRefund}
            If chooseDocForm.ShowDialog() = DialogResult.OK Then
                ' AndAlso means the Yes/No question is asked only when a bank payment exists, and
                ' any answer other than Yes cancels.
                If OperationWasPaidByBank(Convert.ToInt32(chooseDocForm.SelectedDocNumber), 2) AndAlso
                   MIMessageBox.Show(
                       "Внимание! Операцията е придружена с плащане чрез банкова сметка. Желаете ли продължение?",
                       Dictionary.GetResource("strWarning"), MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Warning) _
                   <> MIMessageBox.DialogResult.Yes Then
                    ' Early exits dispose the chooser themselves, because the Dispose call after
                    ' the If is not reached on these paths.
                    chooseDocForm.Dispose()
                    Exit Sub
                End If
                ' A document whose payments add up to a negative signed sum is rejected with an
                ' error before any refund is built.
                If Not OperationHasNoDebts(Convert.ToInt32(chooseDocForm.SelectedDocNumber), 2) Then
                    MIMessageBox.Show("Внимание! По тази операция не е направено плащане, моля първо я разплатете!",
                                      Dictionary.GetResource("strWarning"),
                                      MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
                    chooseDocForm.Dispose()
                    Exit Sub
                End If
                Try
                    ' Replaces only the local copy of the reference, because the parameter is
                    ' ByVal; the Refund object the caller holds is not changed.
                    opRefund = New Refund(dbApplication, dbReplication, m_config)
                    ' Loaded from the chooser's type and number. A SelectedDocNumber that
                    ' Convert.ToInt32 cannot convert throws here and is reported by the Catch
                    ' below, not by TransformDocument.
                    opRefund.LoadOperationFromDatabase(chooseDocForm.SelectedOperType,
                                                       Convert.ToInt32(chooseDocForm.SelectedDocNumber))
                    Dim frmRefund As New RefundForm(opRefund, Convert.ToInt32(chooseDocForm.SelectedDocNumber))
                    frmRefund.MdiParent = Me.MdiParent
                    frmRefund.Show()
                Catch ex As Exception
                    ErrorReport.ShowError(ex, "DocumentsManagerForm.ShowRefundForm",
                              Dictionary.GetResource("strOperLoadError"))
                End Try
            End If
            ' Runs after the refund form opens, after a failed load and when the chooser is
            ' cancelled.
            chooseDocForm.Dispose()
        Else
            ' The second argument is the first source number, or 0 when DocSourceNumber is empty;
            ' for sources {15, 16} it is 15.
            Dim frmRefund As New RefundForm(opRefund,
                                            CType(If(opRefund.DocSourceNumber.Length > 0, opRefund.DocSourceNumber(0),
                                                      0), Integer))
            frmRefund.MdiParent = Me.MdiParent
            frmRefund.Show()
        End If
    End Sub

    ''' <summary>
    ''' Counts the operation's payments whose type has a PaymentMethod equal to the Bank enum value
    ''' plus one; any count above zero gives True. That value is put into the SQL text, while the
    ''' type and number go in as parameters in the order the query expects. Payments whose Type has
    ''' no paymenttypes row get a null PaymentMethod and are not counted.
    ''' </summary>
    Private Function OperationWasPaidByBank(acct As Integer, opertype As Integer) As Boolean
        Return CInt(dbReplication.ExecuteScalar("SELECT COUNT(p.ID) FROM payments p LEFT JOIN paymenttypes pt ON pt.ID = p.Type WHERE OperType = ? AND Acct = ? AND pt.PaymentMethod = " & (CInt(Common.CommonModule.TPaymentType.Bank) + 1), opertype, acct)) > 0
    End Function

    Private Function OperationHasNoDebts(acct As Integer, opertype As Integer) As Boolean
        ' For a signed sum s of Qtty times Mode, s - ABS(s) is 0 when s >= 0 and 2s when s < 0, so
        ' HAVING returns a row only for a negative sum. For example, 100 and -150 give s = -50,
        ' the query returns -100 and the result is False. For a sum of 30 no row comes back, and
        ' the result is True as long as that empty result converts to 0, which CInt does with
        ' Nothing.
        Return CInt(dbReplication.ExecuteScalar("SELECT SUM(Qtty * p.Mode) - ABS(SUM(Qtty * p.Mode)) FROM payments p WHERE OperType = ? AND Acct = ? GROUP BY p.Acct HAVING SUM(Qtty * p.Mode) - ABS(SUM(Qtty * p.Mode)) <> 0", opertype, acct)) = 0
    End Function

    Private Sub DocumentsManagerForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Resets the flag on the class, not on the instance, once the window has closed.
        DocumentsManagerForm.IsWindowOpen = False
    End Sub

    ''' <summary>
    ''' For each grid, saves the fill weight of each column under its DataPropertyName in a
    ''' Hashtable kept in the grid's Tag, then writes the form and both grids to docManager.dat.
    ''' </summary>
    Private Sub DocumentsManagerForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) _
        Handles Me.FormClosing
        Dim operationsColumnsInfo As New Hashtable
        For Each Column As DataGridViewColumn In dgvOperations.Columns
            ' A DataPropertyName used by several columns, an empty one included, is stored only
            ' once, for the first column that has it.
            If Column.DataPropertyName IsNot Nothing AndAlso
                    Not operationsColumnsInfo.ContainsKey(Column.DataPropertyName) Then
                ' A negative weight is changed to 0.1 on the column itself as well as in the
                ' table; zero and positive weights stay as they are.
                Column.FillWeight = If(Column.FillWeight < 0, 0.1F, Column.FillWeight)
                operationsColumnsInfo.Add(Column.DataPropertyName, Column.FillWeight)
            End If
        Next
        ' The table is placed on the Tag before the Save call below, which is given this grid.
        dgvOperations.Tag = operationsColumnsInfo
        Dim itemsColumnsInfo As New Hashtable

        For Each Column As DataGridViewColumn In dgvItems.Columns
            If Column.DataPropertyName IsNot Nothing AndAlso
                    Not itemsColumnsInfo.ContainsKey(Column.DataPropertyName) Then
                ' Same rule as for the operations grid: a negative weight becomes 0.1 on the
                ' column and in the table.
                Column.FillWeight = If(Column.FillWeight < 0, 0.1F, Column.FillWeight)
                itemsColumnsInfo.Add(Column.DataPropertyName, Column.FillWeight)
            End If
        Next
        dgvItems.Tag = itemsColumnsInfo
        ' Runs while the form is closing, so the column widths are still the ones the user left.
        Serialization.Save("docManager.dat", Me, dgvOperations, dgvItems)
    End Sub

    Private Sub DocumentsManagerForm_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles Me.SizeChanged
        ' SizeChanged can fire while the form is still being built and its size is being set;
        ' until m_Loaded is true these events are ignored.
        If Not m_Loaded Then
            Exit Sub
        End If
        OnFormResize()
    End Sub


    ''' <summary>
    ''' The query returns 1 when a row matches, so the function returns True exactly when that type
    ''' and number exist; it relies on an empty result coming back as Nothing.
    ''' </summary>
    Private Function OperationExists(ByVal opertype As TOperType, ByVal acct As Integer) As Boolean
        Return dbReplication.ExecuteScalar("SELECT 1 FROM operations WHERE Opertype = ? AND Acct = ? ", CInt(opertype), acct) _
               IsNot Nothing
    End Function

    ''' <summary>
    ''' Disables the whole filter panel and shows the wait cursor; nothing in this method restores
    ''' either one.
    ''' </summary>
    Private Sub LockFilterPanel()
        filterPanel.Enabled = False
        Me.Cursor = Cursors.WaitCursor
    End Sub

    ''' <summary>
    ''' Holds the values of one filter request. As a Structure, it is copied on assignment and when
    ''' passed ByVal, so changing a copy does not change the original.
    ''' </summary>
    Private Structure RequestFilter
        Private _OperType As TOperType
        Private _MinAcct As Integer
        ''' <summary>
        ''' MaxAcct, MaxQtty and both total amounts are Nullable, so they can stay unset as Nothing.
        ''' MinAcct and MinQtty are plain values that default to 0.
        ''' </summary>
        Private _MaxAcct As Integer?
        Private _StartDate As DateTime
        Private _EndDate As DateTime
        Private _GoodID As Integer
        Private _GoodName As String
        Private _PartnerID As Integer
        Private _PartnerName As String
        Private _ObjectID As Integer
        Private _ObjectName As String
        Private _OperatorID As Integer
        Private _UserName As String
        ''' <summary>
        ''' MinQtty is a plain Double, unlike the nullable MaxQtty, so a filter always has a lower
        ''' quantity, 0 unless it is set.
        ''' </summary>
        Private _MinQtty As Double
        Private _MaxQtty As Double?
        ''' <summary>
        ''' Both amount limits are Nullable, so either end of the amount range can be left unset.
        ''' </summary>
        Private _MinTotalAmount As Double?
        Private _MaxTotalAmount As Double?

        Friend Property OperType() As TOperType
            Get
                Return _OperType
            End Get
            Set(ByVal value As TOperType)
                _OperType = value
            End Set
        End Property

        Friend Property MinAcct() As Integer
            Get
                Return _MinAcct
            End Get
            Set(ByVal value As Integer)
                _MinAcct = value
            End Set
        End Property

        Friend Property MaxAcct() As Integer?
            Get
                Return _MaxAcct
            End Get
            Set(ByVal value As Integer?)
                _MaxAcct = value
            End Set
        End Property

        Friend Property StartDate() As DateTime
            Get
                Return _StartDate
            End Get
            Set(ByVal value As DateTime)
                _StartDate = value
            End Set
        End Property

        Friend Property EndDate() As DateTime
            Get
                Return _EndDate
            End Get
            Set(ByVal value As DateTime)
                _EndDate = value
            End Set
        End Property

        Friend Property GoodID() As Integer
            Get
                Return _GoodID
            End Get
            Set(ByVal value As Integer)
                _GoodID = value
            End Set
        End Property

        Friend Property GoodName() As String
            Get
                Return _GoodName
            End Get
            Set(ByVal value As String)
                _GoodName = value
            End Set
        End Property

        Friend Property PartnerID() As Integer
            Get
                Return _PartnerID
            End Get
            Set(ByVal value As Integer)
                _PartnerID = value
            End Set
        End Property

        Friend Property PartnerName() As String
            Get
                Return _PartnerName
            End Get
            Set(ByVal value As String)
                _PartnerName = value
            End Set
        End Property

        Friend Property ObjectID() As Integer
            Get
                Return _ObjectID
            End Get
            Set(ByVal value As Integer)
                _ObjectID = value
            End Set
        End Property

        Friend Property ObjectName() As String
            Get
                Return _ObjectName
            End Get
            Set(ByVal value As String)
                _ObjectName = value
            End Set
        End Property

        Friend Property OperatorID() As Integer
            Get
                Return _OperatorID
            End Get
            Set(ByVal value As Integer)
                _OperatorID = value
            End Set
        End Property

        Friend Property UserName() As String
            Get
                Return _UserName
            End Get
            Set(ByVal value As String)
                _UserName = value
            End Set
        End Property

        Friend Property MinQtty() As Double
            Get
                Return _MinQtty
            End Get
            Set(ByVal value As Double)
                _MinQtty = value
            End Set
        End Property

        Friend Property MaxQtty() As Double?
            Get
                Return _MaxQtty
            End Get
            Set(ByVal value As Double?)
                _MaxQtty = value
            End Set
        End Property

        Friend Property MinTotalAmount() As Double?
            Get
                Return _MinTotalAmount
            End Get
            Set(ByVal value As Double?)
                _MinTotalAmount = value
            End Set
        End Property

        Friend Property MaxTotalAmount() As Double?
            Get
                Return _MaxTotalAmount
            End Get
            Set(ByVal value As Double?)
                _MaxTotalAmount = value
            End Set
        End Property
    End Structure

    Partial Friend Structure OperationResultInfo
        ''' <summary>
        ''' Acct holds the document number, for example the docNumber that QuickSearchButtonClick
        ''' stores.
        ''' </summary>
        Private _Acct As Integer
        ''' <summary>
        ''' Nothing until it is set, because String fields in a Structure start as Nothing.
        ''' </summary>
        Private _InvoiceNumber As String

        Public Property Acct() As Integer
            Get
                Return _Acct
            End Get
            Set(ByVal value As Integer)
                _Acct = value
            End Set
        End Property

        Public Property InvoiceNumber() As String
            Get
                Return _InvoiceNumber
            End Get
            Set(ByVal value As String)
                _InvoiceNumber = value
            End Set
        End Property
    End Structure

End Class
End Namespace
