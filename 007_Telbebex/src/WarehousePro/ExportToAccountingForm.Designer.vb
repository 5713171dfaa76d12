Namespace WarehousePro
Partial Class ExportToAccountingForm
    Inherits Telbebex.Controls.MIForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.chbIvoiceIN = New Telbebex.Controls.MICheckBox
        Me.chbDelivery = New Telbebex.Controls.MICheckBox
        Me.chbIvoiceOUT = New Telbebex.Controls.MICheckBox
        Me.chbSalesReceipts = New Telbebex.Controls.MICheckBox
        Me.chbSalesCashStatement = New Telbebex.Controls.MICheckBox
        Me.tbInvINDateFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbInvINDateTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbDeliveryDateTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbDeliveryDateFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbInvOUTDateTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbInvOUTDateFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbSaleDateTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbSaleDateFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbCashStatementFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbCashStatementTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.btnOK = New Telbebex.Controls.MIButton
        Me.btnCancel = New Telbebex.Controls.MIButton
        Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.tbCreditNotesDateTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbCreditNotesDateFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbDebitNotesDateTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbDebitNotesDateFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.chbCreditNotes = New Telbebex.Controls.MICheckBox
        Me.chbDebitNotes = New Telbebex.Controls.MICheckBox
        Me.chbAccountingValue = New Telbebex.Controls.MICheckBox
        Me.chbGeneralNetAsset = New Telbebex.Controls.MICheckBox
        Me.cmbProduct = New Telbebex.Controls.MIComboBox
        Me.lblProduct = New Telbebex.Controls.MILabel
        Me.chbExportPayments = New Telbebex.Controls.MICheckBox
        Me.cmbReceivedInvoicesFilter = New Telbebex.Controls.MIComboBox
        Me.cmbPurchasesFilter = New Telbebex.Controls.MIComboBox
        Me.cmbIssuedInvoicesFilter = New Telbebex.Controls.MIComboBox
        Me.cmbSalesFilter = New Telbebex.Controls.MIComboBox
        Me.cmbCashStatementFilter = New Telbebex.Controls.MIComboBox
        Me.cmbDebitNotesFilter = New Telbebex.Controls.MIComboBox
        Me.cmbCreditNotesFilter = New Telbebex.Controls.MIComboBox
        Me.lblObject = New Telbebex.Controls.MILabel
        Me.cmbObjects = New Telbebex.Controls.MIComboBox
        Me.grpPurchases = New Telbebex.Controls.MIGroupBox
        Me.tbReceiveCreditNotesDateTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbReceiveCreditNotesDateFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.cmbReceiveCreditNotesFilter = New Telbebex.Controls.MIComboBox
        Me.chbReceiveCreditNotes = New Telbebex.Controls.MICheckBox
        Me.tbReceiveDebitNotesDateTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbReceiveDebitNotesDateFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.cmbReceiveDebitNotesFilter = New Telbebex.Controls.MIComboBox
        Me.chbReceiveDebitNotes = New Telbebex.Controls.MICheckBox
        Me.grpSales = New Telbebex.Controls.MIGroupBox
        Me.grpPurchases.SuspendLayout()
        Me.grpSales.SuspendLayout()
        Me.SuspendLayout()
        '
        'chbIvoiceIN
        '
        Me.chbIvoiceIN.Checked = True
        Me.chbIvoiceIN.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbIvoiceIN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbIvoiceIN.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chbIvoiceIN.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbIvoiceIN.Location = New System.Drawing.Point(2, 26)
        Me.chbIvoiceIN.Name = "chbIvoiceIN"
        Me.chbIvoiceIN.Size = New System.Drawing.Size(282, 18)
        Me.chbIvoiceIN.TabIndex = 1
        Me.chbIvoiceIN.Text = "Получени фактури"
        '
        'chbDelivery
        '
        Me.chbDelivery.Checked = True
        Me.chbDelivery.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbDelivery.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbDelivery.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chbDelivery.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbDelivery.Location = New System.Drawing.Point(4, 74)
        Me.chbDelivery.Name = "chbDelivery"
        Me.chbDelivery.Size = New System.Drawing.Size(283, 18)
        Me.chbDelivery.TabIndex = 4
        Me.chbDelivery.Text = "Доставки без фактури"
        '
        'chbIvoiceOUT
        '
        Me.chbIvoiceOUT.Checked = True
        Me.chbIvoiceOUT.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbIvoiceOUT.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbIvoiceOUT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.chbIvoiceOUT.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbIvoiceOUT.Location = New System.Drawing.Point(2, 26)
        Me.chbIvoiceOUT.Name = "chbIvoiceOUT"
        Me.chbIvoiceOUT.Size = New System.Drawing.Size(282, 18)
        Me.chbIvoiceOUT.TabIndex = 7
        Me.chbIvoiceOUT.Text = "Издадени фактури"
        '
        'chbSalesReceipts
        '
        Me.chbSalesReceipts.Checked = True
        Me.chbSalesReceipts.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbSalesReceipts.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbSalesReceipts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chbSalesReceipts.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbSalesReceipts.Location = New System.Drawing.Point(4, 74)
        Me.chbSalesReceipts.Name = "chbSalesReceipts"
        Me.chbSalesReceipts.Size = New System.Drawing.Size(283, 18)
        Me.chbSalesReceipts.TabIndex = 10
        Me.chbSalesReceipts.Text = "Продажби без фактури"
        '
        'chbSalesCashStatement
        '
        Me.chbSalesCashStatement.Checked = True
        Me.chbSalesCashStatement.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbSalesCashStatement.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbSalesCashStatement.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chbSalesCashStatement.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbSalesCashStatement.Location = New System.Drawing.Point(4, 122)
        Me.chbSalesCashStatement.Name = "chbSalesCashStatement"
        Me.chbSalesCashStatement.Size = New System.Drawing.Size(283, 18)
        Me.chbSalesCashStatement.TabIndex = 10
        Me.chbSalesCashStatement.Text = "Касов отчет"
        '
        'tbInvINDateFrom
        '
        Me.tbInvINDateFrom.BrowseButton = False
        Me.tbInvINDateFrom.EnableEmpty = False
        Me.tbInvINDateFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbInvINDateFrom.Location = New System.Drawing.Point(111, 46)
        Me.tbInvINDateFrom.Name = "tbInvINDateFrom"
        Me.tbInvINDateFrom.NumbersOnly = False
        Me.tbInvINDateFrom.Size = New System.Drawing.Size(84, 22)
        Me.tbInvINDateFrom.TabIndex = 2
        Me.tbInvINDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbInvINDateTo
        '
        Me.tbInvINDateTo.BrowseButton = False
        Me.tbInvINDateTo.EnableEmpty = False
        Me.tbInvINDateTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbInvINDateTo.Location = New System.Drawing.Point(201, 46)
        Me.tbInvINDateTo.Name = "tbInvINDateTo"
        Me.tbInvINDateTo.NumbersOnly = False
        Me.tbInvINDateTo.Size = New System.Drawing.Size(84, 22)
        Me.tbInvINDateTo.TabIndex = 3
        Me.tbInvINDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbDeliveryDateTo
        '
        Me.tbDeliveryDateTo.BrowseButton = False
        Me.tbDeliveryDateTo.EnableEmpty = False
        Me.tbDeliveryDateTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbDeliveryDateTo.Location = New System.Drawing.Point(201, 94)
        Me.tbDeliveryDateTo.Name = "tbDeliveryDateTo"
        Me.tbDeliveryDateTo.NumbersOnly = False
        Me.tbDeliveryDateTo.Size = New System.Drawing.Size(84, 22)
        Me.tbDeliveryDateTo.TabIndex = 6
        Me.tbDeliveryDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbDeliveryDateFrom
        '
        Me.tbDeliveryDateFrom.BrowseButton = False
        Me.tbDeliveryDateFrom.EnableEmpty = False
        Me.tbDeliveryDateFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbDeliveryDateFrom.Location = New System.Drawing.Point(111, 94)
        Me.tbDeliveryDateFrom.Name = "tbDeliveryDateFrom"
        Me.tbDeliveryDateFrom.NumbersOnly = False
        Me.tbDeliveryDateFrom.Size = New System.Drawing.Size(84, 22)
        Me.tbDeliveryDateFrom.TabIndex = 5
        Me.tbDeliveryDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbInvOUTDateTo
        '
        Me.tbInvOUTDateTo.BrowseButton = False
        Me.tbInvOUTDateTo.EnableEmpty = False
        Me.tbInvOUTDateTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbInvOUTDateTo.Location = New System.Drawing.Point(201, 46)
        Me.tbInvOUTDateTo.Name = "tbInvOUTDateTo"
        Me.tbInvOUTDateTo.NumbersOnly = False
        Me.tbInvOUTDateTo.Size = New System.Drawing.Size(84, 22)
        Me.tbInvOUTDateTo.TabIndex = 9
        Me.tbInvOUTDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbInvOUTDateFrom
        '
        Me.tbInvOUTDateFrom.BrowseButton = False
        Me.tbInvOUTDateFrom.EnableEmpty = False
        Me.tbInvOUTDateFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbInvOUTDateFrom.Location = New System.Drawing.Point(111, 46)
        Me.tbInvOUTDateFrom.Name = "tbInvOUTDateFrom"
        Me.tbInvOUTDateFrom.NumbersOnly = False
        Me.tbInvOUTDateFrom.Size = New System.Drawing.Size(84, 22)
        Me.tbInvOUTDateFrom.TabIndex = 8
        Me.tbInvOUTDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbSaleDateTo
        '
        Me.tbSaleDateTo.BrowseButton = False
        Me.tbSaleDateTo.EnableEmpty = False
        Me.tbSaleDateTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbSaleDateTo.Location = New System.Drawing.Point(201, 94)
        Me.tbSaleDateTo.Name = "tbSaleDateTo"
        Me.tbSaleDateTo.NumbersOnly = False
        Me.tbSaleDateTo.Size = New System.Drawing.Size(84, 22)
        Me.tbSaleDateTo.TabIndex = 12
        Me.tbSaleDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbSaleDateFrom
        '
        Me.tbSaleDateFrom.BrowseButton = False
        Me.tbSaleDateFrom.EnableEmpty = False
        Me.tbSaleDateFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbSaleDateFrom.Location = New System.Drawing.Point(111, 94)
        Me.tbSaleDateFrom.Name = "tbSaleDateFrom"
        Me.tbSaleDateFrom.NumbersOnly = False
        Me.tbSaleDateFrom.Size = New System.Drawing.Size(84, 22)
        Me.tbSaleDateFrom.TabIndex = 11
        Me.tbSaleDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbCashStatementFrom
        '
        Me.tbCashStatementFrom.BrowseButton = True
        Me.tbCashStatementFrom.EnableEmpty = False
        Me.tbCashStatementFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbCashStatementFrom.Location = New System.Drawing.Point(111, 142)
        Me.tbCashStatementFrom.Name = "tbCashStatementFrom"
        Me.tbCashStatementFrom.NumbersOnly = False
        Me.tbCashStatementFrom.Size = New System.Drawing.Size(84, 22)
        Me.tbCashStatementFrom.TabIndex = 12
        '
        'tbCashStatementTo
        '
        Me.tbCashStatementTo.BrowseButton = True
        Me.tbCashStatementTo.EnableEmpty = False
        Me.tbCashStatementTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbCashStatementTo.Location = New System.Drawing.Point(201, 142)
        Me.tbCashStatementTo.Name = "tbCashStatementTo"
        Me.tbCashStatementTo.NumbersOnly = False
        Me.tbCashStatementTo.Size = New System.Drawing.Size(84, 22)
        Me.tbCashStatementTo.TabIndex = 12
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(599, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 21
        Me.btnOK.Tag = ""
        Me.btnOK.Text = "ОК"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(599, 33)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 22
        Me.btnCancel.Text = "Отказ"
        '
        'tbCreditNotesDateTo
        '
        Me.tbCreditNotesDateTo.BrowseButton = False
        Me.tbCreditNotesDateTo.EnableEmpty = False
        Me.tbCreditNotesDateTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbCreditNotesDateTo.Location = New System.Drawing.Point(201, 244)
        Me.tbCreditNotesDateTo.Name = "tbCreditNotesDateTo"
        Me.tbCreditNotesDateTo.NumbersOnly = False
        Me.tbCreditNotesDateTo.Size = New System.Drawing.Size(84, 22)
        Me.tbCreditNotesDateTo.TabIndex = 18
        Me.tbCreditNotesDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbCreditNotesDateFrom
        '
        Me.tbCreditNotesDateFrom.BrowseButton = False
        Me.tbCreditNotesDateFrom.EnableEmpty = False
        Me.tbCreditNotesDateFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbCreditNotesDateFrom.Location = New System.Drawing.Point(111, 244)
        Me.tbCreditNotesDateFrom.Name = "tbCreditNotesDateFrom"
        Me.tbCreditNotesDateFrom.NumbersOnly = False
        Me.tbCreditNotesDateFrom.Size = New System.Drawing.Size(84, 22)
        Me.tbCreditNotesDateFrom.TabIndex = 17
        Me.tbCreditNotesDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbDebitNotesDateTo
        '
        Me.tbDebitNotesDateTo.BrowseButton = False
        Me.tbDebitNotesDateTo.EnableEmpty = False
        Me.tbDebitNotesDateTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbDebitNotesDateTo.Location = New System.Drawing.Point(201, 192)
        Me.tbDebitNotesDateTo.Name = "tbDebitNotesDateTo"
        Me.tbDebitNotesDateTo.NumbersOnly = False
        Me.tbDebitNotesDateTo.Size = New System.Drawing.Size(84, 22)
        Me.tbDebitNotesDateTo.TabIndex = 15
        Me.tbDebitNotesDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbDebitNotesDateFrom
        '
        Me.tbDebitNotesDateFrom.BrowseButton = False
        Me.tbDebitNotesDateFrom.EnableEmpty = False
        Me.tbDebitNotesDateFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbDebitNotesDateFrom.Location = New System.Drawing.Point(111, 192)
        Me.tbDebitNotesDateFrom.Name = "tbDebitNotesDateFrom"
        Me.tbDebitNotesDateFrom.NumbersOnly = False
        Me.tbDebitNotesDateFrom.Size = New System.Drawing.Size(84, 22)
        Me.tbDebitNotesDateFrom.TabIndex = 14
        Me.tbDebitNotesDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chbCreditNotes
        '
        Me.chbCreditNotes.Checked = True
        Me.chbCreditNotes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbCreditNotes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbCreditNotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chbCreditNotes.Location = New System.Drawing.Point(4, 220)
        Me.chbCreditNotes.Name = "chbCreditNotes"
        Me.chbCreditNotes.Size = New System.Drawing.Size(283, 18)
        Me.chbCreditNotes.TabIndex = 16
        Me.chbCreditNotes.Text = "Кредитни известия"
        '
        'chbDebitNotes
        '
        Me.chbDebitNotes.Checked = True
        Me.chbDebitNotes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbDebitNotes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbDebitNotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chbDebitNotes.Location = New System.Drawing.Point(4, 172)
        Me.chbDebitNotes.Name = "chbDebitNotes"
        Me.chbDebitNotes.Size = New System.Drawing.Size(283, 18)
        Me.chbDebitNotes.TabIndex = 13
        Me.chbDebitNotes.Text = "Дебитни известия"
        '
        'chbAccountingValue
        '
        Me.chbAccountingValue.Checked = True
        Me.chbAccountingValue.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbAccountingValue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbAccountingValue.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbAccountingValue.Location = New System.Drawing.Point(6, 324)
        Me.chbAccountingValue.Name = "chbAccountingValue"
        Me.chbAccountingValue.Size = New System.Drawing.Size(187, 18)
        Me.chbAccountingValue.TabIndex = 20
        Me.chbAccountingValue.Text = "С добавяне на отчетна стойност"
        Me.chbAccountingValue.AutoSize = True
        '
        'chbGeneralNetAsset
        '
        Me.chbGeneralNetAsset.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbGeneralNetAsset.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbGeneralNetAsset.Location = New System.Drawing.Point(6, 346)
        Me.chbGeneralNetAsset.Name = "chbGeneralNetAsset"
        Me.chbGeneralNetAsset.Size = New System.Drawing.Size(220, 18)
        Me.chbGeneralNetAsset.TabIndex = 20
        Me.chbGeneralNetAsset.Text = "С групиране на отчетна стойност"
        Me.chbGeneralNetAsset.AutoSize = True
        '
        'cmbProduct
        '
        Me.cmbProduct.BackColor = System.Drawing.SystemColors.Window
        Me.cmbProduct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProduct.ItemHeight = 13
        Me.cmbProduct.Location = New System.Drawing.Point(174, 6)
        Me.cmbProduct.MaxDropDownItems = 13
        Me.cmbProduct.Name = "cmbProduct"
        Me.cmbProduct.Size = New System.Drawing.Size(416, 21)
        Me.cmbProduct.TabIndex = 0
        '
        'lblProduct
        '
        Me.lblProduct.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblProduct.Location = New System.Drawing.Point(3, 8)
        Me.lblProduct.Name = "lblProduct"
        Me.lblProduct.Size = New System.Drawing.Size(162, 15)
        Me.lblProduct.TabIndex = 22
        Me.lblProduct.Text = "Програмен продукт"
        '
        'chbExportPayments
        '
        Me.chbExportPayments.Checked = True
        Me.chbExportPayments.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbExportPayments.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbExportPayments.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbExportPayments.Location = New System.Drawing.Point(6, 302)
        Me.chbExportPayments.Name = "chbExportPayments"
        Me.chbExportPayments.Size = New System.Drawing.Size(162, 18)
        Me.chbExportPayments.TabIndex = 19
        Me.chbExportPayments.Text = "Експорт на плащания"
        Me.chbExportPayments.AutoSize = True
        '
        'cmbReceivedInvoicesFilter
        '
        Me.cmbReceivedInvoicesFilter.BackColor = System.Drawing.SystemColors.Window
        Me.cmbReceivedInvoicesFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbReceivedInvoicesFilter.ItemHeight = 16
        Me.cmbReceivedInvoicesFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbReceivedInvoicesFilter.Location = New System.Drawing.Point(4, 46)
        Me.cmbReceivedInvoicesFilter.Name = "cmbReceivedInvoicesFilter"
        Me.cmbReceivedInvoicesFilter.Size = New System.Drawing.Size(100, 24)
        Me.cmbReceivedInvoicesFilter.TabIndex = 23
        '
        'cmbPurchasesFilter
        '
        Me.cmbPurchasesFilter.BackColor = System.Drawing.SystemColors.Window
        Me.cmbPurchasesFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPurchasesFilter.ItemHeight = 16
        Me.cmbPurchasesFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbPurchasesFilter.Location = New System.Drawing.Point(4, 94)
        Me.cmbPurchasesFilter.Name = "cmbPurchasesFilter"
        Me.cmbPurchasesFilter.Size = New System.Drawing.Size(100, 24)
        Me.cmbPurchasesFilter.TabIndex = 24
        '
        'cmbIssuedInvoicesFilter
        '
        Me.cmbIssuedInvoicesFilter.BackColor = System.Drawing.SystemColors.Window
        Me.cmbIssuedInvoicesFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIssuedInvoicesFilter.ItemHeight = 16
        Me.cmbIssuedInvoicesFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbIssuedInvoicesFilter.Location = New System.Drawing.Point(3, 46)
        Me.cmbIssuedInvoicesFilter.Name = "cmbIssuedInvoicesFilter"
        Me.cmbIssuedInvoicesFilter.Size = New System.Drawing.Size(100, 24)
        Me.cmbIssuedInvoicesFilter.TabIndex = 25
        '
        'cmbSalesFilter
        '
        Me.cmbSalesFilter.BackColor = System.Drawing.SystemColors.Window
        Me.cmbSalesFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSalesFilter.ItemHeight = 16
        Me.cmbSalesFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbSalesFilter.Location = New System.Drawing.Point(3, 94)
        Me.cmbSalesFilter.Name = "cmbSalesFilter"
        Me.cmbSalesFilter.Size = New System.Drawing.Size(100, 24)
        Me.cmbSalesFilter.TabIndex = 26
        '
        'cmbCashStatementFilter
        '
        Me.cmbCashStatementFilter.BackColor = System.Drawing.SystemColors.Window
        Me.cmbCashStatementFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCashStatementFilter.ItemHeight = 16
        Me.cmbCashStatementFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbCashStatementFilter.Location = New System.Drawing.Point(3, 142)
        Me.cmbCashStatementFilter.Name = "cmbCashStatementFilter"
        Me.cmbCashStatementFilter.Size = New System.Drawing.Size(100, 24)
        Me.cmbCashStatementFilter.TabIndex = 27
        '
        'cmbDebitNotesFilter
        '
        Me.cmbDebitNotesFilter.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDebitNotesFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDebitNotesFilter.ItemHeight = 16
        Me.cmbDebitNotesFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbDebitNotesFilter.Location = New System.Drawing.Point(3, 192)
        Me.cmbDebitNotesFilter.Name = "cmbDebitNotesFilter"
        Me.cmbDebitNotesFilter.Size = New System.Drawing.Size(100, 24)
        Me.cmbDebitNotesFilter.TabIndex = 27
        '
        'cmbCreditNotesFilter
        '
        Me.cmbCreditNotesFilter.BackColor = System.Drawing.SystemColors.Window
        Me.cmbCreditNotesFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCreditNotesFilter.ItemHeight = 16
        Me.cmbCreditNotesFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbCreditNotesFilter.Location = New System.Drawing.Point(3, 244)
        Me.cmbCreditNotesFilter.Name = "cmbCreditNotesFilter"
        Me.cmbCreditNotesFilter.Size = New System.Drawing.Size(100, 24)
        Me.cmbCreditNotesFilter.TabIndex = 28
        '
        'lblObject
        '
        Me.lblObject.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblObject.Location = New System.Drawing.Point(6, 34)
        Me.lblObject.Name = "lblObject"
        Me.lblObject.Size = New System.Drawing.Size(160, 18)
        Me.lblObject.TabIndex = 29
        Me.lblObject.Text = "Обект"
        '
        'cmbObjects
        '
        Me.cmbObjects.BackColor = System.Drawing.SystemColors.Window
        Me.cmbObjects.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbObjects.ItemHeight = 13
        Me.cmbObjects.Location = New System.Drawing.Point(174, 32)
        Me.cmbObjects.Name = "cmbObjects"
        Me.cmbObjects.Size = New System.Drawing.Size(416, 21)
        Me.cmbObjects.TabIndex = 30
        '
        'grpPurchases
        '
        Me.grpPurchases.Controls.Add(Me.tbReceiveCreditNotesDateTo)
        Me.grpPurchases.Controls.Add(Me.tbReceiveCreditNotesDateFrom)
        Me.grpPurchases.Controls.Add(Me.cmbReceiveCreditNotesFilter)
        Me.grpPurchases.Controls.Add(Me.chbReceiveCreditNotes)
        Me.grpPurchases.Controls.Add(Me.tbReceiveDebitNotesDateTo)
        Me.grpPurchases.Controls.Add(Me.tbReceiveDebitNotesDateFrom)
        Me.grpPurchases.Controls.Add(Me.cmbReceiveDebitNotesFilter)
        Me.grpPurchases.Controls.Add(Me.chbReceiveDebitNotes)
        Me.grpPurchases.Controls.Add(Me.tbInvINDateTo)
        Me.grpPurchases.Controls.Add(Me.chbIvoiceIN)
        Me.grpPurchases.Controls.Add(Me.tbInvINDateFrom)
        Me.grpPurchases.Controls.Add(Me.cmbReceivedInvoicesFilter)
        Me.grpPurchases.Controls.Add(Me.chbDelivery)
        Me.grpPurchases.Controls.Add(Me.tbDeliveryDateTo)
        Me.grpPurchases.Controls.Add(Me.cmbPurchasesFilter)
        Me.grpPurchases.Controls.Add(Me.tbDeliveryDateFrom)
        Me.grpPurchases.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.grpPurchases.Location = New System.Drawing.Point(6, 72)
        Me.grpPurchases.Name = "grpPurchases"
        Me.grpPurchases.Size = New System.Drawing.Size(290, 224)
        Me.grpPurchases.TabIndex = 31
        Me.grpPurchases.TabStop = False
        Me.grpPurchases.Text = "Доставки"
        '
        'tbReceiveCreditNotesDateTo
        '
        Me.tbReceiveCreditNotesDateTo.BrowseButton = False
        Me.tbReceiveCreditNotesDateTo.EnableEmpty = False
        Me.tbReceiveCreditNotesDateTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbReceiveCreditNotesDateTo.Location = New System.Drawing.Point(201, 192)
        Me.tbReceiveCreditNotesDateTo.Name = "tbReceiveCreditNotesDateTo"
        Me.tbReceiveCreditNotesDateTo.NumbersOnly = False
        Me.tbReceiveCreditNotesDateTo.Size = New System.Drawing.Size(84, 22)
        Me.tbReceiveCreditNotesDateTo.TabIndex = 31
        Me.tbReceiveCreditNotesDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbReceiveCreditNotesDateFrom
        '
        Me.tbReceiveCreditNotesDateFrom.BrowseButton = False
        Me.tbReceiveCreditNotesDateFrom.EnableEmpty = False
        Me.tbReceiveCreditNotesDateFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbReceiveCreditNotesDateFrom.Location = New System.Drawing.Point(111, 192)
        Me.tbReceiveCreditNotesDateFrom.Name = "tbReceiveCreditNotesDateFrom"
        Me.tbReceiveCreditNotesDateFrom.NumbersOnly = False
        Me.tbReceiveCreditNotesDateFrom.Size = New System.Drawing.Size(84, 22)
        Me.tbReceiveCreditNotesDateFrom.TabIndex = 30
        Me.tbReceiveCreditNotesDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmbReceiveCreditNotesFilter
        '
        Me.cmbReceiveCreditNotesFilter.BackColor = System.Drawing.SystemColors.Window
        Me.cmbReceiveCreditNotesFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbReceiveCreditNotesFilter.ItemHeight = 16
        Me.cmbReceiveCreditNotesFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbReceiveCreditNotesFilter.Location = New System.Drawing.Point(2, 192)
        Me.cmbReceiveCreditNotesFilter.Name = "cmbReceiveCreditNotesFilter"
        Me.cmbReceiveCreditNotesFilter.Size = New System.Drawing.Size(100, 24)
        Me.cmbReceiveCreditNotesFilter.TabIndex = 32
        '
        'chbReceiveCreditNotes
        '
        Me.chbReceiveCreditNotes.Checked = True
        Me.chbReceiveCreditNotes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbReceiveCreditNotes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbReceiveCreditNotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chbReceiveCreditNotes.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbReceiveCreditNotes.Location = New System.Drawing.Point(4, 172)
        Me.chbReceiveCreditNotes.Name = "chbReceiveCreditNotes"
        Me.chbReceiveCreditNotes.Size = New System.Drawing.Size(283, 18)
        Me.chbReceiveCreditNotes.TabIndex = 29
        Me.chbReceiveCreditNotes.Text = "Получени кредитни известия"
        '
        'tbReceiveDebitNotesDateTo
        '
        Me.tbReceiveDebitNotesDateTo.BrowseButton = False
        Me.tbReceiveDebitNotesDateTo.EnableEmpty = False
        Me.tbReceiveDebitNotesDateTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbReceiveDebitNotesDateTo.Location = New System.Drawing.Point(201, 142)
        Me.tbReceiveDebitNotesDateTo.Name = "tbReceiveDebitNotesDateTo"
        Me.tbReceiveDebitNotesDateTo.NumbersOnly = False
        Me.tbReceiveDebitNotesDateTo.Size = New System.Drawing.Size(84, 22)
        Me.tbReceiveDebitNotesDateTo.TabIndex = 27
        Me.tbReceiveDebitNotesDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbReceiveDebitNotesDateFrom
        '
        Me.tbReceiveDebitNotesDateFrom.BrowseButton = False
        Me.tbReceiveDebitNotesDateFrom.EnableEmpty = False
        Me.tbReceiveDebitNotesDateFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbReceiveDebitNotesDateFrom.Location = New System.Drawing.Point(111, 142)
        Me.tbReceiveDebitNotesDateFrom.Name = "tbReceiveDebitNotesDateFrom"
        Me.tbReceiveDebitNotesDateFrom.NumbersOnly = False
        Me.tbReceiveDebitNotesDateFrom.Size = New System.Drawing.Size(84, 22)
        Me.tbReceiveDebitNotesDateFrom.TabIndex = 26
        Me.tbReceiveDebitNotesDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmbReceiveDebitNotesFilter
        '
        Me.cmbReceiveDebitNotesFilter.BackColor = System.Drawing.SystemColors.Window
        Me.cmbReceiveDebitNotesFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbReceiveDebitNotesFilter.ItemHeight = 16
        Me.cmbReceiveDebitNotesFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbReceiveDebitNotesFilter.Location = New System.Drawing.Point(4, 142)
        Me.cmbReceiveDebitNotesFilter.Name = "cmbReceiveDebitNotesFilter"
        Me.cmbReceiveDebitNotesFilter.Size = New System.Drawing.Size(100, 24)
        Me.cmbReceiveDebitNotesFilter.TabIndex = 28
        '
        'chbReceiveDebitNotes
        '
        Me.chbReceiveDebitNotes.Checked = True
        Me.chbReceiveDebitNotes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbReceiveDebitNotes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbReceiveDebitNotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chbReceiveDebitNotes.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbReceiveDebitNotes.Location = New System.Drawing.Point(4, 122)
        Me.chbReceiveDebitNotes.Name = "chbReceiveDebitNotes"
        Me.chbReceiveDebitNotes.Size = New System.Drawing.Size(283, 18)
        Me.chbReceiveDebitNotes.TabIndex = 25
        Me.chbReceiveDebitNotes.Text = "Получени дебитни известия"
        '
        'grpSales
        '
        Me.grpSales.Controls.Add(Me.chbIvoiceOUT)
        Me.grpSales.Controls.Add(Me.tbInvOUTDateTo)
        Me.grpSales.Controls.Add(Me.cmbCreditNotesFilter)
        Me.grpSales.Controls.Add(Me.tbInvOUTDateFrom)
        Me.grpSales.Controls.Add(Me.cmbDebitNotesFilter)
        Me.grpSales.Controls.Add(Me.cmbIssuedInvoicesFilter)
        Me.grpSales.Controls.Add(Me.cmbCashStatementFilter)
        Me.grpSales.Controls.Add(Me.cmbSalesFilter)
        Me.grpSales.Controls.Add(Me.chbSalesReceipts)
        Me.grpSales.Controls.Add(Me.tbCreditNotesDateTo)
        Me.grpSales.Controls.Add(Me.tbSaleDateFrom)
        Me.grpSales.Controls.Add(Me.tbCreditNotesDateFrom)
        Me.grpSales.Controls.Add(Me.tbSaleDateTo)
        Me.grpSales.Controls.Add(Me.chbCreditNotes)
        Me.grpSales.Controls.Add(Me.chbSalesCashStatement)
        Me.grpSales.Controls.Add(Me.tbCashStatementTo)
        Me.grpSales.Controls.Add(Me.tbDebitNotesDateTo)
        Me.grpSales.Controls.Add(Me.tbCashStatementFrom)
        Me.grpSales.Controls.Add(Me.tbDebitNotesDateFrom)
        Me.grpSales.Controls.Add(Me.chbDebitNotes)
        Me.grpSales.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.grpSales.Location = New System.Drawing.Point(300, 72)
        Me.grpSales.Name = "grpSales"
        Me.grpSales.Size = New System.Drawing.Size(290, 272)
        Me.grpSales.TabIndex = 32
        Me.grpSales.TabStop = False
        Me.grpSales.Text = "Продажби"
        '
        'ExportToAccountingForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(681, 372)
        Me.Controls.Add(Me.grpSales)
        Me.Controls.Add(Me.grpPurchases)
        Me.Controls.Add(Me.chbExportPayments)
        Me.Controls.Add(Me.lblProduct)
        Me.Controls.Add(Me.cmbProduct)
        Me.Controls.Add(Me.chbAccountingValue)
        Me.Controls.Add(Me.chbGeneralNetAsset)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblObject)
        Me.Controls.Add(Me.cmbObjects)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExportToAccountingForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Експорт към счетоводство"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.grpPurchases.ResumeLayout(False)
        Me.grpPurchases.PerformLayout()
        Me.grpSales.ResumeLayout(False)
        Me.grpSales.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
