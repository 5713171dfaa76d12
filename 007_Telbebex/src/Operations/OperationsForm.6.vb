' Restores an unfinished operation from a saved draft, prints or emails the documents of a
' completed operation, checks an operation before it is saved, and builds the goods and lots grid
' columns. ProcessDraft decides from the RestoringDraft setting whether to restore the draft file,
' and may ask the user first. A restore runs on a background worker, whose completion handler
' fills the partner, object, operator and goods grid in that order. In every branch except
' Dont_Request the flow ends in CreateOrNotNewDraftFile, which either starts a fresh draft file or
' drops the shared draft field when draft saving is off.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Setup

Namespace Operations

Partial Public Class OperationsForm
    Inherits Telbebex.Controls.MIForm

#Region "Cut for testing des"
    Private Sub ProcessDraft()

        ' Nothing happens without draft permission: no DraftCreator is built and the draft field
        ' keeps its previous value.
        If Not CheckPermissionToDraft() Then Exit Sub

        ' The draft field is shared with the completion handler, FillingFieldsOperation and
        ' CreateOrNotNewDraftFile, so it must be assigned before any of them run.
        draft = New DraftCreator(m_operation, isLotActive)

        If Not draft.DraftFileExists() Then
            Me.CreateOrNotNewDraftFile()
        Else
            'проверка в настройках
            Select Case m_operation.Config.RestoringDraft
                ' Dont_Request does nothing at all: the existing draft is neither restored nor
                ' deleted, and no new draft file is started.
                Case Configuration.CheckMatching.Dont_Request
                Case Configuration.CheckMatching.No
                    Me.CreateOrNotNewDraftFile()
                Case Configuration.CheckMatching.Yes
                    ' The restore finishes in the RunWorkerCompleted handler, which then calls
                    ' CreateOrNotNewDraftFile, so it is not called here.
                    Me.BackgroundWorkerRestoreDataFromDraftFile.RunWorkerAsync()

                Case Configuration.CheckMatching.Ask
                    Dim Message As String = m_operation.GetResourceString("strConfirmUnfinishedOperation")
                    Dim Caption As String = m_operation.GetResourceString("strWarning")
                    Dim buttons As MIMessageBox.MIMessageBoxButtons = MIMessageBox.MIMessageBoxButtons.YesNo
                    Dim messageIcon As MIMessageBox.MIMessageBoxIcon = MIMessageBox.MIMessageBoxIcon.Information
                    Dim CheckBoxText As String = Dictionary.GetResource("strDontAskMeAgain")

                    ' The final False argument and the checkbox text add a "don't ask again"
                    ' option; CheckBoxChecked is read after the dialog closes.
                    Dim lres As MIMessageBox.DialogResult = MIMessageBox.Show(Message, Caption, buttons, messageIcon, CheckBoxText, False)
                    If lres = MIMessageBox.DialogResult.Yes Then
                        Me.BackgroundWorkerRestoreDataFromDraftFile.RunWorkerAsync()
                        ' Ticking the checkbox turns Ask into Yes permanently, so later openings
                        ' restore without showing the dialog.
                        If MIMessageBox.CheckBoxChecked Then
                            m_operation.Config.RestoringDraft = Configuration.CheckMatching.Yes
                            m_operation.Config.SaveChanges(m_operation.DatabaseApplication)
                        End If
                    Else
                        ' When the user declines, every draft of this operation is deleted before
                        ' a new file is started, so the rejected draft is not offered again.
                        If draft IsNot Nothing Then
                            draft.DeleteAllDraftsByOperation()
                        End If
                        Me.CreateOrNotNewDraftFile()
                        ' Ticking the checkbox here stores No, so later openings skip the dialog
                        ' and start a new file straight away.
                        If MIMessageBox.CheckBoxChecked Then
                            m_operation.Config.RestoringDraft = Configuration.CheckMatching.No
                            m_operation.Config.SaveChanges(m_operation.DatabaseApplication)
                        End If

                    End If

            End Select
        End If
    End Sub

    Private Sub BackgroundWorkerForRestore_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerRestoreDataFromDraftFile.RunWorkerCompleted

        ' The restored DraftModel comes back in e.Result; a Nothing result leaves the form fields
        ' as they are.
        Dim XmlActiveFormCopy As DraftModel = CType(e.Result, DraftModel)

        If XmlActiveFormCopy IsNot Nothing Then
            Me.FillingFieldsOperation(XmlActiveFormCopy)
        End If

        ' A new draft file is started whether or not the restore produced data.
        Me.CreateOrNotNewDraftFile()

    End Sub

    Private Sub CreateOrNotNewDraftFile()
        ' Does nothing when there is no operation.
        If m_operation Is Nothing Then
            Exit Sub
        End If

        ' With draft saving off, the shared draft field is cleared, so later users of draft must
        ' test it for Nothing, as the Ask branch of ProcessDraft does. Otherwise draft must
        ' already be set, as ProcessDraft ensures.
        If (m_operation.Config.SavingDraft = Configuration.CheckMatching.No) Then
            draft = Nothing
        Else
            draft.CreateNewFile()
        End If
    End Sub

    ''' <summary>
    ''' Overridable so derived forms can restore extra fields; base versions should stay in this
    ''' order, because the partner step reads tbObject before FillObject changes it.
    ''' </summary>
    Protected Overridable Sub FillingFieldsOperation(ByVal XmlActiveFormCopy As DraftModel)

        Me.FillPartner(XmlActiveFormCopy)
        Me.FillObject(XmlActiveFormCopy)
        Me.FillOperator(XmlActiveFormCopy)

        ' List-change events are held back while the draft rows are added, so the grid is not
        ' redrawn for each row. ResetBindings(False) then refreshes it once, for values only, not
        ' schema.
        Me.BindingSourceOperations.RaiseListChangedEvents = False
        draft.FillOperationGrid(XmlActiveFormCopy)
        Me.BindingSourceOperations.RaiseListChangedEvents = True
        Me.BindingSourceOperations.ResetBindings(False)

        Me.RefreshSummaryLabels()


        ' Quantities are refreshed only when lots are inactive.
        If Not isLotActive Then
            Me.RefreshQuantity()
        End If

        Me.ClosingFlag = True

    End Sub

    Private Sub FillPartner(ByVal XmlActiveFormCopy As DraftModel)
        ' The draft's partner ID is stored even if the lookup below fails, and stays in the
        ' operation unchanged.
        m_operation.PartnerID = XmlActiveFormCopy.SerializationPartnerID

        If m_partners.Find(m_operation.PartnerID) = Nomenclatures.INomenclature.SearchResultsType.OneResult Then
            ' If the restored partner is not an allowed choice, the operation falls back to the
            ' partner found by Find(1). It returns early, so dues and object data are not
            ' processed for it.
            If Not ValidatePartnerChoice(1, m_partners.Partner.ID) Then
                m_partners.Find(1)
                tbPartner.Text = m_partners.Partner.Company
                m_operation.PartnerID = m_partners.Partner.ID
                Exit Sub
            End If

            Me.tbPartner.Text = Me.m_partners.Partner.Company

            ValidatePartnerDues()


            ' Or is not short-circuiting, so both conditions are evaluated. tbObject still holds
            ' its value from before the restore, because FillObject runs after this method.
            If Me.operatorLock = CommonModule.OperatorLockMode.OperatorLockReadOnly Or Not String.IsNullOrEmpty(Me.tbObject.Text) Then
                LoadLockedObjectData(m_operation.ObjectID)
                SetDisplayPriceOut()
                LoadGoods(False)
            Else
                ' With no object text and the object box disabled, the fields are validated
                ' silently (False) rather than loading object data.
                If Not Me.tbObject.Enabled Then
                    ValidateOperationFields(False)
                End If
            End If
        End If
    End Sub
#End Region

    Private Sub FillObject(ByVal XmlActiveFormCopy As DraftModel)
        ' As with the partner, the draft's object ID is kept in the operation even if SetObject
        ' rejects it.
        m_operation.ObjectID = XmlActiveFormCopy.SerializationObjectID
        SetObject(m_operation.ObjectID, tbObject)
    End Sub

    Protected Overridable Sub SetObject(ByVal value As Integer, ByVal textBox As TextBox)

        ' Only an exact single match is applied; zero or several matches leave the text box and
        ' goods untouched.
        If m_objects.Find(value) = Nomenclatures.INomenclature.SearchResultsType.OneResult Then
            ' ObjectChangeWarning is called only when ValidateObjectChoice passes, because AndAlso
            ' short-circuits.
            If ValidateObjectChoice(1, m_objects.Object.ID) AndAlso ObjectChangeWarning() Then
                textBox.Text = m_objects.Object.Name
                Me.SetDisplayPriceOut()
                Me.LoadGoods(False)
                Me.RefreshQuantity()
            Else
                ' On rejection only the nomenclature cursor moves to Find(1); the text box and
                ' m_operation.ObjectID keep their previous values.
                m_objects.Find(1)
            End If
        End If
    End Sub

    Private Sub FillOperator(ByVal XmlActiveFormCopy As DraftModel)
        m_operation.OperatorID = XmlActiveFormCopy.SerializationOperatorID

        ' If the operator is not found, the text box is left unchanged and OperatorID keeps the
        ' draft value.
        If m_users.Find(m_operation.OperatorID) = Nomenclatures.INomenclature.SearchResultsType.OneResult Then
            tbOperator.Text = m_users.User.Name
            m_operation.OperatorID = m_users.User.ID
        End If
    End Sub

    Protected Overridable Sub PrintOperation(ByVal mustPrintPayment As Boolean, ByVal printAction As CommonModule.PrintAction)

        ' The payment document is printed first and on its own, independent of printAction and the
        ' email menu.
        If mustPrintPayment Then
            Busy(True)
            Delegates.SetMDIStatus(m_operation.GetResourceString("strGenerateDoc"))
            m_operation.Payment.PrintDocument("Payment")
        End If
        ' The receipt is built when the user chose to print or to email; if neither was chosen,
        ' only the payment step above can run.
        If printAction <> CommonModule.PrintAction.DontPrint OrElse mnuSendDocByEMail.Checked Then
            Dim dataSource As DocumentsSource = New DocumentsSource(m_operation.DatabaseApplication, m_operation.Config)
            Dim data As DataSet = dataSource.GetReceiptData(m_operation.OperType, m_operation.DocNumber)
            Dim reportPrinter As PrintCenter = New PrintCenter(data, m_operation.DatabaseApplication, m_operation.Config)
            Dim print As CommonModule.PrintAndSendEmail = CommonModule.PrintAndSendEmail.None
            Dim SendByEMail As Boolean = mnuSendDocByEMail.Checked

            ' Purchase invoices and purchase delivery notes are never emailed, whatever the menu
            ' says.
            If m_operation.OperType = CommonModule.TOperType.InvoicePurchase _
                OrElse m_operation.OperType = CommonModule.TOperType.DeliveryNotePurchase Then _
                SendByEMail = False

            ' After reloading the partner list, Find restores the cursor to the current partner so
            ' its email address is fresh.
            m_partners.Load()
            m_partners.Find(m_partners.Partner.ID)
            If SendByEMail Then
                If Not CommonModule.IsValidEmail(m_partners.Partner.email) Then
                    ' OK opens the partner editor so an email address can be entered, then keeps
                    ' sending enabled without checking the address again; Cancel turns sending
                    ' off.
                    If MIMessageBox.Show(Dictionary.GetResource("strErrorParnerEmail"), Dictionary.GetResource("strSendEmail"), MIMessageBox.MIMessageBoxButtons.OKCancel, MIMessageBox.MIMessageBoxIcon.Warning) = MIMessageBox.DialogResult.OK Then
                        Dim partnersGroups As Nomenclatures.Groups = New Nomenclatures.Groups(m_operation.DatabaseApplication, m_operation.DatabaseReplication, "partnersgroups", "partners")
                        partnersGroups.Load()
                        Dim partnersForm As Nomenclatures.PartnersEditForm = New Nomenclatures.PartnersEditForm(m_partners, partnersGroups, True, True)
                        partnersForm.ShowDialog()
                        partnersForm.Dispose()
                        SendByEMail = True

                    Else
                        SendByEMail = False
                    End If
                End If

            End If

            ' The recipient is set from the partner whenever an address exists, even if nothing is
            ' sent.
            If Not m_partners.Partner.email Is Nothing Then
                CommonModule.EmailProperties.To = m_partners.Partner.email.Trim
                CommonModule.EmailTo = CommonModule.EmailProperties.To
            End If

            ' The mode is derived as follows. DontPrint with sending gives Send. Print or Ask
            ' gives PrintAndSend with sending and Print without it. Anything else keeps None. For
            ' example, Ask with the menu checked and a valid address gives PrintAndSend.
            If SendByEMail AndAlso printAction = CommonModule.PrintAction.DontPrint Then
                print = CommonModule.PrintAndSendEmail.Send
            End If


            If printAction = CommonModule.PrintAction.Print OrElse _
               printAction = CommonModule.PrintAction.Ask Then

                print = If(SendByEMail, _
                               CommonModule.PrintAndSendEmail.PrintAndSend, CommonModule.PrintAndSendEmail.Print)
            End If

            ' Sale, Delivery, Order, WriteOut, Request, Offer, Proform, both ConsigGiving types,
            ' Refund and Waste receive the derived mode and may email. The types with a guard
            ' print only when the mode includes printing, and always print without email; for
            ' example, Transfer under PrintAndSend only prints.
            Select Case m_operation.OperType

                Case CommonModule.TOperType.Delivery
                    reportPrinter.Print("Delivery", print)

                    'If print price change report
                    If m_operation.HasChangedPrices Then
                        If print = CommonModule.PrintAndSendEmail.Print OrElse _
                           print = CommonModule.PrintAndSendEmail.PrintAndSend Then

                            Dim printCenterForPriceChanged As PrintCenter = New PrintCenter(m_operation.ChangePricesDataSet, m_operation.DatabaseReplication, m_operation.Config)
                            printCenterForPriceChanged.Print("PurchasePriceChange", CommonModule.PrintAndSendEmail.Print)

                        End If
                    End If

                Case CommonModule.TOperType.Sale
                    reportPrinter.Print("Sale", print)

                Case CommonModule.TOperType.ConsignationAccounting

                    If print = CommonModule.PrintAndSendEmail.Print OrElse print = CommonModule.PrintAndSendEmail.PrintAndSend Then
                        reportPrinter.Print("ConsigAcct", CommonModule.PrintAndSendEmail.Print)
                    End If

                Case CommonModule.TOperType.ReceiveConsignationAccounting

                    If print = CommonModule.PrintAndSendEmail.Print OrElse print = CommonModule.PrintAndSendEmail.PrintAndSend Then
                        reportPrinter.Print("ConsigAcctBySupplier", CommonModule.PrintAndSendEmail.Print)
                    End If

                Case CommonModule.TOperType.Order
                    reportPrinter.Print("Order", print)

                Case CommonModule.TOperType.Production

                    If print = CommonModule.PrintAndSendEmail.Print OrElse print = CommonModule.PrintAndSendEmail.PrintAndSend Then
                        reportPrinter.Print("Production", CommonModule.PrintAndSendEmail.Print)
                    End If

                Case CommonModule.TOperType.ComplexProduction

                    If print = CommonModule.PrintAndSendEmail.Print OrElse print = CommonModule.PrintAndSendEmail.PrintAndSend Then
                        reportPrinter.Print("ComplexProduction", CommonModule.PrintAndSendEmail.Print)
                    End If


                Case CommonModule.TOperType.Transfer

                    If print = CommonModule.PrintAndSendEmail.Print OrElse print = CommonModule.PrintAndSendEmail.PrintAndSend Then
                        reportPrinter.Print("Transfer", CommonModule.PrintAndSendEmail.Print)
                    End If

                Case CommonModule.TOperType.WriteOut
                    reportPrinter.Print("WriteOff", print)

                Case CommonModule.TOperType.Request
                    reportPrinter.Print("Request", print)

                Case CommonModule.TOperType.Offer
                    reportPrinter.Print("Offer", print)

                Case CommonModule.TOperType.ProformaInvoice
                    reportPrinter.Print("Proform", print)

                Case CommonModule.TOperType.ConsignationGiving
                    reportPrinter.Print("ConsigGiving", print)

                Case CommonModule.TOperType.ReceiveConsignationGiving
                    reportPrinter.Print("ConsigGivingBySupplier", print)

                Case CommonModule.TOperType.ConsignationReturn

                    If print = CommonModule.PrintAndSendEmail.Print OrElse print = CommonModule.PrintAndSendEmail.PrintAndSend Then
                        reportPrinter.Print("ConsigReturn", CommonModule.PrintAndSendEmail.Print)
                    End If

                Case CommonModule.TOperType.ReceiveConsignationReturn

                    If print = CommonModule.PrintAndSendEmail.Print OrElse print = CommonModule.PrintAndSendEmail.PrintAndSend Then
                        reportPrinter.Print("ConsigReturnBySupplier", CommonModule.PrintAndSendEmail.Print)
                    End If

                Case CommonModule.TOperType.WarrantyCard
                    If print = CommonModule.PrintAndSendEmail.Print OrElse _
                       print = CommonModule.PrintAndSendEmail.PrintAndSend Then
                        reportPrinter.Print("WarrantyCard", CommonModule.PrintAndSendEmail.Print)
                    End If

                Case CommonModule.TOperType.Refund
                    reportPrinter.Print("Refund", print)

                Case CommonModule.TOperType.Waste
                    reportPrinter.Print("Waste", print)

                Case CommonModule.TOperType.Revision

                    If print = CommonModule.PrintAndSendEmail.Print OrElse print = CommonModule.PrintAndSendEmail.PrintAndSend Then
                        reportPrinter.Print("Revision", CommonModule.PrintAndSendEmail.Print)
                    End If

                Case CommonModule.TOperType.InputControl
                    If print = CommonModule.PrintAndSendEmail.Print OrElse print = CommonModule.PrintAndSendEmail.PrintAndSend Then
                        reportPrinter.Print("InputControl", CommonModule.PrintAndSendEmail.Print)
                    End If

                ' These operation types produce no document here; only the lot list below may
                ' still print for them.
                Case CommonModule.TOperType.Expense
                Case CommonModule.TOperType.Movement
                Case CommonModule.TOperType.Payment
                Case CommonModule.TOperType.LossFromForeignExchange
                Case CommonModule.TOperType.ServiceExpense
                Case CommonModule.TOperType.Supplier
                Case CommonModule.TOperType.DeliveryNote
                Case CommonModule.TOperType.TalonRB
                Case CommonModule.TOperType.DeliveryReturning
                Case CommonModule.TOperType.ServiceExpenseReturning
                Case CommonModule.TOperType.Collection
                Case CommonModule.TOperType.CollectionFromEmployee
            End Select
            ' The lot list is printed whenever lots are enabled, lot printing is on and the
            ' operation does not ignore lots, even when the mode is Send or None.
            If m_operation.Config.Lot AndAlso m_operation.Config.PrintLot Then
                If Not m_operation.Options.IgnoreLots Then reportPrinter.Print("LotList", CommonModule.PrintAndSendEmail.Print)
            End If
            ' The PrintCenter is disposed only on this path; nothing is created when the outer
            ' condition fails.
            reportPrinter.Dispose()
        End If
    End Sub

    Protected Overridable Sub SetPrintAction()
        ' A deleted operation never prints; otherwise the print choice comes from the
        ' configuration, which is passed a warning caption.
        If m_operation.IsOperationDeleted Then
            Me.printAction = CommonModule.PrintAction.DontPrint
        Else
            Me.printAction = m_operation.Config.GetPrintAction(True, _
                                               m_operation.GetResourceString("strWarning"), m_operation.DatabaseApplication, False)
        End If
    End Sub

    Protected Function PreValidateOperation() As Boolean
        ' When isRegulation18 is set, sales, consignment accounting, refunds, proformas and orders
        ' are refused unless FPPrint reports a connection.
        If m_operation.Config.isRegulation18 Then
            If m_operation.OperType = CommonModule.TOperType.Sale _
                OrElse m_operation.OperType = CommonModule.TOperType.ConsignationAccounting _
                    OrElse m_operation.OperType = CommonModule.TOperType.Refund _
                        OrElse m_operation.OperType = CommonModule.TOperType.ProformaInvoice _
                            OrElse m_operation.OperType = CommonModule.TOperType.Order Then
                If Not FPPrint.IsConnected Then
                    MIMessageBox.Show(Dictionary.GetResource("strNoECRConnection"), Dictionary.GetResource("strWarning"), _
                                     MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
                    Return False
                End If
            End If
        End If

        ' Field validation runs with True and returns early on failure, before the goods check.
        If Not ValidateOperationFields(True) Then
            Return False
        End If

        ' A grid whose only row has GoodID 0 has no goods, and fails without a message. CInt
        ' requires that GoodID holds a number.
        If m_operation.OperationTable.Rows.Count = 1 Then
            If CInt(m_operation.OperationTable.Rows(0).Item("GoodID")) = 0 Then
                Return False
            End If
        End If

        ' Returning False while a save is already running stops a second save from starting.
        If IsSavingStarted Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Overridable hook for derived forms; the base version always confirms.
    ''' </summary>
    Protected Overridable Function ConfirmAdditionalActions() As Boolean
        Return True
    End Function

    Private Sub SetOperationNote()
        ' A note is requested only for new or changed operations, and only once per form. While
        ' frmNote exists, DocNote is not asked for again until CleanNoteForm clears it.
        Select Case m_operation.OperState
            Case CommonModule.TOperationState.Varied, CommonModule.TOperationState.New
                If (frmNote Is Nothing) Then
                    frmNote = New NoteForm(m_operation.OperType, m_operation.DatabaseApplication, m_operation.Config.Country, Nothing, Nothing, Nothing)
                    m_operation.DocNote = frmNote.GetSetNote()
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Disposes the note form and clears the field, so the next SetOperationNote creates a fresh
    ''' one.
    ''' </summary>
    Protected Sub CleanNoteForm()
        If (frmNote IsNot Nothing) Then
            frmNote.Dispose()
            frmNote = Nothing
        End If
    End Sub

#Region "Columns"
    Private Sub CreateOperationColumns()
        dgView.Columns.AddRange(Me.GetOperationColumns())
        dgLots.Columns.AddRange(m_operation.GetLotsColumns())
        SetColumnsState()
        dgView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

        ' HACK: On some machines these columns are cropped if the options columns are zero (their width is lower than the default minimum).
        ' Their weight is updated only once - when form opens.
        Dim hasDefaultWeights As Boolean = True
        ' The weights are saved before the minimum widths change, and put back afterwards, so the
        ' widening does not leave the original fill proportions changed.
        Dim weights As New List(Of Single)
        For Each col As DataGridViewColumn In dgView.Columns
            weights.Add(col.FillWeight)
            ' A column counts as default only if its FillWeight is one of the listed values or
            ' equals its preferred header width; one custom weight skips the whole adjustment.
            If col.FillWeight <> 6 AndAlso col.FillWeight <> 10 AndAlso col.FillWeight <> 12 AndAlso col.FillWeight <> 14 _
                AndAlso col.FillWeight <> 18 AndAlso col.FillWeight <> 20 AndAlso col.FillWeight <> 30 AndAlso col.FillWeight <> 50 _
                AndAlso col.FillWeight <> col.GetPreferredWidth(DataGridViewAutoSizeColumnMode.ColumnHeader, True) Then
                hasDefaultWeights = False
            End If
        Next
        If hasDefaultWeights Then
            Dim wordWidth, maxWidth As Integer
            For Each col As DataGridViewColumn In dgView.Columns
                maxWidth = 0
                For Each word As String In col.HeaderText.Split(New Char() {" "c})
                    ' Each column's minimum width is its widest header word plus 13 pixels, so
                    ' headers can wrap between words but never inside one. For example, words
                    ' measuring 35 and 60 give 73.
                    wordWidth = CInt(GraphicsHelper.MeasureString(word, dgView.ColumnHeadersDefaultCellStyle.Font).Width) + 13
                    If wordWidth > maxWidth Then
                        maxWidth = wordWidth
                    End If
                Next
                col.MinimumWidth = maxWidth
            Next
            Dim k As Integer = 0
            For Each col As DataGridViewColumn In dgView.Columns
                col.FillWeight = weights(k)
                k += 1
            Next
        End If

        dgLots.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        ' Lot columns always get weights from GetColumnWeight, based on name and header width, and
        ' a minimum width of 5, regardless of the check above.
        For Each col As DataGridViewColumn In dgLots.Columns
            col.FillWeight = GetColumnWeight(col.Name, col.GetPreferredWidth( _
                DataGridViewAutoSizeColumnMode.ColumnHeader, True))
            col.MinimumWidth = 5
        Next

    End Sub

    Private Function GetOperationColumns() As DataGridViewColumn()
        Dim AllColumnsList As ArrayList = New ArrayList

        ' The column order is base, then additional, then specific. Any name matching a
        ' TAdditionalColumns member is removed from the base and specific lists, so it appears at
        ' most once, from the additional list.
        Dim BaseColumns As String() = DirectCast(m_operation.GetBaseColumns.ToArray(GetType(String)), String())
        Me.RemoveRepeatedColumns(BaseColumns)

        ' Only the selected additional columns come back here, so an additional-type name that was
        ' removed above and is not selected appears nowhere.
        Dim additionalColumnNames As String() = Me.GetAdditionalColumns(Me.additionalColumns)

        Dim SpecificColumns As String() = m_operation.GetSpecificColumns()
        Me.RemoveRepeatedColumns(SpecificColumns)

        AllColumnsList.AddRange(BaseColumns)
        AllColumnsList.AddRange(additionalColumnNames)
        AllColumnsList.AddRange(SpecificColumns)

        Return Me.InitDataGridViewColumns(DirectCast(AllColumnsList.ToArray(GetType(String)), String()))
    End Function

    ''' <summary>
    ''' Works through ByRef, replacing the caller's array with a filtered copy; an empty list gives
    ''' an empty array.
    ''' </summary>
    Private Sub RemoveRepeatedColumns(ByRef columnList As String())
        Dim AdditionalColumnsList As String() = [Enum].GetNames(GetType(Configuration.TAdditionalColumns))
        Dim AllColumnsList As ArrayList = New ArrayList(columnList)
        For Each AdditionalColumn As String In AdditionalColumnsList
            ' Movement, transfer and revision keep StoreQuantity among their own columns.
            If (m_operation.OperType = CommonModule.TOperType.Movement OrElse m_operation.OperType = CommonModule.TOperType.Transfer OrElse m_operation.OperType = CommonModule.TOperType.Revision) AndAlso AdditionalColumn.Equals("StoreQuantity") Then Continue For
            If (AllColumnsList.Contains(AdditionalColumn)) Then
                ' RemoveAt with IndexOf removes only the first occurrence of each name.
                AllColumnsList.RemoveAt(AllColumnsList.IndexOf(AdditionalColumn))
            End If
        Next

        Dim tempArray As String() = New String(AllColumnsList.Count - 1) {}
        AllColumnsList.CopyTo(tempArray)
        columnList = tempArray
    End Sub
#End Region
End Class

End Namespace
