' Sets up the code side of a form for editing a tax document. The constructor keeps the document
' it receives and replaces its details with fresh defaults. Only the type, payment type, accounts,
' operation type and partner carry over from the old details. Payment-type and partner lookups are
' then opened on the document's own application and replication databases and its config. Dispose
' releases the designer component container before the base form.
#Region "Using directives"
Imports Telbebex.Common.BackupUtilities
Imports Telbebex.Setup.OperationsSettings
Imports Telbebex.Common

#End Region

Namespace Operations
Partial Public Class TaxDocumentForm
    Inherits Controls.MIForm
    ''' <summary>
    ''' These flags start False, while m_isCommitTransaction below is the one flag that starts True.
    ''' </summary>
    Private m_PrintAgain As Boolean = False
    Private m_Partners As Nomenclatures.Partners
    Private m_Document As TaxDocument
    Private m_PartnerChanged As Boolean = False
    Private Const strSeparator As String = " - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - "
    Private Const SerialVersion As String = "3"
    Private m_PayTypes As PaymentTypes

    Private m_SrcDocID As Integer
    Private m_isCommitTransaction As Boolean = True

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnOK As Controls.MIButton
    Friend WithEvents btnCancel As Controls.MIButton
    Friend WithEvents cbDealPlace As Controls.MIComboBox
    Friend WithEvents cbDescription As Controls.MIComboBox
    Friend WithEvents cbReason As Controls.MIComboBox
    Friend WithEvents cbPaymentType As Controls.MIComboBox
    Friend WithEvents rbCopy As Controls.MIRadioButton
    Friend WithEvents rbOriginal As Controls.MIRadioButton
    Friend WithEvents rbOriginal2 As Controls.MIRadioButton
    Friend WithEvents lbDealPlace As Controls.MILabel
    Friend WithEvents lblDescription As Controls.MILabel
    Friend WithEvents lblPayment As Controls.MILabel
    Friend WithEvents grpCopies As Controls.MIGroupBox
    Friend WithEvents cbProvider As Controls.MIComboBox
    Friend WithEvents cbEGN As Controls.MIComboBox
    Friend WithEvents cbRecipient As Controls.MIComboBox
    Friend WithEvents InvoiceErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents rbOriginalOnly As Controls.MIRadioButton
    Friend WithEvents grpInformation As Controls.MIGroupBox
    Friend WithEvents lblPartnerPreview As Controls.MILabel
    Friend WithEvents lblTotalSum As Controls.MILabel
    Friend WithEvents btnRefreshInvoiceNo As Controls.MIButton
    Friend WithEvents lblReason As Controls.MILabel
    Friend WithEvents grpAdditional As Controls.MIGroupBox
    Friend WithEvents grpBase As Controls.MIGroupBox
    Friend WithEvents tbExternalInvoiceDate As Controls.MITextBox
    Friend WithEvents tbExternalInvoiceNumber As Controls.MITextBox
    Friend WithEvents tbDate As Controls.MITextBox
    Friend WithEvents tbNumber As Controls.MITextBox
    Friend WithEvents lbExternalInvoiceDate As Controls.MILabel
    Friend WithEvents lbExternalInvoiceNumber As Controls.MILabel
    Friend WithEvents lbComposer As Controls.MILabel
    Friend WithEvents lbEGN As Controls.MILabel

    ''' <summary>
    ''' InitializeComponent runs first so every designer control exists before any field is set up.
    ''' </summary>
    Public Sub New(ByVal docClass As TaxDocument)
        InitializeComponent()

        m_Document = docClass
        ' The details are built in a local value and written back in one assignment at the end.
        ' Fields not set here keep their default values, so anything else in the old details is
        ' dropped.
        Dim newDetails As TaxDocument.DocumentDetails = Nothing
        ' The number and the external invoice number start as strings of ten and nine zeros.
        ' Recipient, EGN and Provider get a single space rather than empty text.
        newDetails.Number = "0000000000"
        newDetails.Date = Common.CommonModule.statusBarTag()
        newDetails.Type = docClass.Details.Type
        ' DateTime.Now.Date drops the time of day, so the value is midnight of the current day.
        newDetails.ExternalInvoiceDate = DateTime.Now.Date
        newDetails.ExternalInvoiceNo = "000000000"
        newDetails.PaymentTypeID = docClass.Details.PaymentTypeID
        newDetails.Recipient = " "
        newDetails.EGN = " "
        newDetails.Provider = " "
        newDetails.Acct = docClass.Details.Acct
        newDetails.Accts = docClass.Details.Accts
        ' Makes sure the account list is never Nothing. With Acct = 42 and no Accts, the list
        ' becomes {42}; an existing list is reused unchanged.
        If newDetails.Accts Is Nothing Then
            newDetails.Accts = New List(Of Int64) From {newDetails.Acct}
        End If
        newDetails.OperType = docClass.Details.OperType
        newDetails.PartnerID = docClass.Details.PartnerID
        m_Document.Details = newDetails
        '
        m_PayTypes = New PaymentTypes(m_Document.DatabaseApplication, m_Document.DatabaseReplication)
        m_Partners = New Nomenclatures.Partners(Me.m_Document.DatabaseApplication, Me.m_Document.DatabaseReplication, Me.m_Document.Config)
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is created only when the designer adds non-visual components, so it may be
        ' Nothing. The base form is disposed either way.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
