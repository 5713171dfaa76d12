' Form for exporting warehouse documents to accounting. The constructor stores the database and
' configuration, which the other handlers rely on. Load resets the document check-boxes, fills the
' product, location and filter lists, then restores the saved control state from
' "DeltaExport2.dat". Closing writes the same controls back to that file, so each session reopens
' with the previous choices. Result and ExportFileName expose the outcome through read-only
' properties.
Imports Telbebex.Common

Namespace WarehousePro
Partial Public Class ExportToAccountingForm
    Inherits Telbebex.Controls.MIForm

#Region "Variables Declaration"

    ''' <summary>
    ''' Starts False, so Result reports False until this field is assigned.
    ''' </summary>
    Private m_Result As Boolean = False
    ''' <summary>
    ''' Starts empty, so ExportFileName returns an empty string until a file name is stored here.
    ''' </summary>
    Private m_ExportFileName As String = String.Empty

#End Region

#Region "Public Members"

    Public ReadOnly Property Result() As Boolean
        Get
            Return m_Result
        End Get
    End Property

    Public ReadOnly Property ExportFileName() As String
        Get
            Return Me.m_ExportFileName
        End Get
    End Property
#End Region

#Region "Constructors, Destructors and other CTOR helpers"

    ''' <summary>
    ''' Load reads config, for example its culture abbreviation, so both arguments are stored before
    ''' the form is shown.
    ''' </summary>
    Public Sub New(ByVal dbApplication As Telbebex.Data.Database, _
                   ByVal currentConfig As Telbebex.Setup.Configuration)

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        ' Set application database
        dbAppl = dbApplication
        config = currentConfig
    End Sub

#End Region

#Region "Form Management"
    ' *********************************************************************
    '  Here we handle all form management items (such as closing, cancel, 
    '  opening etc.
    ' *********************************************************************

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Close raises Closing, so cancelling still saves the current control settings to the
        ' settings file.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Load the form and set the values of classes, check-boxes and controls.
    ''' </summary>
    Private Sub DeltaExportForm_Load(ByVal sender As Object, _
                                     ByVal e As System.EventArgs) Handles MyBase.Load

        ' Links the form to its help topic through the resource key "strHelpDeltaExp".
        SetHelpKeyword(Me, Telbebex.Resources.Dictionary.GetResource("strHelpDeltaExp"))
        ' Set check-boxes
        Me.chbDelivery.Checked = False
        ' These defaults are set before Serialization.Restore runs, so any saved values override
        ' them. chbIvoiceIN and chbIvoiceOUT are not reset here but are still restored.
        Me.chbSalesReceipts.Checked = False
        Me.chbDebitNotes.Checked = False
        Me.chbCreditNotes.Checked = False
        Me.chbSalesCashStatement.Checked = False
        Me.chbReceiveDebitNotes.Checked = False
        Me.chbReceiveCreditNotes.Checked = False
        Me.chbAccountingValue.Checked = True
        ' The product, location and filter lists are filled before the restore below runs.
        FillProducts()
        FillLocations()
        FillFilterComboboxes()
        ' serializationFlag is True only while Restore runs and is set back to False right after
        ' it.
        serializationFlag = True
        ' The file name and the control list must match the Save call in the Closing handler. A
        ' control added to one list must be added to the other at the same position.
        Serialization.Restore(
            "DeltaExport2.dat",
            Me, chbDelivery, chbIvoiceIN, chbIvoiceOUT, chbSalesReceipts, chbDebitNotes,
            chbCreditNotes, tbDeliveryDateFrom, tbDeliveryDateTo, tbInvINDateFrom, tbInvINDateTo,
            tbInvOUTDateFrom, tbInvOUTDateTo, tbSaleDateFrom, tbSaleDateTo, tbDebitNotesDateFrom,
            tbDebitNotesDateTo, tbCreditNotesDateFrom, tbCreditNotesDateTo, chbAccountingValue,
            cmbProduct, chbExportPayments, cmbReceivedInvoicesFilter, cmbPurchasesFilter,
            cmbIssuedInvoicesFilter, cmbSalesFilter,
            cmbDebitNotesFilter, cmbCreditNotesFilter, chbSalesCashStatement,
            chbGeneralNetAsset, tbCashStatementFrom, tbCashStatementTo, cmbObjects,
            chbReceiveDebitNotes, chbReceiveCreditNotes, cmbReceiveDebitNotesFilter,
            tbReceiveDebitNotesDateFrom, tbReceiveDebitNotesDateTo, cmbReceiveCreditNotesFilter,
            tbReceiveCreditNotesDateFrom, tbReceiveCreditNotesDateTo)
        serializationFlag = False
        ' When the culture abbreviation is not "BG", two check-boxes are hidden. They are still
        ' restored and saved, so their stored values persist.
        If config.CultureAbbreviation(False) <> "BG" Then
            chbAccountingValue.Visible = False
            chbGeneralNetAsset.Visible = False
        End If

        Busy(False)
    End Sub

    ''' <summary>
    ''' Save the settings of the controls before closing the form.
    ''' </summary>
    Private Sub DeltaExportForm_Closing(ByVal sender As Object, ByVal e As _
                                System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Runs on every close, including Cancel, and overwrites the file that Load reads.
        Serialization.Save(
           "DeltaExport2.dat",
           Me, chbDelivery, chbIvoiceIN, chbIvoiceOUT, chbSalesReceipts, chbDebitNotes, chbCreditNotes,
           tbDeliveryDateFrom, tbDeliveryDateTo, tbInvINDateFrom, tbInvINDateTo,
           tbInvOUTDateFrom, tbInvOUTDateTo, tbSaleDateFrom, tbSaleDateTo,
           tbDebitNotesDateFrom, tbDebitNotesDateTo, tbCreditNotesDateFrom,
           tbCreditNotesDateTo, chbAccountingValue, cmbProduct, chbExportPayments,
           cmbReceivedInvoicesFilter, cmbPurchasesFilter,
           cmbIssuedInvoicesFilter, cmbSalesFilter,
           cmbDebitNotesFilter, cmbCreditNotesFilter, chbSalesCashStatement, chbGeneralNetAsset,
           tbCashStatementFrom, tbCashStatementTo, cmbObjects, chbReceiveDebitNotes,
           chbReceiveCreditNotes, cmbReceiveDebitNotesFilter, tbReceiveDebitNotesDateFrom,
           tbReceiveDebitNotesDateTo, cmbReceiveCreditNotesFilter,
           tbReceiveCreditNotesDateFrom, tbReceiveCreditNotesDateTo)
    End Sub

    Private Sub DeltaExportForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Clears the busy state each time the form gains focus, then DoEvents processes pending
        ' window messages.
        Busy(False)
        DoEvents()
    End Sub

#End Region  '  form management

End Class
End Namespace
