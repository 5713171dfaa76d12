Namespace WarehousePro
Partial Class ImportExportOperations
    Inherits Telbebex.Controls.MIForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tabImportExport = New Telbebex.Controls.MITabControl()
        Me.tbpImport1 = New System.Windows.Forms.TabPage()
        Me.chbCopyPriceOut = New Telbebex.Controls.MICheckBox()
        Me.btnOKtbpImport1 = New Telbebex.Controls.MIButton()
        Me.chbCopyPriceIn = New Telbebex.Controls.MICheckBox()
        Me.tbDescription = New Telbebex.Controls.MITextBox(Me.components)
        Me.chbCopyFromRemovable = New Telbebex.Controls.MICheckBox()
        Me.tbpExport1 = New System.Windows.Forms.TabPage()
        Me.btnOKtbpExport1 = New Telbebex.Controls.MIButton()
        Me.lblRefundFrom = New Telbebex.Controls.MILabel()
        Me.tbRefundFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblRefundTo = New Telbebex.Controls.MILabel()
        Me.tbRefundTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.cmbCashBookDate = New Telbebex.Controls.MIComboBox()
        Me.tbCashBookTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbCashBookFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblCashBook = New Telbebex.Controls.MILabel()
        Me.lblCashBookTo = New Telbebex.Controls.MILabel()
        Me.btnDailyExport = New Telbebex.Controls.MIButton()
        Me.tbProformTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbProformFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblProform = New Telbebex.Controls.MILabel()
        Me.lblProformTo = New Telbebex.Controls.MILabel()
        Me.tbRequestTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbRequestFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblRequest = New Telbebex.Controls.MILabel()
        Me.lblReqestTo = New Telbebex.Controls.MILabel()
        Me.tbOfferTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbOfferFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblOffer = New Telbebex.Controls.MILabel()
        Me.lblOfferTo = New Telbebex.Controls.MILabel()
        Me.tbWriteOutTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbWriteOutFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblWriteOut = New Telbebex.Controls.MILabel()
        Me.lblWriteOutTo = New Telbebex.Controls.MILabel()
        Me.tbWasteTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbWasteFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblWaste = New Telbebex.Controls.MILabel()
        Me.lblWasteTo = New Telbebex.Controls.MILabel()
        Me.tbTransferTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbTransferFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblTransfer = New Telbebex.Controls.MILabel()
        Me.lblTransferTo = New Telbebex.Controls.MILabel()
        Me.tbSaleTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbSaleFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblSale = New Telbebex.Controls.MILabel()
        Me.lblSaleTo = New Telbebex.Controls.MILabel()
        Me.tbDeliveryTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbDeliveryFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblDelivery = New Telbebex.Controls.MILabel()
        Me.lblDeliveryTo = New Telbebex.Controls.MILabel()
        Me.cmbProformDocorDate = New Telbebex.Controls.MIComboBox()
        Me.cmbRequestDocorDate = New Telbebex.Controls.MIComboBox()
        Me.cmbOfferDocorDate = New Telbebex.Controls.MIComboBox()
        Me.cmbWriteOutDocorDate = New Telbebex.Controls.MIComboBox()
        Me.cmbWasteDocorDate = New Telbebex.Controls.MIComboBox()
        Me.cmbTransferDocorDate = New Telbebex.Controls.MIComboBox()
        Me.cmbSaleDocorDate = New Telbebex.Controls.MIComboBox()
        Me.cmbDeliveryDocorDate = New Telbebex.Controls.MIComboBox()
        Me.cmbRefundDocOrDate = New Telbebex.Controls.MIComboBox()
        Me.chbTransferInvoices = New Telbebex.Controls.MICheckBox()
        Me.chbOperationsAsDeliveries = New Telbebex.Controls.MICheckBox()
        Me.chbCopyToRemovable = New Telbebex.Controls.MICheckBox()
        Me.tbpMelsatix1 = New System.Windows.Forms.TabPage()
        Me.grpImportMelsatix = New Telbebex.Controls.MIGroupBox()
        Me.lblCompanyMelsatix = New Telbebex.Controls.MILabel()
        Me.lblImportFromMelsatixDescription = New Telbebex.Controls.MILabel()
        Me.cmbCompanyMelsatix = New Telbebex.Controls.MIComboBox()
        Me.btnImportFromMelsatix = New Telbebex.Controls.MIButton()
        Me.btnSettingsMelsatix = New Telbebex.Controls.MIButton()
        Me.grpExportMelsatix = New Telbebex.Controls.MIGroupBox()
        Me.lblExportToMelsatixDescription = New Telbebex.Controls.MILabel()
        Me.btnExportToMelsatix = New Telbebex.Controls.MIButton()
        Me.lblProgressStatusMelsatix = New Telbebex.Controls.MILabel()
        Me.tbpExportInvoices1 = New System.Windows.Forms.TabPage()
        Me.btnOKtbpExportInvoices1 = New Telbebex.Controls.MIButton()
        Me.btnDailyExportInvoices = New Telbebex.Controls.MIButton()
        Me.tbDebitNoteTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbDebitNoteFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblDebitNote = New Telbebex.Controls.MILabel()
        Me.tbCreditNoteTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbCreditNoteFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblCreditNote = New Telbebex.Controls.MILabel()
        Me.tbSaleInvoiceTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbSaleInvoiceFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblSaleInvoice = New Telbebex.Controls.MILabel()
        Me.tbDeliveryInvoiceTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbDeliveryInvoiceFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblDeliveryInvoice = New Telbebex.Controls.MILabel()
        Me.cmbDebitNoteDocOrDate = New Telbebex.Controls.MIComboBox()
        Me.cmbCreditNoteDocOrDate = New Telbebex.Controls.MIComboBox()
        Me.cmbSaleInvoiceDocOrDate = New Telbebex.Controls.MIComboBox()
        Me.cmbDeliveryInvoiceDocOrDate = New Telbebex.Controls.MIComboBox()
        Me.lblSaleInvoiceTo = New Telbebex.Controls.MILabel()
        Me.lblDebitNoteTo = New Telbebex.Controls.MILabel()
        Me.lblCreditNoteTo = New Telbebex.Controls.MILabel()
        Me.lblDeliveryInvoiceTo = New Telbebex.Controls.MILabel()
        Me.chbCopyToRemovableInvoice = New Telbebex.Controls.MICheckBox()
        Me.tbpMWPLightExchange1 = New System.Windows.Forms.TabPage()
        Me.btnOKtbpMWPLightExchange1 = New Telbebex.Controls.MIButton()
        Me.grpMWPImport = New Telbebex.Controls.MIGroupBox()
        Me.lblImportFromMWPLightDescription = New Telbebex.Controls.MILabel()
        Me.btnImportFromMWPLight = New Telbebex.Controls.MIButton()
        Me.lblProgressStatus = New Telbebex.Controls.MILabel()
        Me.tbpAuditor = New System.Windows.Forms.TabPage()
        Me.ImportAuditFile = New Telbebex.Controls.MIGroupBox()
        Me.tbAuditorImportOperator = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbAuditorImportPartner = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbAuditorImportObject = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblAuditorImportTypeOperation = New Telbebex.Controls.MILabel()
        Me.cmbAuditorImportTypeOperation = New Telbebex.Controls.MIComboBox()
        Me.lblAuditorImportOperator = New Telbebex.Controls.MILabel()
        Me.lblAuditorImportObject = New Telbebex.Controls.MILabel()
        Me.lblAuditorImportPartner = New Telbebex.Controls.MILabel()
        Me.btnAuditorImport = New Telbebex.Controls.MIButton()
        Me.ExportAuditFile = New Telbebex.Controls.MIGroupBox()
        Me.tbAuditorExportObject = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbAuditorExportDateTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblAuditorExportPeriodTo = New Telbebex.Controls.MILabel()
        Me.tbAuditorExportDateFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblAuditorExportPeriodFrom = New Telbebex.Controls.MILabel()
        Me.cmbAuditorExportTypeSite = New Telbebex.Controls.MIComboBox()
        Me.lblAuditorExportTypeSite = New Telbebex.Controls.MILabel()
        Me.lblAuditorExportObject = New Telbebex.Controls.MILabel()
        Me.lblAuditorExportFirm = New Telbebex.Controls.MILabel()
        Me.cmbAuditorExportFirm = New Telbebex.Controls.MIComboBox()
        Me.btnAuditorExport = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabItemsTree = New MITreeView()
        Me.tabImportExport.SuspendLayout()
        Me.tbpImport1.SuspendLayout()
        Me.tbpExport1.SuspendLayout()
        Me.tbpMelsatix1.SuspendLayout()
        Me.grpImportMelsatix.SuspendLayout()
        Me.grpExportMelsatix.SuspendLayout()
        Me.tbpExportInvoices1.SuspendLayout()
        Me.tbpMWPLightExchange1.SuspendLayout()
        Me.grpMWPImport.SuspendLayout()
        Me.tbpAuditor.SuspendLayout()
        Me.ImportAuditFile.SuspendLayout()
        Me.ExportAuditFile.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabImportExport
        '
        Me.tabImportExport.Controls.Add(Me.tbpImport1)
        Me.tabImportExport.Controls.Add(Me.tbpExport1)
        Me.tabImportExport.Controls.Add(Me.tbpMelsatix1)
        Me.tabImportExport.Controls.Add(Me.tbpExportInvoices1)
        Me.tabImportExport.Controls.Add(Me.tbpMWPLightExchange1)
        Me.tabImportExport.Controls.Add(Me.tbpAuditor)
        Me.tabImportExport.ItemSize = New System.Drawing.Size(0, 1)
        Me.tabImportExport.Location = New System.Drawing.Point(209, 2)
        Me.tabImportExport.Name = "tabImportExport"
        Me.tabImportExport.SelectedIndex = 0
        Me.tabImportExport.Size = New System.Drawing.Size(462, 388)
        Me.tabImportExport.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tabImportExport.TabIndex = 0
        '
        'tbpImport1
        '
        Me.tbpImport1.Controls.Add(Me.chbCopyPriceOut)
        Me.tbpImport1.Controls.Add(Me.btnOKtbpImport1)
        Me.tbpImport1.Controls.Add(Me.chbCopyPriceIn)
        Me.tbpImport1.Controls.Add(Me.tbDescription)
        Me.tbpImport1.Controls.Add(Me.chbCopyFromRemovable)
        Me.tbpImport1.Location = New System.Drawing.Point(4, 5)
        Me.tbpImport1.Name = "tbpImport1"
        Me.tbpImport1.Size = New System.Drawing.Size(454, 379)
        Me.tbpImport1.TabIndex = 0
        '
        'chbCopyPriceOut
        '
        Me.chbCopyPriceOut.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chbCopyPriceOut.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbCopyPriceOut.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbCopyPriceOut.Location = New System.Drawing.Point(11, 355)
        Me.chbCopyPriceOut.Name = "chbCopyPriceOut"
        Me.chbCopyPriceOut.Size = New System.Drawing.Size(334, 18)
        Me.chbCopyPriceOut.TabIndex = 23
        Me.chbCopyPriceOut.Text = "NOT TRANSLATED"
        '
        'btnOKtbpImport1
        '
        Me.btnOKtbpImport1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOKtbpImport1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOKtbpImport1.IsComboButton = False
        Me.btnOKtbpImport1.Location = New System.Drawing.Point(371, 351)
        Me.btnOKtbpImport1.Name = "btnOKtbpImport1"
        Me.btnOKtbpImport1.Size = New System.Drawing.Size(75, 24)
        Me.btnOKtbpImport1.TabIndex = 12
        Me.btnOKtbpImport1.Text = "NOT TRANSLATED"
        '
        'chbCopyPriceIn
        '
        Me.chbCopyPriceIn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chbCopyPriceIn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbCopyPriceIn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbCopyPriceIn.Location = New System.Drawing.Point(11, 335)
        Me.chbCopyPriceIn.Name = "chbCopyPriceIn"
        Me.chbCopyPriceIn.Size = New System.Drawing.Size(334, 18)
        Me.chbCopyPriceIn.TabIndex = 22
        Me.chbCopyPriceIn.Text = "NOT TRANSLATED"
        '
        'tbDescription
        '
        Me.tbDescription.BackColor = System.Drawing.SystemColors.Window
        Me.tbDescription.Browse_Button = Nothing
        Me.tbDescription.BrowseButton = False
        Me.tbDescription.Cue = Nothing
        Me.tbDescription.EnableEmpty = False
        Me.tbDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbDescription.IsOperational = False
        Me.tbDescription.Location = New System.Drawing.Point(6, 8)
        Me.tbDescription.Multiline = True
        Me.tbDescription.Name = "tbDescription"
        Me.tbDescription.NumbersOnly = False
        Me.tbDescription.ReadOnly = True
        Me.tbDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbDescription.Size = New System.Drawing.Size(440, 272)
        Me.tbDescription.TabIndex = 0
        '
        'chbCopyFromRemovable
        '
        Me.chbCopyFromRemovable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chbCopyFromRemovable.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbCopyFromRemovable.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbCopyFromRemovable.Location = New System.Drawing.Point(11, 315)
        Me.chbCopyFromRemovable.Name = "chbCopyFromRemovable"
        Me.chbCopyFromRemovable.Size = New System.Drawing.Size(334, 18)
        Me.chbCopyFromRemovable.TabIndex = 21
        Me.chbCopyFromRemovable.Text = "NOT TRANSLATED"
        '
        'tbpExport1
        '
        Me.tbpExport1.Controls.Add(Me.btnOKtbpExport1)
        Me.tbpExport1.Controls.Add(Me.lblRefundFrom)
        Me.tbpExport1.Controls.Add(Me.tbRefundFrom)
        Me.tbpExport1.Controls.Add(Me.lblRefundTo)
        Me.tbpExport1.Controls.Add(Me.tbRefundTo)
        Me.tbpExport1.Controls.Add(Me.cmbCashBookDate)
        Me.tbpExport1.Controls.Add(Me.tbCashBookTo)
        Me.tbpExport1.Controls.Add(Me.tbCashBookFrom)
        Me.tbpExport1.Controls.Add(Me.lblCashBook)
        Me.tbpExport1.Controls.Add(Me.lblCashBookTo)
        Me.tbpExport1.Controls.Add(Me.btnDailyExport)
        Me.tbpExport1.Controls.Add(Me.tbProformTo)
        Me.tbpExport1.Controls.Add(Me.tbProformFrom)
        Me.tbpExport1.Controls.Add(Me.lblProform)
        Me.tbpExport1.Controls.Add(Me.lblProformTo)
        Me.tbpExport1.Controls.Add(Me.tbRequestTo)
        Me.tbpExport1.Controls.Add(Me.tbRequestFrom)
        Me.tbpExport1.Controls.Add(Me.lblRequest)
        Me.tbpExport1.Controls.Add(Me.lblReqestTo)
        Me.tbpExport1.Controls.Add(Me.tbOfferTo)
        Me.tbpExport1.Controls.Add(Me.tbOfferFrom)
        Me.tbpExport1.Controls.Add(Me.lblOffer)
        Me.tbpExport1.Controls.Add(Me.lblOfferTo)
        Me.tbpExport1.Controls.Add(Me.tbWriteOutTo)
        Me.tbpExport1.Controls.Add(Me.tbWriteOutFrom)
        Me.tbpExport1.Controls.Add(Me.lblWriteOut)
        Me.tbpExport1.Controls.Add(Me.lblWriteOutTo)
        Me.tbpExport1.Controls.Add(Me.tbWasteTo)
        Me.tbpExport1.Controls.Add(Me.tbWasteFrom)
        Me.tbpExport1.Controls.Add(Me.lblWaste)
        Me.tbpExport1.Controls.Add(Me.lblWasteTo)
        Me.tbpExport1.Controls.Add(Me.tbTransferTo)
        Me.tbpExport1.Controls.Add(Me.tbTransferFrom)
        Me.tbpExport1.Controls.Add(Me.lblTransfer)
        Me.tbpExport1.Controls.Add(Me.lblTransferTo)
        Me.tbpExport1.Controls.Add(Me.tbSaleTo)
        Me.tbpExport1.Controls.Add(Me.tbSaleFrom)
        Me.tbpExport1.Controls.Add(Me.lblSale)
        Me.tbpExport1.Controls.Add(Me.lblSaleTo)
        Me.tbpExport1.Controls.Add(Me.tbDeliveryTo)
        Me.tbpExport1.Controls.Add(Me.tbDeliveryFrom)
        Me.tbpExport1.Controls.Add(Me.lblDelivery)
        Me.tbpExport1.Controls.Add(Me.lblDeliveryTo)
        Me.tbpExport1.Controls.Add(Me.cmbProformDocorDate)
        Me.tbpExport1.Controls.Add(Me.cmbRequestDocorDate)
        Me.tbpExport1.Controls.Add(Me.cmbOfferDocorDate)
        Me.tbpExport1.Controls.Add(Me.cmbWriteOutDocorDate)
        Me.tbpExport1.Controls.Add(Me.cmbWasteDocorDate)
        Me.tbpExport1.Controls.Add(Me.cmbTransferDocorDate)
        Me.tbpExport1.Controls.Add(Me.cmbSaleDocorDate)
        Me.tbpExport1.Controls.Add(Me.cmbDeliveryDocorDate)
        Me.tbpExport1.Controls.Add(Me.cmbRefundDocOrDate)
        Me.tbpExport1.Controls.Add(Me.chbTransferInvoices)
        Me.tbpExport1.Controls.Add(Me.chbOperationsAsDeliveries)
        Me.tbpExport1.Controls.Add(Me.chbCopyToRemovable)
        Me.tbpExport1.Location = New System.Drawing.Point(4, 5)
        Me.tbpExport1.Name = "tbpExport1"
        Me.tbpExport1.Size = New System.Drawing.Size(454, 379)
        Me.tbpExport1.TabIndex = 1
        '
        'btnOKtbpExport1
        '
        Me.btnOKtbpExport1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOKtbpExport1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOKtbpExport1.IsComboButton = False
        Me.btnOKtbpExport1.Location = New System.Drawing.Point(371, 351)
        Me.btnOKtbpExport1.Name = "btnOKtbpExport1"
        Me.btnOKtbpExport1.Size = New System.Drawing.Size(75, 24)
        Me.btnOKtbpExport1.TabIndex = 62
        Me.btnOKtbpExport1.Text = "NOT TRANSLATED"
        '
        'lblRefundFrom
        '
        Me.lblRefundFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRefundFrom.Location = New System.Drawing.Point(6, 229)
        Me.lblRefundFrom.Name = "lblRefundFrom"
        Me.lblRefundFrom.Size = New System.Drawing.Size(118, 24)
        Me.lblRefundFrom.TabIndex = 0
        Me.lblRefundFrom.Text = "NOT TRANSLATED"
        Me.lblRefundFrom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbRefundFrom
        '
        Me.tbRefundFrom.Browse_Button = Nothing
        Me.tbRefundFrom.BrowseButton = False
        Me.tbRefundFrom.Cue = Nothing
        Me.tbRefundFrom.EnableEmpty = False
        Me.tbRefundFrom.IsOperational = False
        Me.tbRefundFrom.Location = New System.Drawing.Point(230, 232)
        Me.tbRefundFrom.MaxLength = 10
        Me.tbRefundFrom.Name = "tbRefundFrom"
        Me.tbRefundFrom.NumbersOnly = True
        Me.tbRefundFrom.Size = New System.Drawing.Size(92, 20)
        Me.tbRefundFrom.TabIndex = 25
        Me.tbRefundFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblRefundTo
        '
        Me.lblRefundTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRefundTo.Location = New System.Drawing.Point(322, 229)
        Me.lblRefundTo.Name = "lblRefundTo"
        Me.lblRefundTo.Size = New System.Drawing.Size(32, 24)
        Me.lblRefundTo.TabIndex = 26
        Me.lblRefundTo.Text = "NOT TRANSLATED"
        Me.lblRefundTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbRefundTo
        '
        Me.tbRefundTo.Browse_Button = Nothing
        Me.tbRefundTo.BrowseButton = False
        Me.tbRefundTo.Cue = Nothing
        Me.tbRefundTo.EnableEmpty = False
        Me.tbRefundTo.IsOperational = False
        Me.tbRefundTo.Location = New System.Drawing.Point(354, 232)
        Me.tbRefundTo.MaxLength = 10
        Me.tbRefundTo.Name = "tbRefundTo"
        Me.tbRefundTo.NumbersOnly = True
        Me.tbRefundTo.Size = New System.Drawing.Size(92, 20)
        Me.tbRefundTo.TabIndex = 26
        Me.tbRefundTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmbCashBookDate
        '
        Me.cmbCashBookDate.BackColor = System.Drawing.Color.White
        Me.cmbCashBookDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCashBookDate.ForeColor = System.Drawing.Color.Black
        Me.cmbCashBookDate.ItemHeight = 13
        Me.cmbCashBookDate.Location = New System.Drawing.Point(130, 260)
        Me.cmbCashBookDate.Name = "cmbCashBookDate"
        Me.cmbCashBookDate.Size = New System.Drawing.Size(92, 21)
        Me.cmbCashBookDate.TabIndex = 27
        '
        'tbCashBookTo
        '
        Me.tbCashBookTo.Browse_Button = Nothing
        Me.tbCashBookTo.BrowseButton = False
        Me.tbCashBookTo.Cue = Nothing
        Me.tbCashBookTo.EnableEmpty = False
        Me.tbCashBookTo.IsOperational = False
        Me.tbCashBookTo.Location = New System.Drawing.Point(354, 260)
        Me.tbCashBookTo.MaxLength = 10
        Me.tbCashBookTo.Name = "tbCashBookTo"
        Me.tbCashBookTo.NumbersOnly = True
        Me.tbCashBookTo.Size = New System.Drawing.Size(92, 20)
        Me.tbCashBookTo.TabIndex = 29
        Me.tbCashBookTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbCashBookFrom
        '
        Me.tbCashBookFrom.Browse_Button = Nothing
        Me.tbCashBookFrom.BrowseButton = False
        Me.tbCashBookFrom.Cue = Nothing
        Me.tbCashBookFrom.EnableEmpty = False
        Me.tbCashBookFrom.IsOperational = False
        Me.tbCashBookFrom.Location = New System.Drawing.Point(230, 260)
        Me.tbCashBookFrom.MaxLength = 10
        Me.tbCashBookFrom.Name = "tbCashBookFrom"
        Me.tbCashBookFrom.NumbersOnly = True
        Me.tbCashBookFrom.Size = New System.Drawing.Size(92, 20)
        Me.tbCashBookFrom.TabIndex = 28
        Me.tbCashBookFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblCashBook
        '
        Me.lblCashBook.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCashBook.Location = New System.Drawing.Point(6, 258)
        Me.lblCashBook.Name = "lblCashBook"
        Me.lblCashBook.Size = New System.Drawing.Size(118, 24)
        Me.lblCashBook.TabIndex = 60
        Me.lblCashBook.Text = "NOT TRANSLATED"
        Me.lblCashBook.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCashBookTo
        '
        Me.lblCashBookTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCashBookTo.Location = New System.Drawing.Point(322, 257)
        Me.lblCashBookTo.Name = "lblCashBookTo"
        Me.lblCashBookTo.Size = New System.Drawing.Size(32, 24)
        Me.lblCashBookTo.TabIndex = 61
        Me.lblCashBookTo.Text = "NOT TRANSLATED"
        Me.lblCashBookTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnDailyExport
        '
        Me.btnDailyExport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDailyExport.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDailyExport.IsComboButton = False
        Me.btnDailyExport.Location = New System.Drawing.Point(332, 310)
        Me.btnDailyExport.Name = "btnDailyExport"
        Me.btnDailyExport.Size = New System.Drawing.Size(108, 24)
        Me.btnDailyExport.TabIndex = 56
        Me.btnDailyExport.Text = "NOT TRANSLATED"
        '
        'tbProformTo
        '
        Me.tbProformTo.Browse_Button = Nothing
        Me.tbProformTo.BrowseButton = False
        Me.tbProformTo.Cue = Nothing
        Me.tbProformTo.EnableEmpty = False
        Me.tbProformTo.IsOperational = False
        Me.tbProformTo.Location = New System.Drawing.Point(354, 204)
        Me.tbProformTo.MaxLength = 10
        Me.tbProformTo.Name = "tbProformTo"
        Me.tbProformTo.NumbersOnly = True
        Me.tbProformTo.Size = New System.Drawing.Size(92, 20)
        Me.tbProformTo.TabIndex = 23
        Me.tbProformTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbProformFrom
        '
        Me.tbProformFrom.Browse_Button = Nothing
        Me.tbProformFrom.BrowseButton = False
        Me.tbProformFrom.Cue = Nothing
        Me.tbProformFrom.EnableEmpty = False
        Me.tbProformFrom.IsOperational = False
        Me.tbProformFrom.Location = New System.Drawing.Point(230, 204)
        Me.tbProformFrom.MaxLength = 10
        Me.tbProformFrom.Name = "tbProformFrom"
        Me.tbProformFrom.NumbersOnly = True
        Me.tbProformFrom.Size = New System.Drawing.Size(92, 20)
        Me.tbProformFrom.TabIndex = 22
        Me.tbProformFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblProform
        '
        Me.lblProform.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblProform.Location = New System.Drawing.Point(6, 201)
        Me.lblProform.Name = "lblProform"
        Me.lblProform.Size = New System.Drawing.Size(118, 24)
        Me.lblProform.TabIndex = 50
        Me.lblProform.Text = "NOT TRANSLATED"
        Me.lblProform.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProformTo
        '
        Me.lblProformTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblProformTo.Location = New System.Drawing.Point(322, 201)
        Me.lblProformTo.Name = "lblProformTo"
        Me.lblProformTo.Size = New System.Drawing.Size(32, 24)
        Me.lblProformTo.TabIndex = 52
        Me.lblProformTo.Text = "NOT TRANSLATED"
        Me.lblProformTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbRequestTo
        '
        Me.tbRequestTo.Browse_Button = Nothing
        Me.tbRequestTo.BrowseButton = False
        Me.tbRequestTo.Cue = Nothing
        Me.tbRequestTo.EnableEmpty = False
        Me.tbRequestTo.IsOperational = False
        Me.tbRequestTo.Location = New System.Drawing.Point(354, 176)
        Me.tbRequestTo.MaxLength = 10
        Me.tbRequestTo.Name = "tbRequestTo"
        Me.tbRequestTo.NumbersOnly = True
        Me.tbRequestTo.Size = New System.Drawing.Size(92, 20)
        Me.tbRequestTo.TabIndex = 20
        Me.tbRequestTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbRequestFrom
        '
        Me.tbRequestFrom.Browse_Button = Nothing
        Me.tbRequestFrom.BrowseButton = False
        Me.tbRequestFrom.Cue = Nothing
        Me.tbRequestFrom.EnableEmpty = False
        Me.tbRequestFrom.IsOperational = False
        Me.tbRequestFrom.Location = New System.Drawing.Point(230, 176)
        Me.tbRequestFrom.MaxLength = 10
        Me.tbRequestFrom.Name = "tbRequestFrom"
        Me.tbRequestFrom.NumbersOnly = True
        Me.tbRequestFrom.Size = New System.Drawing.Size(92, 20)
        Me.tbRequestFrom.TabIndex = 19
        Me.tbRequestFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblRequest
        '
        Me.lblRequest.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRequest.Location = New System.Drawing.Point(6, 173)
        Me.lblRequest.Name = "lblRequest"
        Me.lblRequest.Size = New System.Drawing.Size(118, 24)
        Me.lblRequest.TabIndex = 45
        Me.lblRequest.Text = "NOT TRANSLATED"
        Me.lblRequest.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblReqestTo
        '
        Me.lblReqestTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblReqestTo.Location = New System.Drawing.Point(322, 173)
        Me.lblReqestTo.Name = "lblReqestTo"
        Me.lblReqestTo.Size = New System.Drawing.Size(32, 24)
        Me.lblReqestTo.TabIndex = 47
        Me.lblReqestTo.Text = "NOT TRANSLATED"
        Me.lblReqestTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbOfferTo
        '
        Me.tbOfferTo.Browse_Button = Nothing
        Me.tbOfferTo.BrowseButton = False
        Me.tbOfferTo.Cue = Nothing
        Me.tbOfferTo.EnableEmpty = False
        Me.tbOfferTo.IsOperational = False
        Me.tbOfferTo.Location = New System.Drawing.Point(354, 148)
        Me.tbOfferTo.MaxLength = 10
        Me.tbOfferTo.Name = "tbOfferTo"
        Me.tbOfferTo.NumbersOnly = True
        Me.tbOfferTo.Size = New System.Drawing.Size(92, 20)
        Me.tbOfferTo.TabIndex = 17
        Me.tbOfferTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbOfferFrom
        '
        Me.tbOfferFrom.Browse_Button = Nothing
        Me.tbOfferFrom.BrowseButton = False
        Me.tbOfferFrom.Cue = Nothing
        Me.tbOfferFrom.EnableEmpty = False
        Me.tbOfferFrom.IsOperational = False
        Me.tbOfferFrom.Location = New System.Drawing.Point(230, 148)
        Me.tbOfferFrom.MaxLength = 10
        Me.tbOfferFrom.Name = "tbOfferFrom"
        Me.tbOfferFrom.NumbersOnly = True
        Me.tbOfferFrom.Size = New System.Drawing.Size(92, 20)
        Me.tbOfferFrom.TabIndex = 16
        Me.tbOfferFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblOffer
        '
        Me.lblOffer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOffer.Location = New System.Drawing.Point(6, 145)
        Me.lblOffer.Name = "lblOffer"
        Me.lblOffer.Size = New System.Drawing.Size(118, 24)
        Me.lblOffer.TabIndex = 40
        Me.lblOffer.Text = "NOT TRANSLATED"
        Me.lblOffer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblOfferTo
        '
        Me.lblOfferTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOfferTo.Location = New System.Drawing.Point(322, 145)
        Me.lblOfferTo.Name = "lblOfferTo"
        Me.lblOfferTo.Size = New System.Drawing.Size(32, 24)
        Me.lblOfferTo.TabIndex = 42
        Me.lblOfferTo.Text = "NOT TRANSLATED"
        Me.lblOfferTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbWriteOutTo
        '
        Me.tbWriteOutTo.Browse_Button = Nothing
        Me.tbWriteOutTo.BrowseButton = False
        Me.tbWriteOutTo.Cue = Nothing
        Me.tbWriteOutTo.EnableEmpty = False
        Me.tbWriteOutTo.IsOperational = False
        Me.tbWriteOutTo.Location = New System.Drawing.Point(354, 120)
        Me.tbWriteOutTo.MaxLength = 10
        Me.tbWriteOutTo.Name = "tbWriteOutTo"
        Me.tbWriteOutTo.NumbersOnly = True
        Me.tbWriteOutTo.Size = New System.Drawing.Size(92, 20)
        Me.tbWriteOutTo.TabIndex = 14
        Me.tbWriteOutTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbWriteOutFrom
        '
        Me.tbWriteOutFrom.Browse_Button = Nothing
        Me.tbWriteOutFrom.BrowseButton = False
        Me.tbWriteOutFrom.Cue = Nothing
        Me.tbWriteOutFrom.EnableEmpty = False
        Me.tbWriteOutFrom.IsOperational = False
        Me.tbWriteOutFrom.Location = New System.Drawing.Point(230, 120)
        Me.tbWriteOutFrom.MaxLength = 10
        Me.tbWriteOutFrom.Name = "tbWriteOutFrom"
        Me.tbWriteOutFrom.NumbersOnly = True
        Me.tbWriteOutFrom.Size = New System.Drawing.Size(92, 20)
        Me.tbWriteOutFrom.TabIndex = 13
        Me.tbWriteOutFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblWriteOut
        '
        Me.lblWriteOut.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblWriteOut.Location = New System.Drawing.Point(6, 117)
        Me.lblWriteOut.Name = "lblWriteOut"
        Me.lblWriteOut.Size = New System.Drawing.Size(118, 24)
        Me.lblWriteOut.TabIndex = 20
        Me.lblWriteOut.Text = "NOT TRANSLATED"
        Me.lblWriteOut.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblWriteOutTo
        '
        Me.lblWriteOutTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblWriteOutTo.Location = New System.Drawing.Point(322, 117)
        Me.lblWriteOutTo.Name = "lblWriteOutTo"
        Me.lblWriteOutTo.Size = New System.Drawing.Size(32, 24)
        Me.lblWriteOutTo.TabIndex = 22
        Me.lblWriteOutTo.Text = "NOT TRANSLATED"
        Me.lblWriteOutTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbWasteTo
        '
        Me.tbWasteTo.Browse_Button = Nothing
        Me.tbWasteTo.BrowseButton = False
        Me.tbWasteTo.Cue = Nothing
        Me.tbWasteTo.EnableEmpty = False
        Me.tbWasteTo.IsOperational = False
        Me.tbWasteTo.Location = New System.Drawing.Point(354, 91)
        Me.tbWasteTo.MaxLength = 10
        Me.tbWasteTo.Name = "tbWasteTo"
        Me.tbWasteTo.NumbersOnly = True
        Me.tbWasteTo.Size = New System.Drawing.Size(92, 20)
        Me.tbWasteTo.TabIndex = 11
        Me.tbWasteTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbWasteFrom
        '
        Me.tbWasteFrom.Browse_Button = Nothing
        Me.tbWasteFrom.BrowseButton = False
        Me.tbWasteFrom.Cue = Nothing
        Me.tbWasteFrom.EnableEmpty = False
        Me.tbWasteFrom.IsOperational = False
        Me.tbWasteFrom.Location = New System.Drawing.Point(230, 91)
        Me.tbWasteFrom.MaxLength = 10
        Me.tbWasteFrom.Name = "tbWasteFrom"
        Me.tbWasteFrom.NumbersOnly = True
        Me.tbWasteFrom.Size = New System.Drawing.Size(92, 20)
        Me.tbWasteFrom.TabIndex = 10
        Me.tbWasteFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblWaste
        '
        Me.lblWaste.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblWaste.Location = New System.Drawing.Point(6, 88)
        Me.lblWaste.Name = "lblWaste"
        Me.lblWaste.Size = New System.Drawing.Size(118, 24)
        Me.lblWaste.TabIndex = 15
        Me.lblWaste.Text = "NOT TRANSLATED"
        Me.lblWaste.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblWasteTo
        '
        Me.lblWasteTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblWasteTo.Location = New System.Drawing.Point(322, 88)
        Me.lblWasteTo.Name = "lblWasteTo"
        Me.lblWasteTo.Size = New System.Drawing.Size(32, 24)
        Me.lblWasteTo.TabIndex = 17
        Me.lblWasteTo.Text = "NOT TRANSLATED"
        Me.lblWasteTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbTransferTo
        '
        Me.tbTransferTo.Browse_Button = Nothing
        Me.tbTransferTo.BrowseButton = False
        Me.tbTransferTo.Cue = Nothing
        Me.tbTransferTo.EnableEmpty = False
        Me.tbTransferTo.IsOperational = False
        Me.tbTransferTo.Location = New System.Drawing.Point(354, 64)
        Me.tbTransferTo.MaxLength = 10
        Me.tbTransferTo.Name = "tbTransferTo"
        Me.tbTransferTo.NumbersOnly = True
        Me.tbTransferTo.Size = New System.Drawing.Size(92, 20)
        Me.tbTransferTo.TabIndex = 8
        Me.tbTransferTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbTransferFrom
        '
        Me.tbTransferFrom.Browse_Button = Nothing
        Me.tbTransferFrom.BrowseButton = False
        Me.tbTransferFrom.Cue = Nothing
        Me.tbTransferFrom.EnableEmpty = False
        Me.tbTransferFrom.IsOperational = False
        Me.tbTransferFrom.Location = New System.Drawing.Point(230, 64)
        Me.tbTransferFrom.MaxLength = 10
        Me.tbTransferFrom.Name = "tbTransferFrom"
        Me.tbTransferFrom.NumbersOnly = True
        Me.tbTransferFrom.Size = New System.Drawing.Size(92, 20)
        Me.tbTransferFrom.TabIndex = 7
        Me.tbTransferFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTransfer
        '
        Me.lblTransfer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTransfer.Location = New System.Drawing.Point(6, 61)
        Me.lblTransfer.Name = "lblTransfer"
        Me.lblTransfer.Size = New System.Drawing.Size(118, 24)
        Me.lblTransfer.TabIndex = 10
        Me.lblTransfer.Text = "NOT TRANSLATED"
        Me.lblTransfer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTransferTo
        '
        Me.lblTransferTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTransferTo.Location = New System.Drawing.Point(322, 61)
        Me.lblTransferTo.Name = "lblTransferTo"
        Me.lblTransferTo.Size = New System.Drawing.Size(32, 24)
        Me.lblTransferTo.TabIndex = 12
        Me.lblTransferTo.Text = "NOT TRANSLATED"
        Me.lblTransferTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbSaleTo
        '
        Me.tbSaleTo.Browse_Button = Nothing
        Me.tbSaleTo.BrowseButton = False
        Me.tbSaleTo.Cue = Nothing
        Me.tbSaleTo.EnableEmpty = False
        Me.tbSaleTo.IsOperational = False
        Me.tbSaleTo.Location = New System.Drawing.Point(354, 8)
        Me.tbSaleTo.MaxLength = 10
        Me.tbSaleTo.Name = "tbSaleTo"
        Me.tbSaleTo.NumbersOnly = True
        Me.tbSaleTo.Size = New System.Drawing.Size(92, 20)
        Me.tbSaleTo.TabIndex = 2
        Me.tbSaleTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbSaleFrom
        '
        Me.tbSaleFrom.Browse_Button = Nothing
        Me.tbSaleFrom.BrowseButton = False
        Me.tbSaleFrom.Cue = Nothing
        Me.tbSaleFrom.EnableEmpty = False
        Me.tbSaleFrom.IsOperational = False
        Me.tbSaleFrom.Location = New System.Drawing.Point(230, 8)
        Me.tbSaleFrom.MaxLength = 10
        Me.tbSaleFrom.Name = "tbSaleFrom"
        Me.tbSaleFrom.NumbersOnly = True
        Me.tbSaleFrom.Size = New System.Drawing.Size(92, 20)
        Me.tbSaleFrom.TabIndex = 1
        Me.tbSaleFrom.Text = "1234567890"
        Me.tbSaleFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSale
        '
        Me.lblSale.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSale.Location = New System.Drawing.Point(6, 6)
        Me.lblSale.Name = "lblSale"
        Me.lblSale.Size = New System.Drawing.Size(118, 24)
        Me.lblSale.TabIndex = 5
        Me.lblSale.Text = "NOT TRANSLATED"
        Me.lblSale.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSaleTo
        '
        Me.lblSaleTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSaleTo.Location = New System.Drawing.Point(322, 6)
        Me.lblSaleTo.Name = "lblSaleTo"
        Me.lblSaleTo.Size = New System.Drawing.Size(32, 24)
        Me.lblSaleTo.TabIndex = 7
        Me.lblSaleTo.Text = "NOT TRANSLATED"
        Me.lblSaleTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbDeliveryTo
        '
        Me.tbDeliveryTo.Browse_Button = Nothing
        Me.tbDeliveryTo.BrowseButton = False
        Me.tbDeliveryTo.Cue = Nothing
        Me.tbDeliveryTo.EnableEmpty = False
        Me.tbDeliveryTo.IsOperational = False
        Me.tbDeliveryTo.Location = New System.Drawing.Point(354, 36)
        Me.tbDeliveryTo.MaxLength = 10
        Me.tbDeliveryTo.Name = "tbDeliveryTo"
        Me.tbDeliveryTo.NumbersOnly = True
        Me.tbDeliveryTo.Size = New System.Drawing.Size(92, 20)
        Me.tbDeliveryTo.TabIndex = 5
        Me.tbDeliveryTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbDeliveryFrom
        '
        Me.tbDeliveryFrom.Browse_Button = Nothing
        Me.tbDeliveryFrom.BrowseButton = False
        Me.tbDeliveryFrom.Cue = Nothing
        Me.tbDeliveryFrom.EnableEmpty = False
        Me.tbDeliveryFrom.IsOperational = False
        Me.tbDeliveryFrom.Location = New System.Drawing.Point(230, 36)
        Me.tbDeliveryFrom.MaxLength = 10
        Me.tbDeliveryFrom.Name = "tbDeliveryFrom"
        Me.tbDeliveryFrom.NumbersOnly = True
        Me.tbDeliveryFrom.Size = New System.Drawing.Size(92, 20)
        Me.tbDeliveryFrom.TabIndex = 4
        Me.tbDeliveryFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblDelivery
        '
        Me.lblDelivery.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDelivery.Location = New System.Drawing.Point(6, 33)
        Me.lblDelivery.Name = "lblDelivery"
        Me.lblDelivery.Size = New System.Drawing.Size(118, 24)
        Me.lblDelivery.TabIndex = 0
        Me.lblDelivery.Text = "NOT TRANSLATED"
        Me.lblDelivery.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDeliveryTo
        '
        Me.lblDeliveryTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDeliveryTo.Location = New System.Drawing.Point(322, 33)
        Me.lblDeliveryTo.Name = "lblDeliveryTo"
        Me.lblDeliveryTo.Size = New System.Drawing.Size(32, 24)
        Me.lblDeliveryTo.TabIndex = 2
        Me.lblDeliveryTo.Text = "NOT TRANSLATED"
        Me.lblDeliveryTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbProformDocorDate
        '
        Me.cmbProformDocorDate.BackColor = System.Drawing.Color.White
        Me.cmbProformDocorDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProformDocorDate.ForeColor = System.Drawing.Color.Black
        Me.cmbProformDocorDate.ItemHeight = 13
        Me.cmbProformDocorDate.Location = New System.Drawing.Point(130, 204)
        Me.cmbProformDocorDate.MaxDropDownItems = 10
        Me.cmbProformDocorDate.Name = "cmbProformDocorDate"
        Me.cmbProformDocorDate.Size = New System.Drawing.Size(92, 21)
        Me.cmbProformDocorDate.TabIndex = 21
        '
        'cmbRequestDocorDate
        '
        Me.cmbRequestDocorDate.BackColor = System.Drawing.Color.White
        Me.cmbRequestDocorDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRequestDocorDate.ForeColor = System.Drawing.Color.Black
        Me.cmbRequestDocorDate.ItemHeight = 13
        Me.cmbRequestDocorDate.Location = New System.Drawing.Point(130, 176)
        Me.cmbRequestDocorDate.MaxDropDownItems = 10
        Me.cmbRequestDocorDate.Name = "cmbRequestDocorDate"
        Me.cmbRequestDocorDate.Size = New System.Drawing.Size(92, 21)
        Me.cmbRequestDocorDate.TabIndex = 18
        '
        'cmbOfferDocorDate
        '
        Me.cmbOfferDocorDate.BackColor = System.Drawing.Color.White
        Me.cmbOfferDocorDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOfferDocorDate.ForeColor = System.Drawing.Color.Black
        Me.cmbOfferDocorDate.ItemHeight = 13
        Me.cmbOfferDocorDate.Location = New System.Drawing.Point(130, 148)
        Me.cmbOfferDocorDate.MaxDropDownItems = 10
        Me.cmbOfferDocorDate.Name = "cmbOfferDocorDate"
        Me.cmbOfferDocorDate.Size = New System.Drawing.Size(92, 21)
        Me.cmbOfferDocorDate.TabIndex = 15
        '
        'cmbWriteOutDocorDate
        '
        Me.cmbWriteOutDocorDate.BackColor = System.Drawing.Color.White
        Me.cmbWriteOutDocorDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWriteOutDocorDate.ForeColor = System.Drawing.Color.Black
        Me.cmbWriteOutDocorDate.ItemHeight = 13
        Me.cmbWriteOutDocorDate.Location = New System.Drawing.Point(130, 120)
        Me.cmbWriteOutDocorDate.MaxDropDownItems = 10
        Me.cmbWriteOutDocorDate.Name = "cmbWriteOutDocorDate"
        Me.cmbWriteOutDocorDate.Size = New System.Drawing.Size(92, 21)
        Me.cmbWriteOutDocorDate.TabIndex = 12
        '
        'cmbWasteDocorDate
        '
        Me.cmbWasteDocorDate.BackColor = System.Drawing.Color.White
        Me.cmbWasteDocorDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWasteDocorDate.ForeColor = System.Drawing.Color.Black
        Me.cmbWasteDocorDate.ItemHeight = 13
        Me.cmbWasteDocorDate.Location = New System.Drawing.Point(130, 91)
        Me.cmbWasteDocorDate.MaxDropDownItems = 10
        Me.cmbWasteDocorDate.Name = "cmbWasteDocorDate"
        Me.cmbWasteDocorDate.Size = New System.Drawing.Size(92, 21)
        Me.cmbWasteDocorDate.TabIndex = 9
        '
        'cmbTransferDocorDate
        '
        Me.cmbTransferDocorDate.BackColor = System.Drawing.Color.White
        Me.cmbTransferDocorDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTransferDocorDate.ForeColor = System.Drawing.Color.Black
        Me.cmbTransferDocorDate.ItemHeight = 13
        Me.cmbTransferDocorDate.Location = New System.Drawing.Point(130, 64)
        Me.cmbTransferDocorDate.MaxDropDownItems = 10
        Me.cmbTransferDocorDate.Name = "cmbTransferDocorDate"
        Me.cmbTransferDocorDate.Size = New System.Drawing.Size(92, 21)
        Me.cmbTransferDocorDate.TabIndex = 6
        '
        'cmbSaleDocorDate
        '
        Me.cmbSaleDocorDate.BackColor = System.Drawing.Color.White
        Me.cmbSaleDocorDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSaleDocorDate.ForeColor = System.Drawing.Color.Black
        Me.cmbSaleDocorDate.ItemHeight = 13
        Me.cmbSaleDocorDate.Location = New System.Drawing.Point(130, 8)
        Me.cmbSaleDocorDate.MaxDropDownItems = 10
        Me.cmbSaleDocorDate.Name = "cmbSaleDocorDate"
        Me.cmbSaleDocorDate.Size = New System.Drawing.Size(92, 21)
        Me.cmbSaleDocorDate.TabIndex = 0
        '
        'cmbDeliveryDocorDate
        '
        Me.cmbDeliveryDocorDate.BackColor = System.Drawing.Color.White
        Me.cmbDeliveryDocorDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDeliveryDocorDate.ForeColor = System.Drawing.Color.Black
        Me.cmbDeliveryDocorDate.ItemHeight = 13
        Me.cmbDeliveryDocorDate.Location = New System.Drawing.Point(130, 36)
        Me.cmbDeliveryDocorDate.MaxDropDownItems = 10
        Me.cmbDeliveryDocorDate.Name = "cmbDeliveryDocorDate"
        Me.cmbDeliveryDocorDate.Size = New System.Drawing.Size(92, 21)
        Me.cmbDeliveryDocorDate.TabIndex = 3
        '
        'cmbRefundDocOrDate
        '
        Me.cmbRefundDocOrDate.BackColor = System.Drawing.Color.White
        Me.cmbRefundDocOrDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRefundDocOrDate.ForeColor = System.Drawing.Color.Black
        Me.cmbRefundDocOrDate.ItemHeight = 13
        Me.cmbRefundDocOrDate.Location = New System.Drawing.Point(130, 232)
        Me.cmbRefundDocOrDate.Name = "cmbRefundDocOrDate"
        Me.cmbRefundDocOrDate.Size = New System.Drawing.Size(92, 21)
        Me.cmbRefundDocOrDate.TabIndex = 24
        '
        'chbTransferInvoices
        '
        Me.chbTransferInvoices.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbTransferInvoices.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbTransferInvoices.Location = New System.Drawing.Point(11, 335)
        Me.chbTransferInvoices.Name = "chbTransferInvoices"
        Me.chbTransferInvoices.Size = New System.Drawing.Size(321, 18)
        Me.chbTransferInvoices.TabIndex = 55
        Me.chbTransferInvoices.Text = "NOT TRANSLATED"
        '
        'chbOperationsAsDeliveries
        '
        Me.chbOperationsAsDeliveries.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbOperationsAsDeliveries.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbOperationsAsDeliveries.Location = New System.Drawing.Point(11, 315)
        Me.chbOperationsAsDeliveries.Name = "chbOperationsAsDeliveries"
        Me.chbOperationsAsDeliveries.Size = New System.Drawing.Size(321, 18)
        Me.chbOperationsAsDeliveries.TabIndex = 54
        Me.chbOperationsAsDeliveries.Text = "NOT TRANSLATED"
        '
        'chbCopyToRemovable
        '
        Me.chbCopyToRemovable.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbCopyToRemovable.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbCopyToRemovable.Location = New System.Drawing.Point(11, 295)
        Me.chbCopyToRemovable.Name = "chbCopyToRemovable"
        Me.chbCopyToRemovable.Size = New System.Drawing.Size(321, 18)
        Me.chbCopyToRemovable.TabIndex = 53
        Me.chbCopyToRemovable.Text = "NOT TRANSLATED"
        '
        'tbpMelsatix1
        '
        Me.tbpMelsatix1.BackColor = System.Drawing.SystemColors.Control
        Me.tbpMelsatix1.Controls.Add(Me.grpImportMelsatix)
        Me.tbpMelsatix1.Controls.Add(Me.btnSettingsMelsatix)
        Me.tbpMelsatix1.Controls.Add(Me.grpExportMelsatix)
        Me.tbpMelsatix1.Controls.Add(Me.lblProgressStatusMelsatix)
        Me.tbpMelsatix1.Location = New System.Drawing.Point(4, 5)
        Me.tbpMelsatix1.Name = "tbpMelsatix1"
        Me.tbpMelsatix1.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpMelsatix1.Size = New System.Drawing.Size(454, 379)
        Me.tbpMelsatix1.TabIndex = 4
        '
        'grpImportMelsatix
        '
        Me.grpImportMelsatix.BackColor = System.Drawing.SystemColors.Control
        Me.grpImportMelsatix.Controls.Add(Me.lblCompanyMelsatix)
        Me.grpImportMelsatix.Controls.Add(Me.lblImportFromMelsatixDescription)
        Me.grpImportMelsatix.Controls.Add(Me.cmbCompanyMelsatix)
        Me.grpImportMelsatix.Controls.Add(Me.btnImportFromMelsatix)
        Me.grpImportMelsatix.Location = New System.Drawing.Point(10, 6)
        Me.grpImportMelsatix.Name = "grpImportMelsatix"
        Me.grpImportMelsatix.Size = New System.Drawing.Size(436, 90)
        Me.grpImportMelsatix.TabIndex = 3
        Me.grpImportMelsatix.TabStop = False
        Me.grpImportMelsatix.Text = "Импорт"
        '
        'lblCompanyMelsatix
        '
        Me.lblCompanyMelsatix.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCompanyMelsatix.Location = New System.Drawing.Point(8, 58)
        Me.lblCompanyMelsatix.Name = "lblCompanyMelsatix"
        Me.lblCompanyMelsatix.Size = New System.Drawing.Size(124, 24)
        Me.lblCompanyMelsatix.TabIndex = 65
        Me.lblCompanyMelsatix.Text = "NOT TRANSLATED"
        Me.lblCompanyMelsatix.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblImportFromMelsatixDescription
        '
        Me.lblImportFromMelsatixDescription.Location = New System.Drawing.Point(8, 20)
        Me.lblImportFromMelsatixDescription.Name = "lblImportFromMelsatixDescription"
        Me.lblImportFromMelsatixDescription.Size = New System.Drawing.Size(423, 26)
        Me.lblImportFromMelsatixDescription.TabIndex = 0
        Me.lblImportFromMelsatixDescription.Text = "NOT TRANSLATED"
        '
        'cmbCompanyMelsatix
        '
        Me.cmbCompanyMelsatix.BackColor = System.Drawing.Color.White
        Me.cmbCompanyMelsatix.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCompanyMelsatix.ForeColor = System.Drawing.Color.Black
        Me.cmbCompanyMelsatix.ItemHeight = 13
        Me.cmbCompanyMelsatix.Location = New System.Drawing.Point(134, 60)
        Me.cmbCompanyMelsatix.MaxDropDownItems = 10
        Me.cmbCompanyMelsatix.Name = "cmbCompanyMelsatix"
        Me.cmbCompanyMelsatix.Size = New System.Drawing.Size(198, 21)
        Me.cmbCompanyMelsatix.TabIndex = 64
        '
        'btnImportFromMelsatix
        '
        Me.btnImportFromMelsatix.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnImportFromMelsatix.IsComboButton = False
        Me.btnImportFromMelsatix.Location = New System.Drawing.Point(351, 60)
        Me.btnImportFromMelsatix.Name = "btnImportFromMelsatix"
        Me.btnImportFromMelsatix.Size = New System.Drawing.Size(80, 24)
        Me.btnImportFromMelsatix.TabIndex = 0
        Me.btnImportFromMelsatix.Text = "NOT TRANSLATED"
        '
        'btnSettingsMelsatix
        '
        Me.btnSettingsMelsatix.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSettingsMelsatix.IsComboButton = False
        Me.btnSettingsMelsatix.Location = New System.Drawing.Point(338, 311)
        Me.btnSettingsMelsatix.Name = "btnSettingsMelsatix"
        Me.btnSettingsMelsatix.Size = New System.Drawing.Size(108, 24)
        Me.btnSettingsMelsatix.TabIndex = 0
        Me.btnSettingsMelsatix.Text = "NOT TRANSLATED"
        '
        'grpExportMelsatix
        '
        Me.grpExportMelsatix.BackColor = System.Drawing.SystemColors.Control
        Me.grpExportMelsatix.Controls.Add(Me.lblExportToMelsatixDescription)
        Me.grpExportMelsatix.Controls.Add(Me.btnExportToMelsatix)
        Me.grpExportMelsatix.Location = New System.Drawing.Point(10, 106)
        Me.grpExportMelsatix.Name = "grpExportMelsatix"
        Me.grpExportMelsatix.Size = New System.Drawing.Size(436, 90)
        Me.grpExportMelsatix.TabIndex = 4
        Me.grpExportMelsatix.TabStop = False
        Me.grpExportMelsatix.Text = "Експорт"
        '
        'lblExportToMelsatixDescription
        '
        Me.lblExportToMelsatixDescription.Location = New System.Drawing.Point(8, 20)
        Me.lblExportToMelsatixDescription.Name = "lblExportToMelsatixDescription"
        Me.lblExportToMelsatixDescription.Size = New System.Drawing.Size(423, 26)
        Me.lblExportToMelsatixDescription.TabIndex = 0
        Me.lblExportToMelsatixDescription.Text = "NOT TRANSLATED"
        '
        'btnExportToMelsatix
        '
        Me.btnExportToMelsatix.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnExportToMelsatix.IsComboButton = False
        Me.btnExportToMelsatix.Location = New System.Drawing.Point(351, 60)
        Me.btnExportToMelsatix.Name = "btnExportToMelsatix"
        Me.btnExportToMelsatix.Size = New System.Drawing.Size(80, 24)
        Me.btnExportToMelsatix.TabIndex = 0
        Me.btnExportToMelsatix.Text = "NOT TRANSLATED"
        '
        'lblProgressStatusMelsatix
        '
        Me.lblProgressStatusMelsatix.AutoSize = True
        Me.lblProgressStatusMelsatix.Location = New System.Drawing.Point(11, 295)
        Me.lblProgressStatusMelsatix.Name = "lblProgressStatusMelsatix"
        Me.lblProgressStatusMelsatix.Size = New System.Drawing.Size(105, 13)
        Me.lblProgressStatusMelsatix.TabIndex = 5
        Me.lblProgressStatusMelsatix.Text = "NOT TRANSLATED"
        '
        'tbpExportInvoices1
        '
        Me.tbpExportInvoices1.Controls.Add(Me.btnOKtbpExportInvoices1)
        Me.tbpExportInvoices1.Controls.Add(Me.btnDailyExportInvoices)
        Me.tbpExportInvoices1.Controls.Add(Me.tbDebitNoteTo)
        Me.tbpExportInvoices1.Controls.Add(Me.tbDebitNoteFrom)
        Me.tbpExportInvoices1.Controls.Add(Me.lblDebitNote)
        Me.tbpExportInvoices1.Controls.Add(Me.tbCreditNoteTo)
        Me.tbpExportInvoices1.Controls.Add(Me.tbCreditNoteFrom)
        Me.tbpExportInvoices1.Controls.Add(Me.lblCreditNote)
        Me.tbpExportInvoices1.Controls.Add(Me.tbSaleInvoiceTo)
        Me.tbpExportInvoices1.Controls.Add(Me.tbSaleInvoiceFrom)
        Me.tbpExportInvoices1.Controls.Add(Me.lblSaleInvoice)
        Me.tbpExportInvoices1.Controls.Add(Me.tbDeliveryInvoiceTo)
        Me.tbpExportInvoices1.Controls.Add(Me.tbDeliveryInvoiceFrom)
        Me.tbpExportInvoices1.Controls.Add(Me.lblDeliveryInvoice)
        Me.tbpExportInvoices1.Controls.Add(Me.cmbDebitNoteDocOrDate)
        Me.tbpExportInvoices1.Controls.Add(Me.cmbCreditNoteDocOrDate)
        Me.tbpExportInvoices1.Controls.Add(Me.cmbSaleInvoiceDocOrDate)
        Me.tbpExportInvoices1.Controls.Add(Me.cmbDeliveryInvoiceDocOrDate)
        Me.tbpExportInvoices1.Controls.Add(Me.lblSaleInvoiceTo)
        Me.tbpExportInvoices1.Controls.Add(Me.lblDebitNoteTo)
        Me.tbpExportInvoices1.Controls.Add(Me.lblCreditNoteTo)
        Me.tbpExportInvoices1.Controls.Add(Me.lblDeliveryInvoiceTo)
        Me.tbpExportInvoices1.Controls.Add(Me.chbCopyToRemovableInvoice)
        Me.tbpExportInvoices1.Location = New System.Drawing.Point(4, 5)
        Me.tbpExportInvoices1.Name = "tbpExportInvoices1"
        Me.tbpExportInvoices1.Size = New System.Drawing.Size(454, 379)
        Me.tbpExportInvoices1.TabIndex = 2
        '
        'btnOKtbpExportInvoices1
        '
        Me.btnOKtbpExportInvoices1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOKtbpExportInvoices1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOKtbpExportInvoices1.IsComboButton = False
        Me.btnOKtbpExportInvoices1.Location = New System.Drawing.Point(371, 351)
        Me.btnOKtbpExportInvoices1.Name = "btnOKtbpExportInvoices1"
        Me.btnOKtbpExportInvoices1.Size = New System.Drawing.Size(75, 24)
        Me.btnOKtbpExportInvoices1.TabIndex = 76
        Me.btnOKtbpExportInvoices1.Text = "NOT TRANSLATED"
        '
        'btnDailyExportInvoices
        '
        Me.btnDailyExportInvoices.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDailyExportInvoices.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDailyExportInvoices.IsComboButton = False
        Me.btnDailyExportInvoices.Location = New System.Drawing.Point(332, 310)
        Me.btnDailyExportInvoices.Name = "btnDailyExportInvoices"
        Me.btnDailyExportInvoices.Size = New System.Drawing.Size(108, 24)
        Me.btnDailyExportInvoices.TabIndex = 70
        Me.btnDailyExportInvoices.Text = "NOT TRANSLATED"
        '
        'tbDebitNoteTo
        '
        Me.tbDebitNoteTo.Browse_Button = Nothing
        Me.tbDebitNoteTo.BrowseButton = False
        Me.tbDebitNoteTo.Cue = Nothing
        Me.tbDebitNoteTo.EnableEmpty = False
        Me.tbDebitNoteTo.IsOperational = False
        Me.tbDebitNoteTo.Location = New System.Drawing.Point(354, 176)
        Me.tbDebitNoteTo.MaxLength = 10
        Me.tbDebitNoteTo.Name = "tbDebitNoteTo"
        Me.tbDebitNoteTo.NumbersOnly = True
        Me.tbDebitNoteTo.Size = New System.Drawing.Size(92, 20)
        Me.tbDebitNoteTo.TabIndex = 68
        Me.tbDebitNoteTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbDebitNoteFrom
        '
        Me.tbDebitNoteFrom.Browse_Button = Nothing
        Me.tbDebitNoteFrom.BrowseButton = False
        Me.tbDebitNoteFrom.Cue = Nothing
        Me.tbDebitNoteFrom.EnableEmpty = False
        Me.tbDebitNoteFrom.IsOperational = False
        Me.tbDebitNoteFrom.Location = New System.Drawing.Point(230, 176)
        Me.tbDebitNoteFrom.MaxLength = 10
        Me.tbDebitNoteFrom.Name = "tbDebitNoteFrom"
        Me.tbDebitNoteFrom.NumbersOnly = True
        Me.tbDebitNoteFrom.Size = New System.Drawing.Size(92, 20)
        Me.tbDebitNoteFrom.TabIndex = 67
        Me.tbDebitNoteFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblDebitNote
        '
        Me.lblDebitNote.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDebitNote.Location = New System.Drawing.Point(6, 173)
        Me.lblDebitNote.Name = "lblDebitNote"
        Me.lblDebitNote.Size = New System.Drawing.Size(124, 24)
        Me.lblDebitNote.TabIndex = 71
        Me.lblDebitNote.Text = "NOT TRANSLATED"
        Me.lblDebitNote.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbCreditNoteTo
        '
        Me.tbCreditNoteTo.Browse_Button = Nothing
        Me.tbCreditNoteTo.BrowseButton = False
        Me.tbCreditNoteTo.Cue = Nothing
        Me.tbCreditNoteTo.EnableEmpty = False
        Me.tbCreditNoteTo.IsOperational = False
        Me.tbCreditNoteTo.Location = New System.Drawing.Point(354, 148)
        Me.tbCreditNoteTo.MaxLength = 10
        Me.tbCreditNoteTo.Name = "tbCreditNoteTo"
        Me.tbCreditNoteTo.NumbersOnly = True
        Me.tbCreditNoteTo.Size = New System.Drawing.Size(92, 20)
        Me.tbCreditNoteTo.TabIndex = 65
        Me.tbCreditNoteTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbCreditNoteFrom
        '
        Me.tbCreditNoteFrom.Browse_Button = Nothing
        Me.tbCreditNoteFrom.BrowseButton = False
        Me.tbCreditNoteFrom.Cue = Nothing
        Me.tbCreditNoteFrom.EnableEmpty = False
        Me.tbCreditNoteFrom.IsOperational = False
        Me.tbCreditNoteFrom.Location = New System.Drawing.Point(230, 148)
        Me.tbCreditNoteFrom.MaxLength = 10
        Me.tbCreditNoteFrom.Name = "tbCreditNoteFrom"
        Me.tbCreditNoteFrom.NumbersOnly = True
        Me.tbCreditNoteFrom.Size = New System.Drawing.Size(92, 20)
        Me.tbCreditNoteFrom.TabIndex = 64
        Me.tbCreditNoteFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblCreditNote
        '
        Me.lblCreditNote.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCreditNote.Location = New System.Drawing.Point(6, 145)
        Me.lblCreditNote.Name = "lblCreditNote"
        Me.lblCreditNote.Size = New System.Drawing.Size(124, 24)
        Me.lblCreditNote.TabIndex = 69
        Me.lblCreditNote.Text = "NOT TRANSLATED"
        Me.lblCreditNote.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbSaleInvoiceTo
        '
        Me.tbSaleInvoiceTo.Browse_Button = Nothing
        Me.tbSaleInvoiceTo.BrowseButton = False
        Me.tbSaleInvoiceTo.Cue = Nothing
        Me.tbSaleInvoiceTo.EnableEmpty = False
        Me.tbSaleInvoiceTo.IsOperational = False
        Me.tbSaleInvoiceTo.Location = New System.Drawing.Point(354, 91)
        Me.tbSaleInvoiceTo.MaxLength = 10
        Me.tbSaleInvoiceTo.Name = "tbSaleInvoiceTo"
        Me.tbSaleInvoiceTo.NumbersOnly = True
        Me.tbSaleInvoiceTo.Size = New System.Drawing.Size(92, 20)
        Me.tbSaleInvoiceTo.TabIndex = 59
        Me.tbSaleInvoiceTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbSaleInvoiceFrom
        '
        Me.tbSaleInvoiceFrom.Browse_Button = Nothing
        Me.tbSaleInvoiceFrom.BrowseButton = False
        Me.tbSaleInvoiceFrom.Cue = Nothing
        Me.tbSaleInvoiceFrom.EnableEmpty = False
        Me.tbSaleInvoiceFrom.IsOperational = False
        Me.tbSaleInvoiceFrom.Location = New System.Drawing.Point(230, 91)
        Me.tbSaleInvoiceFrom.MaxLength = 10
        Me.tbSaleInvoiceFrom.Name = "tbSaleInvoiceFrom"
        Me.tbSaleInvoiceFrom.NumbersOnly = True
        Me.tbSaleInvoiceFrom.Size = New System.Drawing.Size(92, 20)
        Me.tbSaleInvoiceFrom.TabIndex = 58
        Me.tbSaleInvoiceFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSaleInvoice
        '
        Me.lblSaleInvoice.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSaleInvoice.Location = New System.Drawing.Point(6, 88)
        Me.lblSaleInvoice.Name = "lblSaleInvoice"
        Me.lblSaleInvoice.Size = New System.Drawing.Size(124, 24)
        Me.lblSaleInvoice.TabIndex = 63
        Me.lblSaleInvoice.Text = "NOT TRANSLATED"
        Me.lblSaleInvoice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbDeliveryInvoiceTo
        '
        Me.tbDeliveryInvoiceTo.Browse_Button = Nothing
        Me.tbDeliveryInvoiceTo.BrowseButton = False
        Me.tbDeliveryInvoiceTo.Cue = Nothing
        Me.tbDeliveryInvoiceTo.EnableEmpty = False
        Me.tbDeliveryInvoiceTo.IsOperational = False
        Me.tbDeliveryInvoiceTo.Location = New System.Drawing.Point(354, 120)
        Me.tbDeliveryInvoiceTo.MaxLength = 10
        Me.tbDeliveryInvoiceTo.Name = "tbDeliveryInvoiceTo"
        Me.tbDeliveryInvoiceTo.NumbersOnly = True
        Me.tbDeliveryInvoiceTo.Size = New System.Drawing.Size(92, 20)
        Me.tbDeliveryInvoiceTo.TabIndex = 62
        Me.tbDeliveryInvoiceTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbDeliveryInvoiceFrom
        '
        Me.tbDeliveryInvoiceFrom.Browse_Button = Nothing
        Me.tbDeliveryInvoiceFrom.BrowseButton = False
        Me.tbDeliveryInvoiceFrom.Cue = Nothing
        Me.tbDeliveryInvoiceFrom.EnableEmpty = False
        Me.tbDeliveryInvoiceFrom.IsOperational = False
        Me.tbDeliveryInvoiceFrom.Location = New System.Drawing.Point(230, 120)
        Me.tbDeliveryInvoiceFrom.MaxLength = 10
        Me.tbDeliveryInvoiceFrom.Name = "tbDeliveryInvoiceFrom"
        Me.tbDeliveryInvoiceFrom.NumbersOnly = True
        Me.tbDeliveryInvoiceFrom.Size = New System.Drawing.Size(92, 20)
        Me.tbDeliveryInvoiceFrom.TabIndex = 61
        Me.tbDeliveryInvoiceFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblDeliveryInvoice
        '
        Me.lblDeliveryInvoice.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDeliveryInvoice.Location = New System.Drawing.Point(6, 117)
        Me.lblDeliveryInvoice.Name = "lblDeliveryInvoice"
        Me.lblDeliveryInvoice.Size = New System.Drawing.Size(124, 24)
        Me.lblDeliveryInvoice.TabIndex = 56
        Me.lblDeliveryInvoice.Text = "NOT TRANSLATED"
        Me.lblDeliveryInvoice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbDebitNoteDocOrDate
        '
        Me.cmbDebitNoteDocOrDate.BackColor = System.Drawing.Color.White
        Me.cmbDebitNoteDocOrDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDebitNoteDocOrDate.ForeColor = System.Drawing.Color.Black
        Me.cmbDebitNoteDocOrDate.ItemHeight = 13
        Me.cmbDebitNoteDocOrDate.Location = New System.Drawing.Point(130, 176)
        Me.cmbDebitNoteDocOrDate.MaxDropDownItems = 10
        Me.cmbDebitNoteDocOrDate.Name = "cmbDebitNoteDocOrDate"
        Me.cmbDebitNoteDocOrDate.Size = New System.Drawing.Size(92, 21)
        Me.cmbDebitNoteDocOrDate.TabIndex = 66
        '
        'cmbCreditNoteDocOrDate
        '
        Me.cmbCreditNoteDocOrDate.BackColor = System.Drawing.Color.White
        Me.cmbCreditNoteDocOrDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCreditNoteDocOrDate.ForeColor = System.Drawing.Color.Black
        Me.cmbCreditNoteDocOrDate.ItemHeight = 13
        Me.cmbCreditNoteDocOrDate.Location = New System.Drawing.Point(130, 148)
        Me.cmbCreditNoteDocOrDate.MaxDropDownItems = 10
        Me.cmbCreditNoteDocOrDate.Name = "cmbCreditNoteDocOrDate"
        Me.cmbCreditNoteDocOrDate.Size = New System.Drawing.Size(92, 21)
        Me.cmbCreditNoteDocOrDate.TabIndex = 63
        '
        'cmbSaleInvoiceDocOrDate
        '
        Me.cmbSaleInvoiceDocOrDate.BackColor = System.Drawing.Color.White
        Me.cmbSaleInvoiceDocOrDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSaleInvoiceDocOrDate.ForeColor = System.Drawing.Color.Black
        Me.cmbSaleInvoiceDocOrDate.ItemHeight = 13
        Me.cmbSaleInvoiceDocOrDate.Location = New System.Drawing.Point(130, 91)
        Me.cmbSaleInvoiceDocOrDate.MaxDropDownItems = 10
        Me.cmbSaleInvoiceDocOrDate.Name = "cmbSaleInvoiceDocOrDate"
        Me.cmbSaleInvoiceDocOrDate.Size = New System.Drawing.Size(92, 21)
        Me.cmbSaleInvoiceDocOrDate.TabIndex = 57
        '
        'cmbDeliveryInvoiceDocOrDate
        '
        Me.cmbDeliveryInvoiceDocOrDate.BackColor = System.Drawing.Color.White
        Me.cmbDeliveryInvoiceDocOrDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDeliveryInvoiceDocOrDate.ForeColor = System.Drawing.Color.Black
        Me.cmbDeliveryInvoiceDocOrDate.ItemHeight = 13
        Me.cmbDeliveryInvoiceDocOrDate.Location = New System.Drawing.Point(130, 120)
        Me.cmbDeliveryInvoiceDocOrDate.MaxDropDownItems = 10
        Me.cmbDeliveryInvoiceDocOrDate.Name = "cmbDeliveryInvoiceDocOrDate"
        Me.cmbDeliveryInvoiceDocOrDate.Size = New System.Drawing.Size(92, 21)
        Me.cmbDeliveryInvoiceDocOrDate.TabIndex = 60
        '
        'lblSaleInvoiceTo
        '
        Me.lblSaleInvoiceTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSaleInvoiceTo.Location = New System.Drawing.Point(322, 88)
        Me.lblSaleInvoiceTo.Name = "lblSaleInvoiceTo"
        Me.lblSaleInvoiceTo.Size = New System.Drawing.Size(32, 24)
        Me.lblSaleInvoiceTo.TabIndex = 73
        Me.lblSaleInvoiceTo.Text = "NOT TRANSLATED"
        Me.lblSaleInvoiceTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDebitNoteTo
        '
        Me.lblDebitNoteTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDebitNoteTo.Location = New System.Drawing.Point(322, 173)
        Me.lblDebitNoteTo.Name = "lblDebitNoteTo"
        Me.lblDebitNoteTo.Size = New System.Drawing.Size(32, 24)
        Me.lblDebitNoteTo.TabIndex = 75
        Me.lblDebitNoteTo.Text = "NOT TRANSLATED"
        Me.lblDebitNoteTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCreditNoteTo
        '
        Me.lblCreditNoteTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCreditNoteTo.Location = New System.Drawing.Point(322, 145)
        Me.lblCreditNoteTo.Name = "lblCreditNoteTo"
        Me.lblCreditNoteTo.Size = New System.Drawing.Size(32, 24)
        Me.lblCreditNoteTo.TabIndex = 74
        Me.lblCreditNoteTo.Text = "NOT TRANSLATED"
        Me.lblCreditNoteTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDeliveryInvoiceTo
        '
        Me.lblDeliveryInvoiceTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDeliveryInvoiceTo.Location = New System.Drawing.Point(322, 117)
        Me.lblDeliveryInvoiceTo.Name = "lblDeliveryInvoiceTo"
        Me.lblDeliveryInvoiceTo.Size = New System.Drawing.Size(32, 24)
        Me.lblDeliveryInvoiceTo.TabIndex = 72
        Me.lblDeliveryInvoiceTo.Text = "NOT TRANSLATED"
        Me.lblDeliveryInvoiceTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chbCopyToRemovableInvoice
        '
        Me.chbCopyToRemovableInvoice.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbCopyToRemovableInvoice.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbCopyToRemovableInvoice.Location = New System.Drawing.Point(11, 295)
        Me.chbCopyToRemovableInvoice.Name = "chbCopyToRemovableInvoice"
        Me.chbCopyToRemovableInvoice.Size = New System.Drawing.Size(321, 18)
        Me.chbCopyToRemovableInvoice.TabIndex = 69
        Me.chbCopyToRemovableInvoice.Text = "NOT TRANSLATED"
        '
        'tbpMWPLightExchange1
        '
        Me.tbpMWPLightExchange1.Controls.Add(Me.btnOKtbpMWPLightExchange1)
        Me.tbpMWPLightExchange1.Controls.Add(Me.grpMWPImport)
        Me.tbpMWPLightExchange1.Controls.Add(Me.lblProgressStatus)
        Me.tbpMWPLightExchange1.Location = New System.Drawing.Point(4, 5)
        Me.tbpMWPLightExchange1.Name = "tbpMWPLightExchange1"
        Me.tbpMWPLightExchange1.Size = New System.Drawing.Size(454, 379)
        Me.tbpMWPLightExchange1.TabIndex = 3
        '
        'btnOKtbpMWPLightExchange1
        '
        Me.btnOKtbpMWPLightExchange1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOKtbpMWPLightExchange1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOKtbpMWPLightExchange1.IsComboButton = False
        Me.btnOKtbpMWPLightExchange1.Location = New System.Drawing.Point(371, 351)
        Me.btnOKtbpMWPLightExchange1.Name = "btnOKtbpMWPLightExchange1"
        Me.btnOKtbpMWPLightExchange1.Size = New System.Drawing.Size(75, 24)
        Me.btnOKtbpMWPLightExchange1.TabIndex = 63
        Me.btnOKtbpMWPLightExchange1.Text = "NOT TRANSLATED"
        '
        'grpMWPImport
        '
        Me.grpMWPImport.BackColor = System.Drawing.SystemColors.Control
        Me.grpMWPImport.Controls.Add(Me.lblImportFromMWPLightDescription)
        Me.grpMWPImport.Controls.Add(Me.btnImportFromMWPLight)
        Me.grpMWPImport.Location = New System.Drawing.Point(10, 6)
        Me.grpMWPImport.Name = "grpMWPImport"
        Me.grpMWPImport.Size = New System.Drawing.Size(436, 90)
        Me.grpMWPImport.TabIndex = 0
        Me.grpMWPImport.TabStop = False
        Me.grpMWPImport.Text = "Импорт"
        '
        'lblImportFromMWPLightDescription
        '
        Me.lblImportFromMWPLightDescription.Location = New System.Drawing.Point(8, 20)
        Me.lblImportFromMWPLightDescription.Name = "lblImportFromMWPLightDescription"
        Me.lblImportFromMWPLightDescription.Size = New System.Drawing.Size(422, 26)
        Me.lblImportFromMWPLightDescription.TabIndex = 0
        Me.lblImportFromMWPLightDescription.Text = "NOT TRANSLATED"
        '
        'btnImportFromMWPLight
        '
        Me.btnImportFromMWPLight.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnImportFromMWPLight.IsComboButton = False
        Me.btnImportFromMWPLight.Location = New System.Drawing.Point(8, 56)
        Me.btnImportFromMWPLight.Name = "btnImportFromMWPLight"
        Me.btnImportFromMWPLight.Size = New System.Drawing.Size(80, 24)
        Me.btnImportFromMWPLight.TabIndex = 0
        Me.btnImportFromMWPLight.Text = "NOT TRANSLATED"
        '
        'lblProgressStatus
        '
        Me.lblProgressStatus.AutoSize = True
        Me.lblProgressStatus.Location = New System.Drawing.Point(13, 302)
        Me.lblProgressStatus.Name = "lblProgressStatus"
        Me.lblProgressStatus.Size = New System.Drawing.Size(105, 13)
        Me.lblProgressStatus.TabIndex = 2
        Me.lblProgressStatus.Text = "NOT TRANSLATED"
        '
        'tbpAuditor
        '
        Me.tbpAuditor.Controls.Add(Me.ImportAuditFile)
        Me.tbpAuditor.Controls.Add(Me.ExportAuditFile)
        Me.tbpAuditor.Location = New System.Drawing.Point(4, 5)
        Me.tbpAuditor.Name = "tbpAuditor"
        Me.tbpAuditor.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpAuditor.Size = New System.Drawing.Size(454, 379)
        Me.tbpAuditor.TabIndex = 5
        '
        'ImportAuditFile
        '
        Me.ImportAuditFile.BackColor = System.Drawing.SystemColors.Control
        Me.ImportAuditFile.Controls.Add(Me.tbAuditorImportOperator)
        Me.ImportAuditFile.Controls.Add(Me.tbAuditorImportPartner)
        Me.ImportAuditFile.Controls.Add(Me.tbAuditorImportObject)
        Me.ImportAuditFile.Controls.Add(Me.lblAuditorImportTypeOperation)
        Me.ImportAuditFile.Controls.Add(Me.cmbAuditorImportTypeOperation)
        Me.ImportAuditFile.Controls.Add(Me.lblAuditorImportOperator)
        Me.ImportAuditFile.Controls.Add(Me.lblAuditorImportObject)
        Me.ImportAuditFile.Controls.Add(Me.lblAuditorImportPartner)
        Me.ImportAuditFile.Controls.Add(Me.btnAuditorImport)
        Me.ImportAuditFile.Location = New System.Drawing.Point(10, 180)
        Me.ImportAuditFile.Name = "ImportAuditFile"
        Me.ImportAuditFile.Size = New System.Drawing.Size(436, 173)
        Me.ImportAuditFile.TabIndex = 4
        Me.ImportAuditFile.TabStop = False
        Me.ImportAuditFile.Text = "Импорт"
        '
        'tbAuditorImportOperator
        '
        Me.tbAuditorImportOperator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbAuditorImportOperator.BrowseButton = True
        Me.tbAuditorImportOperator.Cue = Nothing
        Me.tbAuditorImportOperator.EnableEmpty = False
        Me.tbAuditorImportOperator.IsOperational = False
        Me.tbAuditorImportOperator.Location = New System.Drawing.Point(164, 71)
        Me.tbAuditorImportOperator.Name = "tbAuditorImportOperator"
        Me.tbAuditorImportOperator.NumbersOnly = False
        Me.tbAuditorImportOperator.Size = New System.Drawing.Size(225, 20)
        Me.tbAuditorImportOperator.TabIndex = 9
        '
        'tbAuditorImportPartner
        '
        Me.tbAuditorImportPartner.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbAuditorImportPartner.BrowseButton = True
        Me.tbAuditorImportPartner.Cue = Nothing
        Me.tbAuditorImportPartner.EnableEmpty = False
        Me.tbAuditorImportPartner.IsOperational = False
        Me.tbAuditorImportPartner.Location = New System.Drawing.Point(164, 19)
        Me.tbAuditorImportPartner.Name = "tbAuditorImportPartner"
        Me.tbAuditorImportPartner.NumbersOnly = False
        Me.tbAuditorImportPartner.Size = New System.Drawing.Size(225, 20)
        Me.tbAuditorImportPartner.TabIndex = 7
        '
        'tbAuditorImportObject
        '
        Me.tbAuditorImportObject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbAuditorImportObject.BrowseButton = True
        Me.tbAuditorImportObject.Cue = Nothing
        Me.tbAuditorImportObject.EnableEmpty = False
        Me.tbAuditorImportObject.IsOperational = False
        Me.tbAuditorImportObject.Location = New System.Drawing.Point(164, 45)
        Me.tbAuditorImportObject.Name = "tbAuditorImportObject"
        Me.tbAuditorImportObject.NumbersOnly = False
        Me.tbAuditorImportObject.Size = New System.Drawing.Size(225, 20)
        Me.tbAuditorImportObject.TabIndex = 8
        '
        'lblAuditorImportTypeOperation
        '
        Me.lblAuditorImportTypeOperation.Location = New System.Drawing.Point(28, 94)
        Me.lblAuditorImportTypeOperation.Name = "lblAuditorImportTypeOperation"
        Me.lblAuditorImportTypeOperation.Size = New System.Drawing.Size(120, 24)
        Me.lblAuditorImportTypeOperation.TabIndex = 7
        Me.lblAuditorImportTypeOperation.Text = "NOT TRANSLATED"
        Me.lblAuditorImportTypeOperation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbAuditorImportTypeOperation
        '
        Me.cmbAuditorImportTypeOperation.BackColor = System.Drawing.Color.White
        Me.cmbAuditorImportTypeOperation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAuditorImportTypeOperation.ForeColor = System.Drawing.Color.Black
        Me.cmbAuditorImportTypeOperation.FormattingEnabled = True
        Me.cmbAuditorImportTypeOperation.ItemHeight = 13
        Me.cmbAuditorImportTypeOperation.Location = New System.Drawing.Point(164, 97)
        Me.cmbAuditorImportTypeOperation.Name = "cmbAuditorImportTypeOperation"
        Me.cmbAuditorImportTypeOperation.Size = New System.Drawing.Size(92, 21)
        Me.cmbAuditorImportTypeOperation.TabIndex = 10
        '
        'lblAuditorImportOperator
        '
        Me.lblAuditorImportOperator.Location = New System.Drawing.Point(28, 68)
        Me.lblAuditorImportOperator.Name = "lblAuditorImportOperator"
        Me.lblAuditorImportOperator.Size = New System.Drawing.Size(120, 24)
        Me.lblAuditorImportOperator.TabIndex = 5
        Me.lblAuditorImportOperator.Text = "NOT TRANSLATED"
        Me.lblAuditorImportOperator.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAuditorImportObject
        '
        Me.lblAuditorImportObject.Location = New System.Drawing.Point(28, 42)
        Me.lblAuditorImportObject.Name = "lblAuditorImportObject"
        Me.lblAuditorImportObject.Size = New System.Drawing.Size(117, 24)
        Me.lblAuditorImportObject.TabIndex = 3
        Me.lblAuditorImportObject.Text = "NOT TRANSLATED"
        Me.lblAuditorImportObject.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAuditorImportPartner
        '
        Me.lblAuditorImportPartner.Location = New System.Drawing.Point(28, 16)
        Me.lblAuditorImportPartner.Name = "lblAuditorImportPartner"
        Me.lblAuditorImportPartner.Size = New System.Drawing.Size(120, 24)
        Me.lblAuditorImportPartner.TabIndex = 2
        Me.lblAuditorImportPartner.Text = "NOT TRANSLATED"
        Me.lblAuditorImportPartner.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnAuditorImport
        '
        Me.btnAuditorImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAuditorImport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAuditorImport.IsComboButton = False
        Me.btnAuditorImport.Location = New System.Drawing.Point(322, 130)
        Me.btnAuditorImport.Name = "btnAuditorImport"
        Me.btnAuditorImport.Size = New System.Drawing.Size(108, 24)
        Me.btnAuditorImport.TabIndex = 11
        Me.btnAuditorImport.Text = "NOT TRANSLATED"
        '
        'ExportAuditFile
        '
        Me.ExportAuditFile.BackColor = System.Drawing.SystemColors.Control
        Me.ExportAuditFile.Controls.Add(Me.tbAuditorExportObject)
        Me.ExportAuditFile.Controls.Add(Me.tbAuditorExportDateTo)
        Me.ExportAuditFile.Controls.Add(Me.lblAuditorExportPeriodTo)
        Me.ExportAuditFile.Controls.Add(Me.tbAuditorExportDateFrom)
        Me.ExportAuditFile.Controls.Add(Me.lblAuditorExportPeriodFrom)
        Me.ExportAuditFile.Controls.Add(Me.cmbAuditorExportTypeSite)
        Me.ExportAuditFile.Controls.Add(Me.lblAuditorExportTypeSite)
        Me.ExportAuditFile.Controls.Add(Me.lblAuditorExportObject)
        Me.ExportAuditFile.Controls.Add(Me.lblAuditorExportFirm)
        Me.ExportAuditFile.Controls.Add(Me.cmbAuditorExportFirm)
        Me.ExportAuditFile.Controls.Add(Me.btnAuditorExport)
        Me.ExportAuditFile.Location = New System.Drawing.Point(10, 6)
        Me.ExportAuditFile.Name = "ExportAuditFile"
        Me.ExportAuditFile.Size = New System.Drawing.Size(436, 171)
        Me.ExportAuditFile.TabIndex = 3
        Me.ExportAuditFile.TabStop = False
        Me.ExportAuditFile.Text = "Експорт"
        '
        'tbAuditorExportObject
        '
        Me.tbAuditorExportObject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbAuditorExportObject.BrowseButton = True
        Me.tbAuditorExportObject.Cue = Nothing
        Me.tbAuditorExportObject.EnableEmpty = False
        Me.tbAuditorExportObject.IsOperational = False
        Me.tbAuditorExportObject.Location = New System.Drawing.Point(164, 45)
        Me.tbAuditorExportObject.Name = "tbAuditorExportObject"
        Me.tbAuditorExportObject.NumbersOnly = False
        Me.tbAuditorExportObject.Size = New System.Drawing.Size(225, 20)
        Me.tbAuditorExportObject.TabIndex = 2
        '
        'tbAuditorExportDateTo
        '
        Me.tbAuditorExportDateTo.BrowseButton = True
        Me.tbAuditorExportDateTo.Cue = Nothing
        Me.tbAuditorExportDateTo.EnableEmpty = False
        Me.tbAuditorExportDateTo.IsOperational = False
        Me.tbAuditorExportDateTo.Location = New System.Drawing.Point(290, 97)
        Me.tbAuditorExportDateTo.Name = "tbAuditorExportDateTo"
        Me.tbAuditorExportDateTo.NumbersOnly = False
        Me.tbAuditorExportDateTo.Size = New System.Drawing.Size(99, 20)
        Me.tbAuditorExportDateTo.TabIndex = 5
        '
        'lblAuditorExportPeriodTo
        '
        Me.lblAuditorExportPeriodTo.Location = New System.Drawing.Point(263, 93)
        Me.lblAuditorExportPeriodTo.Name = "lblAuditorExportPeriodTo"
        Me.lblAuditorExportPeriodTo.Size = New System.Drawing.Size(28, 24)
        Me.lblAuditorExportPeriodTo.TabIndex = 9
        Me.lblAuditorExportPeriodTo.Text = "NOT TRANSLATED"
        Me.lblAuditorExportPeriodTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbAuditorExportDateFrom
        '
        Me.tbAuditorExportDateFrom.BrowseButton = True
        Me.tbAuditorExportDateFrom.Cue = Nothing
        Me.tbAuditorExportDateFrom.EnableEmpty = False
        Me.tbAuditorExportDateFrom.IsOperational = False
        Me.tbAuditorExportDateFrom.Location = New System.Drawing.Point(164, 97)
        Me.tbAuditorExportDateFrom.Name = "tbAuditorExportDateFrom"
        Me.tbAuditorExportDateFrom.NumbersOnly = False
        Me.tbAuditorExportDateFrom.Size = New System.Drawing.Size(99, 20)
        Me.tbAuditorExportDateFrom.TabIndex = 4
        '
        'lblAuditorExportPeriodFrom
        '
        Me.lblAuditorExportPeriodFrom.Location = New System.Drawing.Point(28, 94)
        Me.lblAuditorExportPeriodFrom.Name = "lblAuditorExportPeriodFrom"
        Me.lblAuditorExportPeriodFrom.Size = New System.Drawing.Size(73, 24)
        Me.lblAuditorExportPeriodFrom.TabIndex = 7
        Me.lblAuditorExportPeriodFrom.Text = "NOT TRANSLATED"
        Me.lblAuditorExportPeriodFrom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbAuditorExportTypeSite
        '
        Me.cmbAuditorExportTypeSite.BackColor = System.Drawing.Color.White
        Me.cmbAuditorExportTypeSite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAuditorExportTypeSite.ForeColor = System.Drawing.Color.Black
        Me.cmbAuditorExportTypeSite.FormattingEnabled = True
        Me.cmbAuditorExportTypeSite.ItemHeight = 13
        Me.cmbAuditorExportTypeSite.Location = New System.Drawing.Point(164, 71)
        Me.cmbAuditorExportTypeSite.Name = "cmbAuditorExportTypeSite"
        Me.cmbAuditorExportTypeSite.Size = New System.Drawing.Size(225, 21)
        Me.cmbAuditorExportTypeSite.TabIndex = 3
        '
        'lblAuditorExportTypeSite
        '
        Me.lblAuditorExportTypeSite.Location = New System.Drawing.Point(28, 68)
        Me.lblAuditorExportTypeSite.Name = "lblAuditorExportTypeSite"
        Me.lblAuditorExportTypeSite.Size = New System.Drawing.Size(120, 24)
        Me.lblAuditorExportTypeSite.TabIndex = 5
        Me.lblAuditorExportTypeSite.Text = "NOT TRANSLATED"
        Me.lblAuditorExportTypeSite.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAuditorExportObject
        '
        Me.lblAuditorExportObject.Location = New System.Drawing.Point(28, 42)
        Me.lblAuditorExportObject.Name = "lblAuditorExportObject"
        Me.lblAuditorExportObject.Size = New System.Drawing.Size(120, 24)
        Me.lblAuditorExportObject.TabIndex = 3
        Me.lblAuditorExportObject.Text = "NOT TRANSLATED"
        Me.lblAuditorExportObject.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAuditorExportFirm
        '
        Me.lblAuditorExportFirm.Location = New System.Drawing.Point(28, 16)
        Me.lblAuditorExportFirm.Name = "lblAuditorExportFirm"
        Me.lblAuditorExportFirm.Size = New System.Drawing.Size(120, 24)
        Me.lblAuditorExportFirm.TabIndex = 2
        Me.lblAuditorExportFirm.Text = "NOT TRANSLATED"
        Me.lblAuditorExportFirm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbAuditorExportFirm
        '
        Me.cmbAuditorExportFirm.BackColor = System.Drawing.Color.White
        Me.cmbAuditorExportFirm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAuditorExportFirm.ForeColor = System.Drawing.Color.Black
        Me.cmbAuditorExportFirm.FormattingEnabled = True
        Me.cmbAuditorExportFirm.ItemHeight = 13
        Me.cmbAuditorExportFirm.Location = New System.Drawing.Point(164, 19)
        Me.cmbAuditorExportFirm.Name = "cmbAuditorExportFirm"
        Me.cmbAuditorExportFirm.Size = New System.Drawing.Size(225, 21)
        Me.cmbAuditorExportFirm.TabIndex = 1
        '
        'btnAuditorExport
        '
        Me.btnAuditorExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAuditorExport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAuditorExport.IsComboButton = False
        Me.btnAuditorExport.Location = New System.Drawing.Point(322, 130)
        Me.btnAuditorExport.Name = "btnAuditorExport"
        Me.btnAuditorExport.Size = New System.Drawing.Size(108, 24)
        Me.btnAuditorExport.TabIndex = 6
        Me.btnAuditorExport.Text = "NOT TRANSLATED"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(111, 362)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 24)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "NOT TRANSLATED"
        Me.btnCancel.Visible = False
        '
        'TabItemsTree
        '
        Me.TabItemsTree.Location = New System.Drawing.Point(3, 7)
        Me.TabItemsTree.Name = "TabItemsTree"
        Me.TabItemsTree.Size = New System.Drawing.Size(204, 126)
        Me.TabItemsTree.TabIndex = 14
        '
        'ImportExportOperations
        '
        Me.AcceptButton = Me.btnOKtbpImport1
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(675, 395)
        Me.Controls.Add(Me.TabItemsTree)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.tabImportExport)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportExportOperations"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NOT TRANSLATED"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.tabImportExport.ResumeLayout(False)
        Me.tbpImport1.ResumeLayout(False)
        Me.tbpImport1.PerformLayout()
        Me.tbpExport1.ResumeLayout(False)
        Me.tbpExport1.PerformLayout()
        Me.tbpMelsatix1.ResumeLayout(False)
        Me.tbpMelsatix1.PerformLayout()
        Me.grpImportMelsatix.ResumeLayout(False)
        Me.grpExportMelsatix.ResumeLayout(False)
        Me.tbpExportInvoices1.ResumeLayout(False)
        Me.tbpExportInvoices1.PerformLayout()
        Me.tbpMWPLightExchange1.ResumeLayout(False)
        Me.tbpMWPLightExchange1.PerformLayout()
        Me.grpMWPImport.ResumeLayout(False)
        Me.tbpAuditor.ResumeLayout(False)
        Me.ImportAuditFile.ResumeLayout(False)
        Me.ImportAuditFile.PerformLayout()
        Me.ExportAuditFile.ResumeLayout(False)
        Me.ExportAuditFile.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
