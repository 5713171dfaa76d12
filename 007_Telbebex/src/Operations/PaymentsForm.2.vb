Namespace Operations
Partial Public Class PaymentsForm
    Inherits Telbebex.Controls.MIForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PaymentsForm))
        Me.dgView = New Telbebex.Controls.MIDataGridView()
        Me.lbSearch = New Telbebex.Controls.MILabel()
        Me.btnOK = New Telbebex.Controls.MIButton()
        Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.rdbByCompany = New Telbebex.Controls.MIRadioButton()
        Me.rdbByOperType = New Telbebex.Controls.MIRadioButton()
        Me.rdbByDocument = New Telbebex.Controls.MIRadioButton()
        Me.rdbByRemaining = New Telbebex.Controls.MIRadioButton()
        Me.rdbByObject = New Telbebex.Controls.MIRadioButton()
        Me.rdbByExternalInvoiceNo = New Telbebex.Controls.MIRadioButton()
        Me.chbFilter = New Telbebex.Controls.MICheckBox()
        Me.btnPay = New Telbebex.Controls.MIButton()
        Me.btnEdit = New Telbebex.Controls.MIButton()
        Me.btnNotice = New Telbebex.Controls.MIButton()
        Me.btnGroupPayment = New Telbebex.Controls.MIButton()
        Me.rdbByInvoiceNo = New Telbebex.Controls.MIRadioButton()
        Me.lbSearchText = New Telbebex.Controls.MILabel()
        Me.grpSortOrder = New Telbebex.Controls.MIGroupBox()
        Me.lblPaymentsShortcuts = New Telbebex.Controls.MILabel()
        Me.chbOrderDesc = New Telbebex.Controls.MICheckBox()
        Me.cbPaymentStatus = New Telbebex.Controls.MIComboBox()
        Me.ucDateFilter = New Telbebex.Controls.MIDateFilter()
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSortOrder.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgView
        '
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgView.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgView.Location = New System.Drawing.Point(3, 80)
        Me.dgView.Name = "dgView"
        Me.dgView.ReadOnly = True
        Me.dgView.AllowUserToAddRows = False
        Me.dgView.Size = New System.Drawing.Size(532, 346)
        Me.dgView.TabIndex = 0
        Me.dgView.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.Bank
        '
        'lbSearch
        '
        Me.lbSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbSearch.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbSearch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbSearch.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbSearch.Location = New System.Drawing.Point(540, 363)
        Me.lbSearch.Name = "lbSearch"
        Me.lbSearch.Size = New System.Drawing.Size(90, 16)
        Me.lbSearch.TabIndex = 43
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(540, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.TelbebexToolTip.SetToolTip(Me.btnOK, "Затваря прозореца")
        '
        'rdbByCompany
        '
        Me.rdbByCompany.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByCompany.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByCompany.Location = New System.Drawing.Point(4, 94)
        Me.rdbByCompany.Name = "rdbByCompany"
        Me.rdbByCompany.Size = New System.Drawing.Size(80, 16)
        Me.rdbByCompany.TabIndex = 9
        Me.rdbByCompany.Tag = "Company"
        Me.rdbByCompany.Text = "Партньор"
        Me.TelbebexToolTip.SetToolTip(Me.rdbByCompany, "Сортиране по име на фирма")
        '
        'rdbByOperType
        '
        Me.rdbByOperType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByOperType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByOperType.Location = New System.Drawing.Point(4, 76)
        Me.rdbByOperType.Name = "rdbByOperType"
        Me.rdbByOperType.Size = New System.Drawing.Size(80, 16)
        Me.rdbByOperType.TabIndex = 8
        Me.rdbByOperType.Tag = "OperType"
        Me.rdbByOperType.Text = "Операция"
        Me.TelbebexToolTip.SetToolTip(Me.rdbByOperType, "Сортиране по тип на операцията")
        '
        'rdbByDocument
        '
        Me.rdbByDocument.Checked = True
        Me.rdbByDocument.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByDocument.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByDocument.Location = New System.Drawing.Point(4, 16)
        Me.rdbByDocument.Name = "rdbByDocument"
        Me.rdbByDocument.Size = New System.Drawing.Size(80, 16)
        Me.rdbByDocument.TabIndex = 6
        Me.rdbByDocument.TabStop = True
        Me.rdbByDocument.Tag = "Document"
        Me.rdbByDocument.Text = "Документ"
        Me.TelbebexToolTip.SetToolTip(Me.rdbByDocument, "Сортиране по номер на документ")
        '
        'rdbByRemaining
        '
        Me.rdbByRemaining.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByRemaining.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByRemaining.Location = New System.Drawing.Point(4, 130)
        Me.rdbByRemaining.Name = "rdbByRemaining"
        Me.rdbByRemaining.Size = New System.Drawing.Size(80, 16)
        Me.rdbByRemaining.TabIndex = 10
        Me.rdbByRemaining.Tag = "Remaining"
        Me.rdbByRemaining.Text = "Остатък"
        Me.TelbebexToolTip.SetToolTip(Me.rdbByRemaining, "Сортиране по остатък")
        '
        'rdbByObject
        '
        Me.rdbByObject.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByObject.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByObject.Location = New System.Drawing.Point(4, 112)
        Me.rdbByObject.Name = "rdbByObject"
        Me.rdbByObject.Size = New System.Drawing.Size(80, 16)
        Me.rdbByObject.TabIndex = 11
        Me.rdbByObject.Tag = "ObjectName"
        Me.rdbByObject.Text = "Обект"
        '
        'rdbByExternalInvoiceNo
        '
        Me.rdbByExternalInvoiceNo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByExternalInvoiceNo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByExternalInvoiceNo.Location = New System.Drawing.Point(4, 50)
        Me.rdbByExternalInvoiceNo.Name = "rdbByExternalInvoiceNo"
        Me.rdbByExternalInvoiceNo.Size = New System.Drawing.Size(80, 26)
        Me.rdbByExternalInvoiceNo.TabIndex = 7
        Me.rdbByExternalInvoiceNo.Tag = "ExternalInvoiceNo"
        Me.rdbByExternalInvoiceNo.Text = "Nr fact de baza"
        '
        'chbFilter
        '
        Me.chbFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbFilter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbFilter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbFilter.Location = New System.Drawing.Point(540, 412)
        Me.chbFilter.Name = "chbFilter"
        Me.chbFilter.Size = New System.Drawing.Size(72, 16)
        Me.chbFilter.TabIndex = 8
        Me.chbFilter.Text = "филтър"
        Me.TelbebexToolTip.SetToolTip(Me.chbFilter, "Бързо търсене с филтър")
        '
        'btnPay
        '
        Me.btnPay.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPay.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPay.IsComboButton = False
        Me.btnPay.Location = New System.Drawing.Point(540, 33)
        Me.btnPay.Name = "btnPay"
        Me.btnPay.Size = New System.Drawing.Size(88, 23)
        Me.btnPay.TabIndex = 2
        Me.btnPay.Text = "Плащане"
        Me.TelbebexToolTip.SetToolTip(Me.btnPay, "Извършва плащане по избраната операция")
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEdit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnEdit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnEdit.IsComboButton = False
        Me.btnEdit.Location = New System.Drawing.Point(540, 87)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(88, 23)
        Me.btnEdit.TabIndex = 4
        Me.btnEdit.Text = "Редакция"
        Me.TelbebexToolTip.SetToolTip(Me.btnEdit, "Редакция на плащанията на избрания партньор")
        '
        'btnNotice
        '
        Me.btnNotice.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNotice.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNotice.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnNotice.IsComboButton = False
        Me.btnNotice.Location = New System.Drawing.Point(540, 114)
        Me.btnNotice.Name = "btnNotice"
        Me.btnNotice.Size = New System.Drawing.Size(88, 23)
        Me.btnNotice.TabIndex = 5
        Me.btnNotice.Text = "Уведомление"
        Me.TelbebexToolTip.SetToolTip(Me.btnNotice, "Създаване на известие за неплатени документи за избрания партньор")
        '
        'btnGroupPayment
        '
        Me.btnGroupPayment.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGroupPayment.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnGroupPayment.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnGroupPayment.IsComboButton = False
        Me.btnGroupPayment.Location = New System.Drawing.Point(540, 60)
        Me.btnGroupPayment.Name = "btnGroupPayment"
        Me.btnGroupPayment.Size = New System.Drawing.Size(88, 23)
        Me.btnGroupPayment.TabIndex = 3
        Me.btnGroupPayment.Text = "Груп. плащане"
        Me.TelbebexToolTip.SetToolTip(Me.btnGroupPayment, "Извършва плащане на всички документи на избрания партньор")
        '
        'rdbByInvoiceNo
        '
        Me.rdbByInvoiceNo.Location = New System.Drawing.Point(4, 33)
        Me.rdbByInvoiceNo.Name = "rdbByInvoiceNo"
        Me.rdbByInvoiceNo.Size = New System.Drawing.Size(80, 16)
        Me.rdbByInvoiceNo.TabIndex = 10
        Me.rdbByInvoiceNo.TabStop = True
        Me.rdbByInvoiceNo.Tag = "InvoiceNo"
        Me.rdbByInvoiceNo.Text = "Фактура №"
        '
        'lbSearchText
        '
        Me.lbSearchText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbSearchText.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbSearchText.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbSearchText.Location = New System.Drawing.Point(540, 347)
        Me.lbSearchText.Name = "lbSearchText"
        Me.lbSearchText.Size = New System.Drawing.Size(92, 16)
        Me.lbSearchText.TabIndex = 44
        Me.lbSearchText.Text = "Бързо търсене"
        '
        'grpSortOrder
        '
        Me.grpSortOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSortOrder.Controls.Add(Me.rdbByCompany)
        Me.grpSortOrder.Controls.Add(Me.rdbByOperType)
        Me.grpSortOrder.Controls.Add(Me.rdbByDocument)
        Me.grpSortOrder.Controls.Add(Me.rdbByRemaining)
        Me.grpSortOrder.Controls.Add(Me.rdbByInvoiceNo)
        Me.grpSortOrder.Controls.Add(Me.rdbByExternalInvoiceNo)
        Me.grpSortOrder.Controls.Add(Me.rdbByObject)
        Me.grpSortOrder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSortOrder.Location = New System.Drawing.Point(540, 193)
        Me.grpSortOrder.Name = "grpSortOrder"
        Me.grpSortOrder.Size = New System.Drawing.Size(88, 150)
        Me.grpSortOrder.TabIndex = 6
        Me.grpSortOrder.TabStop = False
        Me.grpSortOrder.Text = "Сортиране"
        '
        'lblPaymentsShortcuts
        '
        Me.lblPaymentsShortcuts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPaymentsShortcuts.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPaymentsShortcuts.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPaymentsShortcuts.Location = New System.Drawing.Point(3, 429)
        Me.lblPaymentsShortcuts.Name = "lblPaymentsShortcuts"
        Me.lblPaymentsShortcuts.Size = New System.Drawing.Size(533, 20)
        Me.lblPaymentsShortcuts.TabIndex = 45
        Me.lblPaymentsShortcuts.Text = "ОК - Enter / Плащане - F2"
        Me.lblPaymentsShortcuts.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chbOrderDesc
        '
        Me.chbOrderDesc.AutoSize = True
        Me.chbOrderDesc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbOrderDesc.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbOrderDesc.Location = New System.Drawing.Point(541, 230)
        Me.chbOrderDesc.Name = "chbOrderDesc"
        Me.chbOrderDesc.Size = New System.Drawing.Size(25, 5)
        Me.chbOrderDesc.TabIndex = 42
        Me.chbOrderDesc.UseVisualStyleBackColor = True
        Me.chbOrderDesc.Visible = False
        '
        'cbPaymentStatus
        '
        Me.cbPaymentStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbPaymentStatus.BackColor = System.Drawing.SystemColors.Window
        Me.cbPaymentStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPaymentStatus.ItemHeight = 13
        Me.cbPaymentStatus.Location = New System.Drawing.Point(540, 387)
        Me.cbPaymentStatus.Name = "cbPaymentStatus"
        Me.cbPaymentStatus.Size = New System.Drawing.Size(90, 21)
        Me.cbPaymentStatus.TabIndex = 7
        '
        'ucDateFilter
        '
        Me.ucDateFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucDateFilter.DateFrom = New Date(CType(0, Long))
        Me.ucDateFilter.DateRangeSelectedIndex = -1
        Me.ucDateFilter.DateTo = New Date(CType(0, Long))
        Me.ucDateFilter.Location = New System.Drawing.Point(3, 4)
        Me.ucDateFilter.Name = "ucDateFilter"
        Me.ucDateFilter.Size = New System.Drawing.Size(532, 65)
        Me.ucDateFilter.TabIndex = 46
        '
        'PaymentsForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(632, 453)
        Me.Controls.Add(Me.btnGroupPayment)
        Me.Controls.Add(Me.btnNotice)
        Me.Controls.Add(Me.cbPaymentStatus)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.chbOrderDesc)
        Me.Controls.Add(Me.btnPay)
        Me.Controls.Add(Me.lbSearch)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lbSearchText)
        Me.Controls.Add(Me.grpSortOrder)
        Me.Controls.Add(Me.lblPaymentsShortcuts)
        Me.Controls.Add(Me.chbFilter)
        Me.Controls.Add(Me.dgView)
        Me.Controls.Add(Me.ucDateFilter)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(640, 450)
        Me.Name = "PaymentsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Разплащания"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSortOrder.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#Region "Handlers"
    ''' <summary>
    ''' btnOK is both AcceptButton and CancelButton, so Enter, Esc and a click all run this handler.
    ''' FormResult is set to OK in every case, even though the button's DialogResult is Cancel.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' FormResult is assigned before Close so that it already holds OK when the closing events
        ' raised by Close run.
        FormResult = DialogResult.OK
        ' The button's DialogResult closes the form by itself only when it is shown modally, so
        ' this explicit Close also ends a modeless display.
        Me.Close()
    End Sub

#End Region

End Class
End Namespace
