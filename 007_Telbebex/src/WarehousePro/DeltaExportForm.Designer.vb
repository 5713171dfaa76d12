Imports Telbebex.Controls
Imports Telbebex.Resources

Namespace WarehousePro
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeltaExportForm
    Inherits Telbebex.Controls.MIForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.chbIvoiceIN = New Telbebex.Controls.MICheckBox
        Me.chbDelivery = New Telbebex.Controls.MICheckBox
        Me.chbIvoiceOUT = New Telbebex.Controls.MICheckBox
        Me.chbSales = New Telbebex.Controls.MICheckBox
        Me.tbInvINDateFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbInvINDateTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbDeliveryDateTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbDeliveryDateFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbInvOUTDateTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbInvOUTDateFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbSaleDateTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbSaleDateFrom = New Telbebex.Controls.MITextBox(Me.components)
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
        Me.cmbProduct = New Telbebex.Controls.MIComboBox
        Me.lblProduct = New Telbebex.Controls.MILabel
        Me.chbExportPayments = New Telbebex.Controls.MICheckBox
        Me.cmbReceivedInvoicesFilter = New Telbebex.Controls.MIComboBox
        Me.cmbPurchasesFilter = New Telbebex.Controls.MIComboBox
        Me.cmbIssuedInvoicesFilter = New Telbebex.Controls.MIComboBox
        Me.cmbSalesFilter = New Telbebex.Controls.MIComboBox
        Me.cmbDebitNotesFilter = New Telbebex.Controls.MIComboBox
        Me.cmbCreditNotesFilter = New Telbebex.Controls.MIComboBox
        Me.SuspendLayout()
        '
        'chbIvoiceIN
        '
        Me.chbIvoiceIN.Checked = True
        Me.chbIvoiceIN.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbIvoiceIN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbIvoiceIN.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbIvoiceIN.Location = New System.Drawing.Point(6, 41)
        Me.chbIvoiceIN.Name = "chbIvoiceIN"
        Me.chbIvoiceIN.Size = New System.Drawing.Size(162, 18)
        Me.chbIvoiceIN.TabIndex = 1
        Me.chbIvoiceIN.Text = "Получени фактури"
        '
        'chbDelivery
        '
        Me.chbDelivery.Checked = True
        Me.chbDelivery.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbDelivery.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbDelivery.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbDelivery.Location = New System.Drawing.Point(6, 67)
        Me.chbDelivery.Name = "chbDelivery"
        Me.chbDelivery.Size = New System.Drawing.Size(162, 18)
        Me.chbDelivery.TabIndex = 4
        Me.chbDelivery.Text = "Доставки без фактури"
        '
        'chbIvoiceOUT
        '
        Me.chbIvoiceOUT.Checked = True
        Me.chbIvoiceOUT.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbIvoiceOUT.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbIvoiceOUT.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbIvoiceOUT.Location = New System.Drawing.Point(6, 93)
        Me.chbIvoiceOUT.Name = "chbIvoiceOUT"
        Me.chbIvoiceOUT.Size = New System.Drawing.Size(162, 18)
        Me.chbIvoiceOUT.TabIndex = 7
        Me.chbIvoiceOUT.Text = "Издадени фактури"
        '
        'chbSales
        '
        Me.chbSales.Checked = True
        Me.chbSales.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbSales.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbSales.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbSales.Location = New System.Drawing.Point(6, 119)
        Me.chbSales.Name = "chbSales"
        Me.chbSales.Size = New System.Drawing.Size(162, 18)
        Me.chbSales.TabIndex = 10
        Me.chbSales.Text = "Продажби без фактури"
        '
        'tbInvINDateFrom
        '
        Me.tbInvINDateFrom.BrowseButton = False
        Me.tbInvINDateFrom.EnableEmpty = False
        Me.tbInvINDateFrom.IsOperational = False
        Me.tbInvINDateFrom.Location = New System.Drawing.Point(282, 40)
        Me.tbInvINDateFrom.Name = "tbInvINDateFrom"
        Me.tbInvINDateFrom.NumbersOnly = False
        Me.tbInvINDateFrom.Size = New System.Drawing.Size(84, 20)
        Me.tbInvINDateFrom.TabIndex = 2
        Me.tbInvINDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbInvINDateTo
        '
        Me.tbInvINDateTo.BrowseButton = False
        Me.tbInvINDateTo.EnableEmpty = False
        Me.tbInvINDateTo.IsOperational = False
        Me.tbInvINDateTo.Location = New System.Drawing.Point(372, 40)
        Me.tbInvINDateTo.Name = "tbInvINDateTo"
        Me.tbInvINDateTo.NumbersOnly = False
        Me.tbInvINDateTo.Size = New System.Drawing.Size(84, 20)
        Me.tbInvINDateTo.TabIndex = 3
        Me.tbInvINDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbDeliveryDateTo
        '
        Me.tbDeliveryDateTo.BrowseButton = False
        Me.tbDeliveryDateTo.EnableEmpty = False
        Me.tbDeliveryDateTo.IsOperational = False
        Me.tbDeliveryDateTo.Location = New System.Drawing.Point(372, 66)
        Me.tbDeliveryDateTo.Name = "tbDeliveryDateTo"
        Me.tbDeliveryDateTo.NumbersOnly = False
        Me.tbDeliveryDateTo.Size = New System.Drawing.Size(84, 20)
        Me.tbDeliveryDateTo.TabIndex = 6
        Me.tbDeliveryDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbDeliveryDateFrom
        '
        Me.tbDeliveryDateFrom.BrowseButton = False
        Me.tbDeliveryDateFrom.EnableEmpty = False
        Me.tbDeliveryDateFrom.IsOperational = False
        Me.tbDeliveryDateFrom.Location = New System.Drawing.Point(282, 66)
        Me.tbDeliveryDateFrom.Name = "tbDeliveryDateFrom"
        Me.tbDeliveryDateFrom.NumbersOnly = False
        Me.tbDeliveryDateFrom.Size = New System.Drawing.Size(84, 20)
        Me.tbDeliveryDateFrom.TabIndex = 5
        Me.tbDeliveryDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbInvOUTDateTo
        '
        Me.tbInvOUTDateTo.BrowseButton = False
        Me.tbInvOUTDateTo.EnableEmpty = False
        Me.tbInvOUTDateTo.IsOperational = False
        Me.tbInvOUTDateTo.Location = New System.Drawing.Point(372, 92)
        Me.tbInvOUTDateTo.Name = "tbInvOUTDateTo"
        Me.tbInvOUTDateTo.NumbersOnly = False
        Me.tbInvOUTDateTo.Size = New System.Drawing.Size(84, 20)
        Me.tbInvOUTDateTo.TabIndex = 9
        Me.tbInvOUTDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbInvOUTDateFrom
        '
        Me.tbInvOUTDateFrom.BrowseButton = False
        Me.tbInvOUTDateFrom.EnableEmpty = False
        Me.tbInvOUTDateFrom.IsOperational = False
        Me.tbInvOUTDateFrom.Location = New System.Drawing.Point(282, 92)
        Me.tbInvOUTDateFrom.Name = "tbInvOUTDateFrom"
        Me.tbInvOUTDateFrom.NumbersOnly = False
        Me.tbInvOUTDateFrom.Size = New System.Drawing.Size(84, 20)
        Me.tbInvOUTDateFrom.TabIndex = 8
        Me.tbInvOUTDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbSaleDateTo
        '
        Me.tbSaleDateTo.BrowseButton = False
        Me.tbSaleDateTo.EnableEmpty = False
        Me.tbSaleDateTo.IsOperational = False
        Me.tbSaleDateTo.Location = New System.Drawing.Point(372, 118)
        Me.tbSaleDateTo.Name = "tbSaleDateTo"
        Me.tbSaleDateTo.NumbersOnly = False
        Me.tbSaleDateTo.Size = New System.Drawing.Size(84, 20)
        Me.tbSaleDateTo.TabIndex = 12
        Me.tbSaleDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbSaleDateFrom
        '
        Me.tbSaleDateFrom.BrowseButton = False
        Me.tbSaleDateFrom.EnableEmpty = False
        Me.tbSaleDateFrom.IsOperational = False
        Me.tbSaleDateFrom.Location = New System.Drawing.Point(282, 118)
        Me.tbSaleDateFrom.Name = "tbSaleDateFrom"
        Me.tbSaleDateFrom.NumbersOnly = False
        Me.tbSaleDateFrom.Size = New System.Drawing.Size(84, 20)
        Me.tbSaleDateFrom.TabIndex = 11
        Me.tbSaleDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(462, 6)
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
        Me.btnCancel.Location = New System.Drawing.Point(462, 33)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 22
        Me.btnCancel.Text = "Отказ"
        '
        'tbCreditNotesDateTo
        '
        Me.tbCreditNotesDateTo.BrowseButton = False
        Me.tbCreditNotesDateTo.EnableEmpty = False
        Me.tbCreditNotesDateTo.IsOperational = False
        Me.tbCreditNotesDateTo.Location = New System.Drawing.Point(372, 170)
        Me.tbCreditNotesDateTo.Name = "tbCreditNotesDateTo"
        Me.tbCreditNotesDateTo.NumbersOnly = False
        Me.tbCreditNotesDateTo.Size = New System.Drawing.Size(84, 20)
        Me.tbCreditNotesDateTo.TabIndex = 18
        Me.tbCreditNotesDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbCreditNotesDateFrom
        '
        Me.tbCreditNotesDateFrom.BrowseButton = False
        Me.tbCreditNotesDateFrom.EnableEmpty = False
        Me.tbCreditNotesDateFrom.IsOperational = False
        Me.tbCreditNotesDateFrom.Location = New System.Drawing.Point(282, 170)
        Me.tbCreditNotesDateFrom.Name = "tbCreditNotesDateFrom"
        Me.tbCreditNotesDateFrom.NumbersOnly = False
        Me.tbCreditNotesDateFrom.Size = New System.Drawing.Size(84, 20)
        Me.tbCreditNotesDateFrom.TabIndex = 17
        Me.tbCreditNotesDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbDebitNotesDateTo
        '
        Me.tbDebitNotesDateTo.BrowseButton = False
        Me.tbDebitNotesDateTo.EnableEmpty = False
        Me.tbDebitNotesDateTo.IsOperational = False
        Me.tbDebitNotesDateTo.Location = New System.Drawing.Point(372, 144)
        Me.tbDebitNotesDateTo.Name = "tbDebitNotesDateTo"
        Me.tbDebitNotesDateTo.NumbersOnly = False
        Me.tbDebitNotesDateTo.Size = New System.Drawing.Size(84, 20)
        Me.tbDebitNotesDateTo.TabIndex = 15
        Me.tbDebitNotesDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbDebitNotesDateFrom
        '
        Me.tbDebitNotesDateFrom.BrowseButton = False
        Me.tbDebitNotesDateFrom.EnableEmpty = False
        Me.tbDebitNotesDateFrom.IsOperational = False
        Me.tbDebitNotesDateFrom.Location = New System.Drawing.Point(282, 144)
        Me.tbDebitNotesDateFrom.Name = "tbDebitNotesDateFrom"
        Me.tbDebitNotesDateFrom.NumbersOnly = False
        Me.tbDebitNotesDateFrom.Size = New System.Drawing.Size(84, 20)
        Me.tbDebitNotesDateFrom.TabIndex = 14
        Me.tbDebitNotesDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chbCreditNotes
        '
        Me.chbCreditNotes.Checked = True
        Me.chbCreditNotes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbCreditNotes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbCreditNotes.Location = New System.Drawing.Point(6, 171)
        Me.chbCreditNotes.Name = "chbCreditNotes"
        Me.chbCreditNotes.Size = New System.Drawing.Size(162, 18)
        Me.chbCreditNotes.TabIndex = 16
        Me.chbCreditNotes.Text = "Кредитни известия"
        '
        'chbDebitNotes
        '
        Me.chbDebitNotes.Checked = True
        Me.chbDebitNotes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbDebitNotes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbDebitNotes.Location = New System.Drawing.Point(6, 145)
        Me.chbDebitNotes.Name = "chbDebitNotes"
        Me.chbDebitNotes.Size = New System.Drawing.Size(162, 18)
        Me.chbDebitNotes.TabIndex = 13
        Me.chbDebitNotes.Text = "Дебитни известия"
        '
        'chbAccountingValue
        '
        Me.chbAccountingValue.Checked = True
        Me.chbAccountingValue.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbAccountingValue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbAccountingValue.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbAccountingValue.Location = New System.Drawing.Point(174, 195)
        Me.chbAccountingValue.Name = "chbAccountingValue"
        Me.chbAccountingValue.Size = New System.Drawing.Size(187, 18)
        Me.chbAccountingValue.TabIndex = 20
        Me.chbAccountingValue.Text = "С добавяне на отчетна стойност"
        '
        'cmbProduct
        '
        Me.cmbProduct.DataSource = Nothing
        Me.cmbProduct.DisplayMember = ""
        Me.cmbProduct.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cmbProduct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProduct.DroppedDown = False
        Me.cmbProduct.IntegralHeight = True
        Me.cmbProduct.IsOperational = False
        Me.cmbProduct.ItemHeight = 15
        Me.cmbProduct.Location = New System.Drawing.Point(174, 6)
        Me.cmbProduct.MaxDropDownItems = 8
        Me.cmbProduct.MaxLength = 0
        Me.cmbProduct.Name = "cmbProduct"
        Me.cmbProduct.SelectedIndex = -1
        Me.cmbProduct.SelectedItem = Nothing
        Me.cmbProduct.SelectedValue = Nothing
        Me.cmbProduct.Size = New System.Drawing.Size(282, 19)
        Me.cmbProduct.TabIndex = 0
        Me.cmbProduct.ValueMember = ""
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
        Me.chbExportPayments.Location = New System.Drawing.Point(6, 195)
        Me.chbExportPayments.Name = "chbExportPayments"
        Me.chbExportPayments.Size = New System.Drawing.Size(162, 18)
        Me.chbExportPayments.TabIndex = 19
        Me.chbExportPayments.Text = "Експорт на плащания"
        '
        'cmbReceivedInvoicesFilter
        '
        Me.cmbReceivedInvoicesFilter.DataSource = Nothing
        Me.cmbReceivedInvoicesFilter.DisplayMember = ""
        Me.cmbReceivedInvoicesFilter.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cmbReceivedInvoicesFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbReceivedInvoicesFilter.DroppedDown = False
        Me.cmbReceivedInvoicesFilter.IntegralHeight = True
        Me.cmbReceivedInvoicesFilter.IsOperational = False
        Me.cmbReceivedInvoicesFilter.ItemHeight = 15
        Me.cmbReceivedInvoicesFilter.Location = New System.Drawing.Point(174, 41)
        Me.cmbReceivedInvoicesFilter.MaxDropDownItems = 8
        Me.cmbReceivedInvoicesFilter.MaxLength = 0
        Me.cmbReceivedInvoicesFilter.Name = "cmbReceivedInvoicesFilter"
        Me.cmbReceivedInvoicesFilter.SelectedIndex = -1
        Me.cmbReceivedInvoicesFilter.SelectedItem = Nothing
        Me.cmbReceivedInvoicesFilter.SelectedValue = Nothing
        Me.cmbReceivedInvoicesFilter.Size = New System.Drawing.Size(100, 19)
        Me.cmbReceivedInvoicesFilter.TabIndex = 23
        Me.cmbReceivedInvoicesFilter.ValueMember = ""
        '
        'cmbPurchasesFilter
        '
        Me.cmbPurchasesFilter.DataSource = Nothing
        Me.cmbPurchasesFilter.DisplayMember = ""
        Me.cmbPurchasesFilter.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cmbPurchasesFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPurchasesFilter.DroppedDown = False
        Me.cmbPurchasesFilter.IntegralHeight = True
        Me.cmbPurchasesFilter.IsOperational = False
        Me.cmbPurchasesFilter.ItemHeight = 15
        Me.cmbPurchasesFilter.Location = New System.Drawing.Point(174, 67)
        Me.cmbPurchasesFilter.MaxDropDownItems = 8
        Me.cmbPurchasesFilter.MaxLength = 0
        Me.cmbPurchasesFilter.Name = "cmbPurchasesFilter"
        Me.cmbPurchasesFilter.SelectedIndex = -1
        Me.cmbPurchasesFilter.SelectedItem = Nothing
        Me.cmbPurchasesFilter.SelectedValue = Nothing
        Me.cmbPurchasesFilter.Size = New System.Drawing.Size(100, 19)
        Me.cmbPurchasesFilter.TabIndex = 24
        Me.cmbPurchasesFilter.ValueMember = ""
        '
        'cmbIssuedInvoicesFilter
        '
        Me.cmbIssuedInvoicesFilter.DataSource = Nothing
        Me.cmbIssuedInvoicesFilter.DisplayMember = ""
        Me.cmbIssuedInvoicesFilter.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cmbIssuedInvoicesFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIssuedInvoicesFilter.DroppedDown = False
        Me.cmbIssuedInvoicesFilter.IntegralHeight = True
        Me.cmbIssuedInvoicesFilter.IsOperational = False
        Me.cmbIssuedInvoicesFilter.ItemHeight = 15
        Me.cmbIssuedInvoicesFilter.Location = New System.Drawing.Point(174, 93)
        Me.cmbIssuedInvoicesFilter.MaxDropDownItems = 8
        Me.cmbIssuedInvoicesFilter.MaxLength = 0
        Me.cmbIssuedInvoicesFilter.Name = "cmbIssuedInvoicesFilter"
        Me.cmbIssuedInvoicesFilter.SelectedIndex = -1
        Me.cmbIssuedInvoicesFilter.SelectedItem = Nothing
        Me.cmbIssuedInvoicesFilter.SelectedValue = Nothing
        Me.cmbIssuedInvoicesFilter.Size = New System.Drawing.Size(100, 19)
        Me.cmbIssuedInvoicesFilter.TabIndex = 25
        Me.cmbIssuedInvoicesFilter.ValueMember = ""
        '
        'cmbSalesFilter
        '
        Me.cmbSalesFilter.DataSource = Nothing
        Me.cmbSalesFilter.DisplayMember = ""
        Me.cmbSalesFilter.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cmbSalesFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSalesFilter.DroppedDown = False
        Me.cmbSalesFilter.IntegralHeight = True
        Me.cmbSalesFilter.IsOperational = False
        Me.cmbSalesFilter.ItemHeight = 15
        Me.cmbSalesFilter.Location = New System.Drawing.Point(174, 119)
        Me.cmbSalesFilter.MaxDropDownItems = 8
        Me.cmbSalesFilter.MaxLength = 0
        Me.cmbSalesFilter.Name = "cmbSalesFilter"
        Me.cmbSalesFilter.SelectedIndex = -1
        Me.cmbSalesFilter.SelectedItem = Nothing
        Me.cmbSalesFilter.SelectedValue = Nothing
        Me.cmbSalesFilter.Size = New System.Drawing.Size(100, 19)
        Me.cmbSalesFilter.TabIndex = 26
        Me.cmbSalesFilter.ValueMember = ""
        '
        'cmbDebitNotesFilter
        '
        Me.cmbDebitNotesFilter.DataSource = Nothing
        Me.cmbDebitNotesFilter.DisplayMember = ""
        Me.cmbDebitNotesFilter.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cmbDebitNotesFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDebitNotesFilter.DroppedDown = False
        Me.cmbDebitNotesFilter.IntegralHeight = True
        Me.cmbDebitNotesFilter.IsOperational = False
        Me.cmbDebitNotesFilter.ItemHeight = 15
        Me.cmbDebitNotesFilter.Location = New System.Drawing.Point(174, 145)
        Me.cmbDebitNotesFilter.MaxDropDownItems = 8
        Me.cmbDebitNotesFilter.MaxLength = 0
        Me.cmbDebitNotesFilter.Name = "cmbDebitNotesFilter"
        Me.cmbDebitNotesFilter.SelectedIndex = -1
        Me.cmbDebitNotesFilter.SelectedItem = Nothing
        Me.cmbDebitNotesFilter.SelectedValue = Nothing
        Me.cmbDebitNotesFilter.Size = New System.Drawing.Size(100, 19)
        Me.cmbDebitNotesFilter.TabIndex = 27
        Me.cmbDebitNotesFilter.ValueMember = ""
        '
        'cmbCreditNotesFilter
        '
        Me.cmbCreditNotesFilter.DataSource = Nothing
        Me.cmbCreditNotesFilter.DisplayMember = ""
        Me.cmbCreditNotesFilter.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cmbCreditNotesFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCreditNotesFilter.DroppedDown = False
        Me.cmbCreditNotesFilter.IntegralHeight = True
        Me.cmbCreditNotesFilter.IsOperational = False
        Me.cmbCreditNotesFilter.ItemHeight = 15
        Me.cmbCreditNotesFilter.Location = New System.Drawing.Point(174, 171)
        Me.cmbCreditNotesFilter.MaxDropDownItems = 8
        Me.cmbCreditNotesFilter.MaxLength = 0
        Me.cmbCreditNotesFilter.Name = "cmbCreditNotesFilter"
        Me.cmbCreditNotesFilter.SelectedIndex = -1
        Me.cmbCreditNotesFilter.SelectedItem = Nothing
        Me.cmbCreditNotesFilter.SelectedValue = Nothing
        Me.cmbCreditNotesFilter.Size = New System.Drawing.Size(100, 19)
        Me.cmbCreditNotesFilter.TabIndex = 28
        Me.cmbCreditNotesFilter.ValueMember = ""
        '
        'DeltaExportForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(544, 216)
        Me.Controls.Add(Me.cmbCreditNotesFilter)
        Me.Controls.Add(Me.cmbDebitNotesFilter)
        Me.Controls.Add(Me.cmbSalesFilter)
        Me.Controls.Add(Me.cmbIssuedInvoicesFilter)
        Me.Controls.Add(Me.cmbPurchasesFilter)
        Me.Controls.Add(Me.cmbReceivedInvoicesFilter)
        Me.Controls.Add(Me.chbExportPayments)
        Me.Controls.Add(Me.lblProduct)
        Me.Controls.Add(Me.cmbProduct)
        Me.Controls.Add(Me.chbAccountingValue)
        Me.Controls.Add(Me.tbCreditNotesDateTo)
        Me.Controls.Add(Me.tbCreditNotesDateFrom)
        Me.Controls.Add(Me.tbDebitNotesDateTo)
        Me.Controls.Add(Me.tbDebitNotesDateFrom)
        Me.Controls.Add(Me.chbCreditNotes)
        Me.Controls.Add(Me.chbDebitNotes)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.tbSaleDateTo)
        Me.Controls.Add(Me.tbSaleDateFrom)
        Me.Controls.Add(Me.tbInvOUTDateTo)
        Me.Controls.Add(Me.tbInvOUTDateFrom)
        Me.Controls.Add(Me.tbDeliveryDateTo)
        Me.Controls.Add(Me.tbDeliveryDateFrom)
        Me.Controls.Add(Me.tbInvINDateTo)
        Me.Controls.Add(Me.tbInvINDateFrom)
        Me.Controls.Add(Me.chbSales)
        Me.Controls.Add(Me.chbIvoiceOUT)
        Me.Controls.Add(Me.chbDelivery)
        Me.Controls.Add(Me.chbIvoiceIN)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DeltaExportForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Експорт към счетоводство"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chbIvoiceIN As Telbebex.Controls.MICheckBox
    Friend WithEvents chbDelivery As Telbebex.Controls.MICheckBox
    Friend WithEvents chbIvoiceOUT As Telbebex.Controls.MICheckBox
    Friend WithEvents chbSales As Telbebex.Controls.MICheckBox
    Friend WithEvents tbInvINDateFrom As Telbebex.Controls.MITextBox
    Friend WithEvents tbInvINDateTo As Telbebex.Controls.MITextBox
    Friend WithEvents tbDeliveryDateTo As Telbebex.Controls.MITextBox
    Friend WithEvents tbDeliveryDateFrom As Telbebex.Controls.MITextBox
    Friend WithEvents tbInvOUTDateTo As Telbebex.Controls.MITextBox
    Friend WithEvents tbInvOUTDateFrom As Telbebex.Controls.MITextBox
    Friend WithEvents tbSaleDateTo As Telbebex.Controls.MITextBox
    Friend WithEvents tbSaleDateFrom As Telbebex.Controls.MITextBox
    Friend WithEvents btnOK As Telbebex.Controls.MIButton
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents tbCreditNotesDateTo As Telbebex.Controls.MITextBox
    Friend WithEvents tbCreditNotesDateFrom As Telbebex.Controls.MITextBox
    Friend WithEvents tbDebitNotesDateTo As Telbebex.Controls.MITextBox
    Friend WithEvents tbDebitNotesDateFrom As Telbebex.Controls.MITextBox
    Friend WithEvents chbCreditNotes As Telbebex.Controls.MICheckBox
    Friend WithEvents chbDebitNotes As Telbebex.Controls.MICheckBox
    Friend WithEvents cmbProduct As Telbebex.Controls.MIComboBox
    Friend WithEvents chbAccountingValue As Telbebex.Controls.MICheckBox
    Friend WithEvents lblProduct As Telbebex.Controls.MILabel
    Friend WithEvents chbExportPayments As Telbebex.Controls.MICheckBox
    Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents cmbReceivedInvoicesFilter As Telbebex.Controls.MIComboBox
    Friend WithEvents cmbPurchasesFilter As Telbebex.Controls.MIComboBox
    Friend WithEvents cmbIssuedInvoicesFilter As Telbebex.Controls.MIComboBox
    Friend WithEvents cmbSalesFilter As Telbebex.Controls.MIComboBox
    Friend WithEvents cmbDebitNotesFilter As Telbebex.Controls.MIComboBox
    Friend WithEvents cmbCreditNotesFilter As Telbebex.Controls.MIComboBox
End Class
End Namespace
