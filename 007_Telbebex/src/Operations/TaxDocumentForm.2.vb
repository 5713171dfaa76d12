Imports Telbebex.Resources
Imports Telbebex.Common
Imports Telbebex.Common.Common
Imports Telbebex.CommonDatabase
Imports Telbebex.Controls
Imports Telbebex.Nomenclatures.Nomenclature
Imports Telbebex.Nomenclatures.Providers
Imports Telbebex.Nomenclatures.People
Imports Telbebex.Nomenclatures.Services

Namespace Operations
    Partial Public Class TaxDocumentForm
        Inherits MIForm

#Region " Windows Form Designer Generated Code "
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaxDocumentForm))
            Me.lbDealPlace = New Telbebex.Controls.MILabel()
            Me.cbDealPlace = New Telbebex.Controls.MIComboBox()
            Me.cbDescription = New Telbebex.Controls.MIComboBox()
            Me.lblDescription = New Telbebex.Controls.MILabel()
            Me.btnOK = New Telbebex.Controls.MIButton()
            Me.btnCancel = New Telbebex.Controls.MIButton()
            Me.grpCopies = New Telbebex.Controls.MIGroupBox()
            Me.rbOriginalOnly = New Telbebex.Controls.MIRadioButton()
            Me.rbOriginal2 = New Telbebex.Controls.MIRadioButton()
            Me.rbOriginal = New Telbebex.Controls.MIRadioButton()
            Me.rbCopy = New Telbebex.Controls.MIRadioButton()
            Me.cbReason = New Telbebex.Controls.MIComboBox()
            Me.cbPaymentType = New Telbebex.Controls.MIComboBox()
            Me.lblPayment = New Telbebex.Controls.MILabel()
            Me.cbProvider = New Telbebex.Controls.MIComboBox()
            Me.cbEGN = New Telbebex.Controls.MIComboBox()
            Me.cbRecipient = New Telbebex.Controls.MIComboBox()
            Me.InvoiceErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
            Me.lblReason = New Telbebex.Controls.MILabel()
            Me.grpAdditional = New Telbebex.Controls.MIGroupBox()
            Me.tbTaxDate = New Telbebex.Controls.MITextBox(Me.components)
            Me.lblTaxDate = New Telbebex.Controls.MILabel()
            Me.grpPrint = New Telbebex.Controls.MIGroupBox()
            Me.chbSendDocByEMail = New Telbebex.Controls.MICheckBox()
            Me.chbElectronicInvoice = New Telbebex.Controls.MICheckBox()
            Me.chbDocGrouping = New Telbebex.Controls.MICheckBox()
            Me.chbToCashDevice = New Telbebex.Controls.MICheckBox()
            Me.grpBase = New Telbebex.Controls.MIGroupBox()
            Me.tbExternalInvoiceDate = New Telbebex.Controls.MITextBox(Me.components)
            Me.tbExternalInvoiceNumber = New Telbebex.Controls.MITextBox(Me.components)
            Me.tbDate = New Telbebex.Controls.MITextBox(Me.components)
            Me.tbNumber = New Telbebex.Controls.MITextBox(Me.components)
            Me.btnRefreshInvoiceNo = New Telbebex.Controls.MIButton()
            Me.lbExternalInvoiceDate = New Telbebex.Controls.MILabel()
            Me.lbExternalInvoiceNumber = New Telbebex.Controls.MILabel()
            Me.lbComposer = New Telbebex.Controls.MILabel()
            Me.lbEGN = New Telbebex.Controls.MILabel()
            Me.lbRecipient = New Telbebex.Controls.MILabel()
            Me.lblDate = New Telbebex.Controls.MILabel()
            Me.lblNumber = New Telbebex.Controls.MILabel()
            Me.grpInformation = New Telbebex.Controls.MIGroupBox()
            Me.lblPartnerPreview = New Telbebex.Controls.MILabel()
            Me.lblTotalSum = New Telbebex.Controls.MILabel()
            Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
            Me.grpCopies.SuspendLayout()
            CType(Me.InvoiceErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.grpAdditional.SuspendLayout()
            Me.grpPrint.SuspendLayout()
            Me.grpBase.SuspendLayout()
            Me.grpInformation.SuspendLayout()
            Me.SuspendLayout()
            '
            'lbDealPlace
            '
            Me.InvoiceErrorProvider.SetIconAlignment(Me.lbDealPlace, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.lbDealPlace.Location = New System.Drawing.Point(6, 103)
            Me.lbDealPlace.Name = "lbDealPlace"
            Me.lbDealPlace.Size = New System.Drawing.Size(84, 13)
            Me.lbDealPlace.TabIndex = 18
            Me.lbDealPlace.Text = "Място"
            Me.lbDealPlace.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'cbDealPlace
            '
            Me.cbDealPlace.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
            Me.cbDealPlace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.InvoiceErrorProvider.SetIconAlignment(Me.cbDealPlace, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.cbDealPlace.Location = New System.Drawing.Point(87, 96)
            Me.cbDealPlace.MaxDropDownItems = 8
            Me.cbDealPlace.MaxLength = 255
            Me.cbDealPlace.Name = "cbDealPlace"
            Me.cbDealPlace.Size = New System.Drawing.Size(423, 20)
            Me.cbDealPlace.TabIndex = 17
            '
            'cbDescription
            '
            Me.cbDescription.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
            Me.cbDescription.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.InvoiceErrorProvider.SetIconAlignment(Me.cbDescription, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.cbDescription.Location = New System.Drawing.Point(87, 70)
            Me.cbDescription.MaxDropDownItems = 8
            Me.cbDescription.MaxLength = 255
            Me.cbDescription.Name = "cbDescription"
            Me.cbDescription.Size = New System.Drawing.Size(423, 20)
            Me.cbDescription.TabIndex = 16
            '
            'lblDescription
            '
            Me.InvoiceErrorProvider.SetIconAlignment(Me.lblDescription, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.lblDescription.Location = New System.Drawing.Point(6, 76)
            Me.lblDescription.Name = "lblDescription"
            Me.lblDescription.Size = New System.Drawing.Size(75, 13)
            Me.lblDescription.TabIndex = 21
            Me.lblDescription.Text = "Описание"
            Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'btnOK
            '
            Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.InvoiceErrorProvider.SetIconAlignment(Me.btnOK, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.btnOK.IsComboButton = False
            Me.btnOK.Location = New System.Drawing.Point(191, 392)
            Me.btnOK.Name = "btnOK"
            Me.btnOK.Size = New System.Drawing.Size(75, 23)
            Me.btnOK.TabIndex = 18
            Me.btnOK.Text = "ОК"
            Me.TelbebexToolTip.SetToolTip(Me.btnOK, "Записва данните и затваря прозореца")
            '
            'btnCancel
            '
            Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.InvoiceErrorProvider.SetIconAlignment(Me.btnCancel, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.btnCancel.IsComboButton = False
            Me.btnCancel.Location = New System.Drawing.Point(269, 392)
            Me.btnCancel.Name = "btnCancel"
            Me.btnCancel.Size = New System.Drawing.Size(75, 23)
            Me.btnCancel.TabIndex = 19
            Me.btnCancel.Text = "Отказ"
            Me.TelbebexToolTip.SetToolTip(Me.btnCancel, "Затваря прозореца без запис на данните")
            '
            'grpCopies
            '
            Me.grpCopies.BackColor = System.Drawing.SystemColors.Control
            Me.grpCopies.Controls.Add(Me.rbOriginalOnly)
            Me.grpCopies.Controls.Add(Me.rbOriginal2)
            Me.grpCopies.Controls.Add(Me.rbOriginal)
            Me.grpCopies.Controls.Add(Me.rbCopy)
            Me.InvoiceErrorProvider.SetIconAlignment(Me.grpCopies, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.grpCopies.Location = New System.Drawing.Point(366, 56)
            Me.grpCopies.Name = "grpCopies"
            Me.grpCopies.Size = New System.Drawing.Size(162, 90)
            Me.grpCopies.TabIndex = 3
            Me.grpCopies.TabStop = False
            Me.grpCopies.Text = "Копия"
            '
            'rbOriginalOnly
            '
            Me.rbOriginalOnly.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.InvoiceErrorProvider.SetIconAlignment(Me.rbOriginalOnly, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.rbOriginalOnly.Location = New System.Drawing.Point(6, 33)
            Me.rbOriginalOnly.Name = "rbOriginalOnly"
            Me.rbOriginalOnly.Size = New System.Drawing.Size(150, 16)
            Me.rbOriginalOnly.TabIndex = 8
            Me.rbOriginalOnly.Text = "Оригинал"
            '
            'rbOriginal2
            '
            Me.rbOriginal2.Checked = True
            Me.rbOriginal2.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.InvoiceErrorProvider.SetIconAlignment(Me.rbOriginal2, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.rbOriginal2.Location = New System.Drawing.Point(6, 69)
            Me.rbOriginal2.Name = "rbOriginal2"
            Me.rbOriginal2.Size = New System.Drawing.Size(154, 16)
            Me.rbOriginal2.TabIndex = 10
            Me.rbOriginal2.TabStop = True
            Me.rbOriginal2.Text = "Оригинал + 2 копия"
            '
            'rbOriginal
            '
            Me.rbOriginal.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.InvoiceErrorProvider.SetIconAlignment(Me.rbOriginal, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.rbOriginal.Location = New System.Drawing.Point(6, 51)
            Me.rbOriginal.Name = "rbOriginal"
            Me.rbOriginal.Size = New System.Drawing.Size(150, 16)
            Me.rbOriginal.TabIndex = 9
            Me.rbOriginal.Text = "Оригинал + копие"
            '
            'rbCopy
            '
            Me.rbCopy.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.InvoiceErrorProvider.SetIconAlignment(Me.rbCopy, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.rbCopy.Location = New System.Drawing.Point(6, 15)
            Me.rbCopy.Name = "rbCopy"
            Me.rbCopy.Size = New System.Drawing.Size(150, 16)
            Me.rbCopy.TabIndex = 7
            Me.rbCopy.Text = "Копие"
            '
            'cbReason
            '
            Me.cbReason.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
            Me.cbReason.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.InvoiceErrorProvider.SetIconAlignment(Me.cbReason, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.cbReason.Location = New System.Drawing.Point(87, 45)
            Me.cbReason.MaxDropDownItems = 8
            Me.cbReason.MaxLength = 255
            Me.cbReason.Name = "cbReason"
            Me.cbReason.Size = New System.Drawing.Size(423, 21)
            Me.cbReason.TabIndex = 15
            '
            'cbPaymentType
            '
            Me.cbPaymentType.DataSource = Nothing
            Me.cbPaymentType.DisplayMember = ""
            Me.cbPaymentType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
            Me.cbPaymentType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.InvoiceErrorProvider.SetIconAlignment(Me.cbPaymentType, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.cbPaymentType.IntegralHeight = True
            Me.cbPaymentType.ItemHeight = 15
            Me.cbPaymentType.Location = New System.Drawing.Point(87, 18)
            Me.cbPaymentType.MaxDropDownItems = 8
            Me.cbPaymentType.MaxLength = 0
            Me.cbPaymentType.Name = "cbPaymentType"
            Me.cbPaymentType.SelectedIndex = -1
            Me.cbPaymentType.SelectedItem = Nothing
            Me.cbPaymentType.SelectedValue = Nothing
            Me.cbPaymentType.Size = New System.Drawing.Size(136, 19)
            Me.cbPaymentType.TabIndex = 13
            Me.cbPaymentType.ValueMember = ""
            '
            'lblPayment
            '
            Me.InvoiceErrorProvider.SetIconAlignment(Me.lblPayment, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.lblPayment.Location = New System.Drawing.Point(6, 21)
            Me.lblPayment.Name = "lblPayment"
            Me.lblPayment.Size = New System.Drawing.Size(75, 13)
            Me.lblPayment.TabIndex = 19
            Me.lblPayment.Text = "Плащане"
            '
            'cbProvider
            '
            Me.cbProvider.DataSource = Nothing
            Me.cbProvider.DisplayMember = ""
            Me.cbProvider.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
            Me.cbProvider.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.InvoiceErrorProvider.SetIconAlignment(Me.cbProvider, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.cbProvider.IntegralHeight = True
            Me.cbProvider.ItemHeight = 13
            Me.cbProvider.Location = New System.Drawing.Point(92, 126)
            Me.cbProvider.MaxDropDownItems = 8
            Me.cbProvider.MaxLength = 255
            Me.cbProvider.Name = "cbProvider"
            Me.cbProvider.SelectedIndex = -1
            Me.cbProvider.SelectedItem = Nothing
            Me.cbProvider.SelectedValue = Nothing
            Me.cbProvider.Size = New System.Drawing.Size(250, 21)
            Me.cbProvider.TabIndex = 6
            Me.cbProvider.ValueMember = ""
            '
            'cbEGN
            '
            Me.cbEGN.DataSource = Nothing
            Me.cbEGN.DisplayMember = ""
            Me.cbEGN.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
            Me.cbEGN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.InvoiceErrorProvider.SetIconAlignment(Me.cbEGN, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.cbEGN.IntegralHeight = True
            Me.cbEGN.ItemHeight = 13
            Me.cbEGN.Location = New System.Drawing.Point(92, 99)
            Me.cbEGN.MaxDropDownItems = 8
            Me.cbEGN.MaxLength = 255
            Me.cbEGN.Name = "cbEGN"
            Me.cbEGN.SelectedIndex = -1
            Me.cbEGN.SelectedItem = Nothing
            Me.cbEGN.SelectedValue = Nothing
            Me.cbEGN.Size = New System.Drawing.Size(250, 21)
            Me.cbEGN.TabIndex = 5
            Me.cbEGN.ValueMember = ""
            '
            'cbRecipient
            '
            Me.cbRecipient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.InvoiceErrorProvider.SetIconAlignment(Me.cbRecipient, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.cbRecipient.Location = New System.Drawing.Point(92, 72)
            Me.cbRecipient.MaxLength = 255
            Me.cbRecipient.Name = "cbRecipient"
            Me.cbRecipient.Size = New System.Drawing.Size(250, 21)
            Me.cbRecipient.TabIndex = 4
            '
            'InvoiceErrorProvider
            '
            Me.InvoiceErrorProvider.ContainerControl = Me
            Me.InvoiceErrorProvider.Icon = CType(resources.GetObject("InvoiceErrorProvider.Icon"), System.Drawing.Icon)
            '
            'lblReason
            '
            Me.InvoiceErrorProvider.SetIconAlignment(Me.lblReason, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.lblReason.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.lblReason.Location = New System.Drawing.Point(6, 49)
            Me.lblReason.Name = "lblReason"
            Me.lblReason.Size = New System.Drawing.Size(75, 13)
            Me.lblReason.TabIndex = 20
            Me.lblReason.Text = "Основание"
            Me.lblReason.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'grpAdditional
            '
            Me.grpAdditional.BackColor = System.Drawing.SystemColors.Control
            Me.grpAdditional.Controls.Add(Me.cbReason)
            Me.grpAdditional.Controls.Add(Me.tbTaxDate)
            Me.grpAdditional.Controls.Add(Me.lblTaxDate)
            Me.grpAdditional.Controls.Add(Me.cbDealPlace)
            Me.grpAdditional.Controls.Add(Me.cbPaymentType)
            Me.grpAdditional.Controls.Add(Me.lbDealPlace)
            Me.grpAdditional.Controls.Add(Me.lblPayment)
            Me.grpAdditional.Controls.Add(Me.lblReason)
            Me.grpAdditional.Controls.Add(Me.lblDescription)
            Me.grpAdditional.Controls.Add(Me.cbDescription)
            Me.InvoiceErrorProvider.SetIconAlignment(Me.grpAdditional, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.grpAdditional.Location = New System.Drawing.Point(6, 259)
            Me.grpAdditional.Name = "grpAdditional"
            Me.grpAdditional.Size = New System.Drawing.Size(522, 129)
            Me.grpAdditional.TabIndex = 2
            Me.grpAdditional.TabStop = False
            Me.grpAdditional.Text = "Допълнителни"
            '
            'tbTaxDate
            '
            Me.tbTaxDate.BrowseButton = False
            Me.tbTaxDate.EnableEmpty = False
            Me.InvoiceErrorProvider.SetIconAlignment(Me.tbTaxDate, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.tbTaxDate.IsOperational = False
            Me.tbTaxDate.Location = New System.Drawing.Point(406, 18)
            Me.tbTaxDate.MaxLength = 10
            Me.tbTaxDate.Name = "tbTaxDate"
            Me.tbTaxDate.NumbersOnly = False
            Me.tbTaxDate.Size = New System.Drawing.Size(104, 20)
            Me.tbTaxDate.TabIndex = 14
            Me.tbTaxDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
            '
            'lblTaxDate
            '
            Me.InvoiceErrorProvider.SetIconAlignment(Me.lblTaxDate, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.lblTaxDate.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.lblTaxDate.Location = New System.Drawing.Point(258, 20)
            Me.lblTaxDate.Name = "lblTaxDate"
            Me.lblTaxDate.Size = New System.Drawing.Size(144, 13)
            Me.lblTaxDate.TabIndex = 15
            Me.lblTaxDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.lblTaxDate.Text = "Дата на данъчно събитие"
            '
            'grpPrint
            '
            Me.grpPrint.BackColor = System.Drawing.SystemColors.Control
            Me.grpPrint.Controls.Add(Me.chbSendDocByEMail)
            Me.grpPrint.Controls.Add(Me.chbElectronicInvoice)
            Me.grpPrint.Controls.Add(Me.chbDocGrouping)
            Me.grpPrint.Controls.Add(Me.chbToCashDevice)
            Me.InvoiceErrorProvider.SetIconAlignment(Me.grpPrint, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.grpPrint.Location = New System.Drawing.Point(366, 152)
            Me.grpPrint.Name = "grpPrint"
            Me.grpPrint.Size = New System.Drawing.Size(162, 103)
            Me.grpPrint.TabIndex = 0
            Me.grpPrint.TabStop = False
            Me.grpPrint.Text = "Печат"
            '
            'chbSendDocByEMail
            '
            Me.chbSendDocByEMail.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.InvoiceErrorProvider.SetIconAlignment(Me.chbSendDocByEMail, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.chbSendDocByEMail.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.chbSendDocByEMail.Location = New System.Drawing.Point(6, 73)
            Me.chbSendDocByEMail.Name = "chbSendDocByEMail"
            Me.chbSendDocByEMail.Size = New System.Drawing.Size(150, 27)
            Me.chbSendDocByEMail.TabIndex = 14
            Me.chbSendDocByEMail.Text = "Изпращане на документа по e-mail"
            Me.chbSendDocByEMail.TextAlign = System.Drawing.ContentAlignment.TopLeft
            '
            'chbElectronicInvoice
            '
            Me.chbElectronicInvoice.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.InvoiceErrorProvider.SetIconAlignment(Me.chbElectronicInvoice, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.chbElectronicInvoice.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.chbElectronicInvoice.Location = New System.Drawing.Point(6, 55)
            Me.chbElectronicInvoice.Name = "chbElectronicInvoice"
            Me.chbElectronicInvoice.Size = New System.Drawing.Size(150, 14)
            Me.chbElectronicInvoice.TabIndex = 13
            Me.chbElectronicInvoice.Text = "Електронна фактура"
            '
            'chbDocGrouping
            '
            Me.chbDocGrouping.Checked = True
            Me.chbDocGrouping.CheckState = System.Windows.Forms.CheckState.Checked
            Me.chbDocGrouping.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.InvoiceErrorProvider.SetIconAlignment(Me.chbDocGrouping, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.chbDocGrouping.Location = New System.Drawing.Point(6, 15)
            Me.chbDocGrouping.Name = "chbDocGrouping"
            Me.chbDocGrouping.Size = New System.Drawing.Size(150, 17)
            Me.chbDocGrouping.TabIndex = 11
            Me.chbDocGrouping.Text = "Групиране при печат"
            '
            'chbToCashDevice
            '
            Me.chbToCashDevice.Checked = True
            Me.chbToCashDevice.CheckState = System.Windows.Forms.CheckState.Checked
            Me.chbToCashDevice.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.InvoiceErrorProvider.SetIconAlignment(Me.chbToCashDevice, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.chbToCashDevice.Location = New System.Drawing.Point(6, 36)
            Me.chbToCashDevice.Name = "chbToCashDevice"
            Me.chbToCashDevice.Size = New System.Drawing.Size(150, 14)
            Me.chbToCashDevice.TabIndex = 12
            Me.chbToCashDevice.Text = "Към касов апарат"
            '
            'grpBase
            '
            Me.grpBase.BackColor = System.Drawing.SystemColors.Control
            Me.grpBase.Controls.Add(Me.tbExternalInvoiceDate)
            Me.grpBase.Controls.Add(Me.tbExternalInvoiceNumber)
            Me.grpBase.Controls.Add(Me.tbDate)
            Me.grpBase.Controls.Add(Me.tbNumber)
            Me.grpBase.Controls.Add(Me.btnRefreshInvoiceNo)
            Me.grpBase.Controls.Add(Me.cbRecipient)
            Me.grpBase.Controls.Add(Me.lbExternalInvoiceDate)
            Me.grpBase.Controls.Add(Me.cbEGN)
            Me.grpBase.Controls.Add(Me.lbExternalInvoiceNumber)
            Me.grpBase.Controls.Add(Me.cbProvider)
            Me.grpBase.Controls.Add(Me.lbComposer)
            Me.grpBase.Controls.Add(Me.lbEGN)
            Me.grpBase.Controls.Add(Me.lbRecipient)
            Me.grpBase.Controls.Add(Me.lblDate)
            Me.grpBase.Controls.Add(Me.lblNumber)
            Me.InvoiceErrorProvider.SetIconAlignment(Me.grpBase, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.grpBase.Location = New System.Drawing.Point(6, 56)
            Me.grpBase.Name = "grpBase"
            Me.grpBase.Size = New System.Drawing.Size(352, 199)
            Me.grpBase.TabIndex = 0
            Me.grpBase.TabStop = False
            Me.grpBase.Text = "Основни"
            '
            'tbExternalInvoiceDate
            '
            Me.tbExternalInvoiceDate.BrowseButton = False
            Me.tbExternalInvoiceDate.EnableEmpty = False
            Me.InvoiceErrorProvider.SetIconAlignment(Me.tbExternalInvoiceDate, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.tbExternalInvoiceDate.IsOperational = False
            Me.tbExternalInvoiceDate.Location = New System.Drawing.Point(258, 45)
            Me.tbExternalInvoiceDate.Name = "tbExternalInvoiceDate"
            Me.tbExternalInvoiceDate.NumbersOnly = False
            Me.tbExternalInvoiceDate.Size = New System.Drawing.Size(84, 20)
            Me.tbExternalInvoiceDate.TabIndex = 3
            Me.tbExternalInvoiceDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
            '
            'tbExternalInvoiceNumber
            '
            Me.tbExternalInvoiceNumber.BrowseButton = False
            Me.tbExternalInvoiceNumber.EnableEmpty = False
            Me.InvoiceErrorProvider.SetIconAlignment(Me.tbExternalInvoiceNumber, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.tbExternalInvoiceNumber.MaxLength = 10
            Me.tbExternalInvoiceNumber.Location = New System.Drawing.Point(92, 45)
            Me.tbExternalInvoiceNumber.Name = "tbExternalInvoiceNumber"
            Me.tbExternalInvoiceNumber.NumbersOnly = False
            Me.tbExternalInvoiceNumber.Size = New System.Drawing.Size(100, 20)
            Me.tbExternalInvoiceNumber.TabIndex = 2
            '
            'tbDate
            '
            Me.tbDate.BrowseButton = False
            Me.tbDate.EnableEmpty = False
            Me.InvoiceErrorProvider.SetIconAlignment(Me.tbDate, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.tbDate.IsOperational = False
            Me.tbDate.Location = New System.Drawing.Point(258, 18)
            Me.tbDate.Name = "tbDate"
            Me.tbDate.NumbersOnly = False
            Me.tbDate.Size = New System.Drawing.Size(84, 20)
            Me.tbDate.TabIndex = 1
            Me.tbDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
            '
            'btnRefreshInvoiceNo
            '
            Me.btnRefreshInvoiceNo.Location = New System.Drawing.Point(172, 16)
            Me.btnRefreshInvoiceNo.Name = "btnRefreshInvoiceNo"
            Me.btnRefreshInvoiceNo.Size = New System.Drawing.Size(22, 22)
            Me.btnRefreshInvoiceNo.TabStop = False
            Me.btnRefreshInvoiceNo.Image = CType(resources.GetObject("btnRefreshInvoiceNo.Image"), System.Drawing.Image)
            Me.TelbebexToolTip.SetToolTip(Me.btnRefreshInvoiceNo, "Опреснява номера на фактурата")
            '
            'tbNumber
            '
            Me.tbNumber.BrowseButton = False
            Me.tbNumber.EnableEmpty = False
            Me.InvoiceErrorProvider.SetIconAlignment(Me.tbNumber, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.tbNumber.IsOperational = False
            Me.tbNumber.Location = New System.Drawing.Point(92, 18)
            Me.tbNumber.MaxLength = 10
            Me.tbNumber.Name = "tbNumber"
            Me.tbNumber.NumbersOnly = False
            Me.tbNumber.Size = New System.Drawing.Size(78, 20)
            Me.tbNumber.TabIndex = 0
            '
            'lbExternalInvoiceDate
            '
            Me.InvoiceErrorProvider.SetIconAlignment(Me.lbExternalInvoiceDate, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.lbExternalInvoiceDate.Location = New System.Drawing.Point(182, 49)
            Me.lbExternalInvoiceDate.Name = "lbExternalInvoiceDate"
            Me.lbExternalInvoiceDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.lbExternalInvoiceDate.Size = New System.Drawing.Size(72, 13)
            Me.lbExternalInvoiceDate.TabIndex = 112
            Me.lbExternalInvoiceDate.Text = "От дата"
            '
            'lbExternalInvoiceNumber
            '
            Me.InvoiceErrorProvider.SetIconAlignment(Me.lbExternalInvoiceNumber, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.lbExternalInvoiceNumber.Location = New System.Drawing.Point(6, 47)
            Me.lbExternalInvoiceNumber.Name = "lbExternalInvoiceNumber"
            Me.lbExternalInvoiceNumber.Size = New System.Drawing.Size(84, 13)
            Me.lbExternalInvoiceNumber.TabIndex = 111
            Me.lbExternalInvoiceNumber.Text = "Към фактура"
            '
            'lbComposer
            '
            Me.InvoiceErrorProvider.SetIconAlignment(Me.lbComposer, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.lbComposer.Location = New System.Drawing.Point(6, 130)
            Me.lbComposer.Name = "lbComposer"
            Me.lbComposer.Size = New System.Drawing.Size(84, 13)
            Me.lbComposer.TabIndex = 110
            Me.lbComposer.Text = "Съставил"
            '
            'lbEGN
            '
            Me.InvoiceErrorProvider.SetIconAlignment(Me.lbEGN, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.lbEGN.Location = New System.Drawing.Point(6, 103)
            Me.lbEGN.Name = "lbEGN"
            Me.lbEGN.Size = New System.Drawing.Size(84, 13)
            Me.lbEGN.TabIndex = 109
            Me.lbEGN.Text = "ЕГН/Л.К."
            '
            'lbRecipient
            '
            Me.InvoiceErrorProvider.SetIconAlignment(Me.lbRecipient, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.lbRecipient.Location = New System.Drawing.Point(6, 76)
            Me.lbRecipient.Name = "lbRecipient"
            Me.lbRecipient.Size = New System.Drawing.Size(84, 13)
            Me.lbRecipient.TabIndex = 108
            Me.lbRecipient.Text = "Получател"
            '
            'lblDate
            '
            Me.InvoiceErrorProvider.SetIconAlignment(Me.lblDate, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.lblDate.Location = New System.Drawing.Point(186, 22)
            Me.lblDate.Name = "lblDate"
            Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.lblDate.Size = New System.Drawing.Size(65, 13)
            Me.lblDate.TabIndex = 107
            Me.lblDate.Text = "Дата"
            '
            'lblNumber
            '
            Me.InvoiceErrorProvider.SetIconAlignment(Me.lblNumber, System.Windows.Forms.ErrorIconAlignment.TopLeft)
            Me.lblNumber.Location = New System.Drawing.Point(6, 22)
            Me.lblNumber.Name = "lblNumber"
            Me.lblNumber.Size = New System.Drawing.Size(84, 13)
            Me.lblNumber.TabIndex = 106
            Me.lblNumber.Text = "Номер"
            '
            'grpInformation
            '
            Me.grpInformation.BackColor = System.Drawing.SystemColors.Control
            Me.grpInformation.Controls.Add(Me.lblPartnerPreview)
            Me.grpInformation.Controls.Add(Me.lblTotalSum)
            Me.grpInformation.Location = New System.Drawing.Point(6, 6)
            Me.grpInformation.Name = "grpInformation"
            Me.grpInformation.Size = New System.Drawing.Size(522, 46)
            Me.grpInformation.TabIndex = 2
            Me.grpInformation.TabStop = False
            Me.grpInformation.Text = "Информация"
            '
            'lblPartnerPreview
            '
            Me.lblPartnerPreview.Location = New System.Drawing.Point(6, 12)
            Me.lblPartnerPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
            Me.lblPartnerPreview.Name = "lblPartner"
            Me.lblPartnerPreview.Size = New System.Drawing.Size(340, 32)
            Me.lblPartnerPreview.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.lblPartnerPreview.Text = "Партньор"
            '
            'lblTotalSum
            '
            Me.lblTotalSum.Location = New System.Drawing.Point(378, 12)
            Me.lblTotalSum.Name = "lblTotalSum"
            Me.lblTotalSum.Size = New System.Drawing.Size(140, 32)
            Me.lblTotalSum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.lblTotalSum.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
            Me.lblTotalSum.TabIndex = 1
            Me.lblTotalSum.Text = "TotalSum"
            Me.lblTotalSum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'TaxDocumentForm
            '
            Me.AcceptButton = Me.btnOK
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.CancelButton = Me.btnCancel
            Me.ClientSize = New System.Drawing.Size(534, 423)
            Me.Controls.Add(Me.grpPrint)
            Me.Controls.Add(Me.grpInformation)
            Me.Controls.Add(Me.grpBase)
            Me.Controls.Add(Me.grpAdditional)
            Me.Controls.Add(Me.grpCopies)
            Me.Controls.Add(Me.btnOK)
            Me.Controls.Add(Me.btnCancel)
            Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.KeyPreview = True
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "TaxDocumentForm"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Параметри на фактурата"
            Telbebex.Resources.Dictionary.ApplyResources(Me)
            Me.grpCopies.ResumeLayout(False)
            CType(Me.InvoiceErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
            Me.grpAdditional.ResumeLayout(False)
            Me.grpAdditional.PerformLayout()
            Me.grpPrint.ResumeLayout(False)
            Me.grpBase.ResumeLayout(False)
            Me.grpBase.PerformLayout()
            Me.grpInformation.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub
#End Region

    End Class
End Namespace
