' Sets up a document-selection dialog according to the chosen document type, and saves its control
' state when it closes. On load it works out the caption, whether the delete button and multi-row
' selection are available, and the default sort string and key column. It gives each sort radio
' button a column tag, reads persisted state from a file named after the document type, and builds
' the grid columns. It then restores the control state and, when descending order is checked,
' reapplies the saved sort column. The order matters: the state file name is set before loading,
' and the radio tags and MultiSelect are set before LoadControlsState and the sort replay.
Imports Telbebex.Common
Imports Telbebex.Common.Language
Imports Telbebex.Setup
Imports Telbebex.Controls
Imports Telbebex.Resources

Namespace Operations
Partial Public Class ChooseDocumentForm
    Inherits MIForm

#Region "Variables"

    'Datasets
    'Using for setting sort mode and sort criteries

#End Region

#Region "Controls"

#End Region

#Region "Documents"

    ''' <summary>
    ''' Runs every setup step inside one Try, so a failure at any step skips all the steps after it
    ''' and leaves the form partly configured.
    ''' </summary>
    Private Sub ChooseDocumentForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Localization runs first, so the input-control tooltips set just below are assigned
            ' after the general language pass.
            LocalizeControlsByLanguage()

            ' In input-control delivery mode the four sort radio buttons sort by different fields
            ' (see the tags assigned further down), so their tooltips are replaced to match.
            ' rdbByOperator gets the company tooltip because it sorts by Partner in this mode.
            If m_ChosenDocumentType = DocumentType.DeliveryForInputControl Then
                btnDeleteDoc.Visible = False
                TelbebexToolTip.SetToolTip(rdbByCompany, Dictionary.GetResource("sortByDocumentDate"))
                TelbebexToolTip.SetToolTip(rdbByObject, Dictionary.GetResource("sortByInvoiceNumber"))
                TelbebexToolTip.SetToolTip(rdbByDate, Dictionary.GetResource("sortByInvoiceDate"))
                TelbebexToolTip.SetToolTip(rdbByOperator, Dictionary.GetResource("ChooseDocumentForm.rdbByCompany.ToolTip"))
            End If

            ' True only for EditDelivery or PrintAgainDelivery under a Romania configuration;
            ' RecalculatePriceIn and DeliveryForInputControl share the delivery caption below but
            ' never get the Romania design.
            isDeliveryForRomania = ((m_ChosenDocumentType = DocumentType.EditDelivery) OrElse (m_ChosenDocumentType = DocumentType.PrintAgainDelivery)) _
                               AndAlso (m_Config.Country = CommonModule.TCountry.Romania)
            If isDeliveryForRomania Then SetDesignForRomania()

            dgView.Type = MIDataGridView.DataGridViewType.Selection

            dgView.ShowCellToolTips = False

            ' When the assistant setting is off, the tooltip component is inactive, so none of the
            ' tooltips assigned above are shown.
            TelbebexToolTip.Active = m_Config.Assistant
            ' A new DataSet is created on every load, so no grid data carries over from a previous
            ' opening of the form.
            m_Dataset = New DataSet()

            ' The enum member name keeps saved state separate per document type; for example
            ' EditSale gives "SelectDocument_EditSale_XML.dat".
            m_SerializationStateFileName = "SelectDocument_" & m_ChosenDocumentType.ToString & "_XML.dat"

            ' Must follow the file-name assignment above; moving it earlier would load state under
            ' the previous or an empty name.
            _statePersistency.Load(m_SerializationStateFileName)

            InitDataGridViewColumns()

            ' Chooses the default sort and key column, which are independent of the caption
            ' choices further down. m_Order is appended only to the first column: if it held "
            ' DESC", the default case would give "Company DESC, Document, ObjectName, DocDate". In
            ' every branch keyColumn equals that first sort column.
            Select Case m_ChosenDocumentType
                Case DocumentType.EditRevision, DocumentType.EditTransfer, _
                     DocumentType.EditSimpleProduction, DocumentType.EditComplexProduction, _
                     DocumentType.PrintSimpleProduction, DocumentType.PrintComplexProduction, _
                     DocumentType.PrintAgainTransfer
                    ' Revision, transfer and production documents hide the sort controls and are
                    ' always ordered by ObjectName first.
                    HideSorting()
                    defaultSortString = "ObjectName" & m_Order & ", Document, DocDate, Company"
                    keyColumn = "ObjectName"
                ' Input-control deliveries use their own column set (Partner, DocumentDate,
                ' InvoiceNumber, InvoiceDate), which matches the radio tags assigned for this mode
                ' below.
                Case DocumentType.DeliveryForInputControl
                    defaultSortString = "Partner" & m_Order & ", Document, DocumentDate, InvoiceNumber, InvoiceDate"
                    keyColumn = "Partner"
                Case Else
                    defaultSortString = "Company" & m_Order & ", Document, ObjectName, DocDate"
                    keyColumn = "Company"
            End Select

            ' Only the two union-consignation types make chbOption visible; nothing here hides it
            ' again, so every other type keeps its designer visibility.
            If (m_ChosenDocumentType = DocumentType.UnionConsignations) _
            OrElse (m_ChosenDocumentType = DocumentType.UnionConsignationsBySupplier) Then
                chbOption.Visible = True
            End If

            ' Sets the caption as a type-specific resource prefix followed by strChooseCaption,
            ' and decides on the delete button and multi-row selection. Print-again, print,
            ' cancel, union and receive types hide delete, and their edit counterparts keep it.
            ' isMultipleRow is only ever set to True here; a type not listed keeps its earlier
            ' value, and its designer caption.
            Select Case m_ChosenDocumentType

                Case DocumentType.Invoice
                    isMultipleRow = True
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strInvoiceTooltip") & Dictionary.GetResource("strChooseCaption")

                Case DocumentType.DeliveryInvoice
                    isMultipleRow = True
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strHelpReceiveInvoice") & Dictionary.GetResource("strChooseCaption")

                ' DeliveryForInputControl already had delete hidden at the top of the method;
                ' among these four, only EditDelivery leaves the delete button visible.
                Case DocumentType.EditDelivery, DocumentType.PrintAgainDelivery, _
                DocumentType.RecalculatePriceIn, _
                DocumentType.DeliveryForInputControl

                    Me.Text = Dictionary.GetResource("strDeliveriesTooltip") & Dictionary.GetResource("strChooseCaption")

                    If ((m_ChosenDocumentType = DocumentType.PrintAgainDelivery) OrElse (m_ChosenDocumentType = DocumentType.RecalculatePriceIn)) Then
                        btnDeleteDoc.Visible = False
                    End If

                Case DocumentType.EditSale, DocumentType.PrintAgainSale
                    Me.Text = Dictionary.GetResource("strSalesToolbar") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainSale) Then
                        btnDeleteDoc.Visible = False
                    End If

                ' EditTransfer keeps the delete button; PrintAgainTransfer has the same caption
                ' but hides it.
                Case DocumentType.EditTransfer

                    Me.Text = Dictionary.GetResource("strTransferOp") & Dictionary.GetResource("strChooseCaption")

                Case DocumentType.PrintAgainTransfer
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strTransferOp") & Dictionary.GetResource("strChooseCaption")

                Case DocumentType.EditOffer, DocumentType.PrintAgainOffer
                    Me.Text = Dictionary.GetResource("strOfferTooltip") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainOffer) Then
                        btnDeleteDoc.Visible = False
                    End If

                Case DocumentType.EditRequest, DocumentType.PrintAgainRequest
                    Me.Text = Dictionary.GetResource("strRequestTooltip") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainRequest) Then
                        btnDeleteDoc.Visible = False
                    End If

                Case DocumentType.EditProform, DocumentType.PrintAgainProform
                    Me.Text = Dictionary.GetResource("strProformTooltip") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainProform) Then
                        btnDeleteDoc.Visible = False
                    End If

                Case DocumentType.EditOrder, DocumentType.PrintAgainOrder
                    Me.Text = Dictionary.GetResource("strOrderTooltip") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainOrder) Then
                        btnDeleteDoc.Visible = False
                    End If

                Case DocumentType.EditGuarantee, DocumentType.PrintAgainGuarantee
                    Me.Text = Dictionary.GetResource("strGuaranteeTooltip") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainGuarantee) Then
                        btnDeleteDoc.Visible = False
                    End If

                ' Shares the strHelpConsigAcct caption with EditConsigAcct, but unlike that type
                ' it always hides the delete button.
                Case DocumentType.ConsigAccounting

                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strHelpConsigAcct") & Dictionary.GetResource("strChooseCaption")

                Case DocumentType.ConsigAccountingBySupplier

                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("mnuOperReceiveConsignationAccounting.Text") & Dictionary.GetResource("strChooseCaption")

                ' ConsigReturn uses the same caption resource as EditConsigReturn but never allows
                ' deletion.
                Case DocumentType.ConsigReturn

                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strHelpConsigReturn") & Dictionary.GetResource("strChooseCaption")

                Case DocumentType.ConsigReturnBySupplier
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("mnuOperReceiveConsignationReturn.Text") & Dictionary.GetResource("strChooseCaption")

                Case DocumentType.EditConsigGive, DocumentType.PrintAgainConsigGive
                    Me.Text = Dictionary.GetResource("strConsigGivingTooltip") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainConsigGive) Then
                        btnDeleteDoc.Visible = False
                    End If

                Case DocumentType.EditConsigGiveBySupplier, DocumentType.PrintAgainConsigGiveBySupplier
                    Me.Text = Dictionary.GetResource("mnuOperReceiveConsignationGive.Text") & Dictionary.GetResource("strChooseCaption")

                    If (m_ChosenDocumentType = DocumentType.PrintAgainConsigGiveBySupplier) Then
                        btnDeleteDoc.Visible = False
                    End If

                Case DocumentType.EditConsigReturn, DocumentType.PrintAgainConsigReturn
                    Me.Text = Dictionary.GetResource("strHelpConsigReturn") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainConsigReturn) Then
                        btnDeleteDoc.Visible = False
                    End If

                Case DocumentType.EditConsigReturnBySupplier, DocumentType.PrintAgainConsigReturnBySupplier
                    Me.Text = Dictionary.GetResource("mnuOperReceiveConsignationReturn.Text") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainConsigReturnBySupplier) Then
                        btnDeleteDoc.Visible = False
                    End If

                Case DocumentType.EditConsigAcct, DocumentType.PrintAgainConsigAcct
                    Me.Text = Dictionary.GetResource("strHelpConsigAcct") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainConsigAcct) Then
                        btnDeleteDoc.Visible = False
                    End If

                Case DocumentType.EditConsigAcctBySupplier, DocumentType.PrintAgainConsigAcctBySupplier
                    Me.Text = Dictionary.GetResource("mnuOperReceiveConsignationAccounting.Text") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainConsigAcctBySupplier) Then
                        btnDeleteDoc.Visible = False
                    End If

                Case DocumentType.EditRevision, DocumentType.PrintAgainRevision
                    Me.Text = Dictionary.GetResource("strRevisionOp") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainRevision) Then
                        btnDeleteDoc.Visible = False
                    End If

                Case DocumentType.EditWaste, DocumentType.PrintAgainWaste
                    Me.Text = Dictionary.GetResource("strWasteTooltip") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainWaste) Then
                        btnDeleteDoc.Visible = False
                    End If

                Case DocumentType.EditWriteOut, DocumentType.PrintAgainWriteOut
                    Me.Text = Dictionary.GetResource("strWriteOutToolbar") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainWriteOut) Then
                        btnDeleteDoc.Visible = False
                    End If

                ' Debit and credit note edits keep the delete button; their print-again forms are
                ' handled separately further down.
                Case DocumentType.EditDebitNote
                    Me.Text = Dictionary.GetResource("strDebitNoteTooltip") & Dictionary.GetResource("strChooseCaption")

                Case DocumentType.EditCreditNote
                    Me.Text = Dictionary.GetResource("strCreditNoteTooltip") & Dictionary.GetResource("strChooseCaption")

                Case DocumentType.EditSupplierDebitNote, DocumentType.PrintAgainSupplierDebitNote
                    Me.Text = Dictionary.GetResource("chbReceiveDebitNotes.Text") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainSupplierDebitNote) Then
                        btnDeleteDoc.Visible = False
                    End If

                Case DocumentType.EditSupplierCreditNote, DocumentType.PrintAgainSupplierCreditNote
                    Me.Text = Dictionary.GetResource("chbReceiveCreditNotes.Text") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainSupplierCreditNote) Then
                        btnDeleteDoc.Visible = False
                    End If

                ' Unlike the other Edit types, EditInvoice hides the delete button.
                Case DocumentType.EditInvoice

                    btnDeleteDoc.Visible = False
                    Me.Text = Dictionary.GetResource("strInvoiceToolbar") & Dictionary.GetResource("strChooseCaption")

                Case DocumentType.PrintAgainCreditNote

                    btnDeleteDoc.Visible = False
                    Me.Text = Dictionary.GetResource("strCreditNoteTooltip") & Dictionary.GetResource("strChooseCaption")

                Case DocumentType.PrintAgainDebitNote

                    btnDeleteDoc.Visible = False
                    Me.Text = Dictionary.GetResource("strDebitNoteTooltip") & Dictionary.GetResource("strChooseCaption")
                ' Only the two production branches set targetIn and targetOut, pairing the
                ' incoming and outgoing operation types of the production kind. For example,
                ' EditSimpleProduction gives Production and ProductionOut.
                Case DocumentType.EditSimpleProduction, DocumentType.PrintSimpleProduction
                    If (m_ChosenDocumentType = DocumentType.PrintSimpleProduction) Then
                        btnDeleteDoc.Visible = False
                    End If
                    Me.Text = Dictionary.GetResource("strProductionToolbar") & Dictionary.GetResource("strChooseCaption")

                    targetIn = CommonModule.TOperType.Production
                    targetOut = CommonModule.TOperType.ProductionOut
                Case DocumentType.EditComplexProduction, DocumentType.PrintComplexProduction
                    If (m_ChosenDocumentType = DocumentType.PrintComplexProduction) Then
                        btnDeleteDoc.Visible = False
                    End If
                    Me.Text = Dictionary.GetResource("strComplexProductionTooltip") & Dictionary.GetResource("strChooseCaption")

                    targetIn = CommonModule.TOperType.ComplexProduction
                    targetOut = CommonModule.TOperType.ComplexProductionOut


                ' Cancellation selections never offer deletion.
                Case DocumentType.InvoicePublishCancel
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strHelpDeletePublishedInvoice") & Dictionary.GetResource("strChooseCaption")
                Case DocumentType.InvoiceReceiveCancel
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strHelpDeleteReceivedInvoice") & Dictionary.GetResource("strChooseCaption")
                ' Supplier invoices, unions, printing of notes and note receiving allow several
                ' rows to be picked at once.
                Case DocumentType.SelectSupplierInvoice
                    isMultipleRow = True
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strPurchaseInvoices") & Dictionary.GetResource("strChooseCaption")

                Case DocumentType.CreditNoteCancel
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strCreditNoteCancel") & Dictionary.GetResource("strChooseCaption")

                Case DocumentType.DebitNoteCancel
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strDebitNoteCancel") & Dictionary.GetResource("strChooseCaption")

                Case DocumentType.UnionSales
                    isMultipleRow = True
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strSalesUnion") & Dictionary.GetResource("strChooseCaption")

                Case DocumentType.UnionConsignations
                    isMultipleRow = True
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strConsigUnion") & Dictionary.GetResource("strChooseCaption")
                Case DocumentType.UnionConsignationsBySupplier
                    isMultipleRow = True
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strConsigBySupplierUnion") & Dictionary.GetResource("strChooseCaption")
                Case DocumentType.PrintDebitNote
                    isMultipleRow = True
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strDebitNoteTooltip") & Dictionary.GetResource("strChooseCaption")
                Case DocumentType.PrintCreditNote
                    isMultipleRow = True
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strCreditNoteTooltip") & Dictionary.GetResource("strChooseCaption")
                ' EditRefund keeps the delete button, while PrintAgainRefund and IssueRefund
                ' (below) share the strRefund caption but hide it.
                Case DocumentType.PrintAgainRefund, DocumentType.EditRefund
                    Me.Text = Dictionary.GetResource("strRefund") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainRefund) Then
                        btnDeleteDoc.Visible = False
                    End If
                Case DocumentType.InvoicingReceiveDebitNote
                    isMultipleRow = True
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strReceiveDebitNote") & Dictionary.GetResource("strChooseCaption")
                Case DocumentType.InvoicingReceiveCreditNote
                    isMultipleRow = True
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strReceiveCreditNote") & Dictionary.GetResource("strChooseCaption")
                Case DocumentType.ReceiveDebitNoteCancel
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strReceivedDebitNoteCancel") & Dictionary.GetResource("strChooseCaption")
                Case DocumentType.ReceiveCreditNoteCancel
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strReceivedCreditNoteCancel") & Dictionary.GetResource("strChooseCaption")
                ' Input-control documents follow the same edit and print-again pattern, using a
                ' menu-text resource as the caption.
                Case DocumentType.EditInputControl, DocumentType.PrintAgainInputControl
                    Me.Text = Dictionary.GetResource("mnuOperManagementInputControl.Text") & Dictionary.GetResource("strChooseCaption")
                    If (m_ChosenDocumentType = DocumentType.PrintAgainInputControl) Then
                        btnDeleteDoc.Visible = False
                    End If
                Case DocumentType.IssueRefund
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("strRefund") & Dictionary.GetResource("strChooseCaption")
                Case DocumentType.RenewConsignment
                    btnDeleteDoc.Visible = False

                    Me.Text = Dictionary.GetResource("mnuOperConsignationRenew.Text") & Dictionary.GetResource("strChooseCaption")
            End Select

            ' The same four radio buttons map to different columns in each mode. Input control
            ' relabels them: Company→DocumentDate, Object→InvoiceNumber, Date→InvoiceDate,
            ' Operator→Partner. In every other mode only the tags are set and the designer texts
            ' stay.
            If m_ChosenDocumentType = DocumentType.DeliveryForInputControl Then

                rdbByCompany.Tag = "DocumentDate"
                rdbByCompany.Text = Dictionary.GetResource("strDateOfDocument")
                rdbByObject.Tag = "InvoiceNumber"
                rdbByObject.Text = Dictionary.GetResource("strInvoiceNumber")
                rdbByDate.Tag = "InvoiceDate"
                rdbByDate.Text = Dictionary.GetResource("strDateOfInvoice")
                rdbByOperator.Tag = "Partner"
                rdbByOperator.Text = Dictionary.GetResource("rdbByCompany.Text")
            Else

                rdbByCompany.Tag = "Company"
                rdbByObject.Tag = "ObjectName"
                rdbByDate.Tag = "DocDate"
                rdbByOperator.Tag = "OperatorName"
            End If

            ' Applied after the Select so that every branch that set isMultipleRow is reflected in
            ' the grid.
            dgView.MultiSelect = isMultipleRow

            ' Restores saved control state only after the tags and MultiSelect are in place.
            LoadControlsState()

            ' When descending order is checked, the sort is reapplied by passing strSortColumn as
            ' both of the first two arguments to ChangeSorting, with an empty third argument.
            If chbOrderDesc.Checked Then
                ChangeSorting(strSortColumn, strSortColumn, "")

                ' Maps the sort column back to its radio button without regard to case, covering
                ' both tag sets. For example "invoicedate" becomes "INVOICEDATE", which matches
                ' the rdbByDate branch, the button tagged InvoiceDate in input-control mode.
                ' "Document" goes to rdbByDocument, which gets no tag in this method. An unmatched
                ' column calls no handler.
                Select Case strSortColumn.ToUpperInvariant()
                    Case "Document".ToUpperInvariant()
                        Call rdButtons_CheckedChanged(rdbByDocument, EventArgs.Empty)
                    Case "ObjectName".ToUpperInvariant(), "InvoiceNumber".ToUpperInvariant()
                        Call rdButtons_CheckedChanged(rdbByObject, EventArgs.Empty)
                    Case "Company".ToUpperInvariant(), "DocumentDate".ToUpperInvariant()
                        Call rdButtons_CheckedChanged(rdbByCompany, EventArgs.Empty)
                    Case "DocDate".ToUpperInvariant(), "InvoiceDate".ToUpperInvariant()
                        Call rdButtons_CheckedChanged(rdbByDate, EventArgs.Empty)
                    Case "OperatorName".ToUpperInvariant(), "Partner".ToUpperInvariant()
                        Call rdButtons_CheckedChanged(rdbByOperator, EventArgs.Empty)
                End Select
            End If
        Catch dbEx As DatabaseWrongLanguageException
            ' A database-language mismatch is reported, and then a localized warning tells the
            ' user the server localization is wrong. The form stays open with whatever setup
            ' completed before the exception.
            ErrorReport.ShowError(dbEx, "ChooseDocumentForm.Load", "")
            MIMessageBox.Show(Dictionary.GetResource("strWrongServerLocalization"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
        Catch ex As Exception
            ' Any other failure is reported with the generic document-load message.
            ErrorReport.ShowError(ex, "ChooseDocumentForm.Load", Dictionary.GetResource("strDocumentLoadError"))
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Counterpart to LoadControlsState in Load: saving on close is what gives the next opening of
    ''' the form a state to restore.
    ''' </summary>
    Private Sub ChooseDocumentForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Me.SaveControlsState()
    End Sub

End Class
End Namespace
