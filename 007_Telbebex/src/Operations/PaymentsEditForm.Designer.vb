Namespace Operations
Partial Class PaymentsEditForm
    Inherits Telbebex.Controls.MIForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblSum As Telbebex.Controls.MILabel
    Friend WithEvents lblPayment As Telbebex.Controls.MILabel
    Friend WithEvents lblRemaining As Telbebex.Controls.MILabel
    Friend WithEvents btnOK As Telbebex.Controls.MIButton
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents lbPaymentType As Telbebex.Controls.MILabel
    Friend WithEvents lblPartner As Telbebex.Controls.MILabel
    Friend WithEvents lblOperation As Telbebex.Controls.MILabel
    Friend WithEvents cbPaymentType As Telbebex.Controls.MIComboBox
    Friend WithEvents chbPrintDocument As Telbebex.Controls.MICheckBox
    Friend WithEvents tbPaidSum As Telbebex.Controls.MITextBox
    Friend WithEvents tbRemaining As Telbebex.Controls.MITextBox
    Friend WithEvents tbDebtSum As Telbebex.Controls.MITextBox
    Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents lblDelimiter As Telbebex.Controls.MILabel
    Friend WithEvents tbPayDate As Telbebex.Controls.MITextBox
    Friend WithEvents lblPayDate As Telbebex.Controls.MILabel
    Friend WithEvents tbDays As Telbebex.Controls.MITextBox
    Friend WithEvents lblDays As Telbebex.Controls.MILabel
    Friend WithEvents lblTransactionNo As Telbebex.Controls.MILabel
    Friend WithEvents tbCardNumber As Telbebex.Controls.MITextBox
    Friend WithEvents lblAdvanceSum As Telbebex.Controls.MILabel
    Friend WithEvents tbAdvanceSum As Telbebex.Controls.MITextBox
    Friend WithEvents cbApplyAdvancePayment As Telbebex.Controls.MICheckBox
    Friend WithEvents lblPaymentWarning As Telbebex.Controls.MILabel
    Friend WithEvents lblTotalDue As Telbebex.Controls.MILabel
    Friend WithEvents lblTotalBalance As Telbebex.Controls.MILabel
    Friend WithEvents lblDueDelimiter As Telbebex.Controls.MILabel
    Friend WithEvents tbTotalDue As Telbebex.Controls.MITextBox
    Friend WithEvents tbTotalBalance As Telbebex.Controls.MILabel
    Friend WithEvents chbPrintReceipt As Telbebex.Controls.MICheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblPartner = New Telbebex.Controls.MILabel()
        Me.tbPaidSum = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblOperation = New Telbebex.Controls.MILabel()
        Me.lblSum = New Telbebex.Controls.MILabel()
        Me.lblPayment = New Telbebex.Controls.MILabel()
        Me.cbPaymentType = New Telbebex.Controls.MIComboBox()
        Me.lblRemaining = New Telbebex.Controls.MILabel()
        Me.chbPrintDocument = New Telbebex.Controls.MICheckBox()
        Me.btnOK = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.lbPaymentType = New Telbebex.Controls.MILabel()
        Me.tbRemaining = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbDebtSum = New Telbebex.Controls.MITextBox(Me.components)
        Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.tbDays = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblDelimiter = New Telbebex.Controls.MILabel()
        Me.tbPayDate = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblPayDate = New Telbebex.Controls.MILabel()
        Me.lblDays = New Telbebex.Controls.MILabel()
        Me.lblTransactionNo = New Telbebex.Controls.MILabel()
        Me.tbCardNumber = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblAdvanceSum = New Telbebex.Controls.MILabel()
        Me.tbAdvanceSum = New Telbebex.Controls.MITextBox(Me.components)
        Me.cbApplyAdvancePayment = New Telbebex.Controls.MICheckBox()
        Me.lblPaymentWarning = New Telbebex.Controls.MILabel()
        Me.lblTotalDue = New Telbebex.Controls.MILabel()
        Me.lblTotalBalance = New Telbebex.Controls.MILabel()
        Me.lblDueDelimiter = New Telbebex.Controls.MILabel()
        Me.tbTotalDue = New Telbebex.Controls.MITextBox(Me.components)
        Me.chbPrintReceipt = New Telbebex.Controls.MICheckBox()
        Me.tbTotalBalance = New Telbebex.Controls.MILabel()
        Me.SuspendLayout()
        '
        'lblPartner
        '
        Me.lblPartner.AutoSize = True
        Me.lblPartner.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold)
        Me.lblPartner.ForeColor = System.Drawing.Color.Navy
        Me.lblPartner.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPartner.Location = New System.Drawing.Point(6, 6)
        Me.lblPartner.Name = "lblPartner"
        Me.lblPartner.Size = New System.Drawing.Size(106, 24)
        Me.lblPartner.TabIndex = 0
        Me.lblPartner.Text = "Партньор"
        '
        'tbPaidSum
        '
        Me.tbPaidSum.Browse_Button = Nothing
        Me.tbPaidSum.BrowseButton = False
        Me.tbPaidSum.Cue = Nothing
        Me.tbPaidSum.EnableEmpty = False
        Me.tbPaidSum.IsOperational = False
        Me.tbPaidSum.Location = New System.Drawing.Point(342, 141)
        Me.tbPaidSum.Name = "tbPaidSum"
        Me.tbPaidSum.NumbersOnly = True
        Me.tbPaidSum.Size = New System.Drawing.Size(78, 20)
        Me.tbPaidSum.TabIndex = 0
        Me.tbPaidSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblOperation
        '
        Me.lblOperation.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblOperation.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOperation.Location = New System.Drawing.Point(6, 31)
        Me.lblOperation.Name = "lblOperation"
        Me.lblOperation.Size = New System.Drawing.Size(248, 34)
        Me.lblOperation.TabIndex = 4
        Me.lblOperation.Text = "Операция"
        Me.lblOperation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSum
        '
        Me.lblSum.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSum.Location = New System.Drawing.Point(267, 91)
        Me.lblSum.Name = "lblSum"
        Me.lblSum.Size = New System.Drawing.Size(58, 17)
        Me.lblSum.TabIndex = 5
        Me.lblSum.Text = "Сума"
        '
        'lblPayment
        '
        Me.lblPayment.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPayment.Location = New System.Drawing.Point(267, 144)
        Me.lblPayment.Name = "lblPayment"
        Me.lblPayment.Size = New System.Drawing.Size(57, 17)
        Me.lblPayment.TabIndex = 6
        Me.lblPayment.Text = "Плащане"
        '
        'cbPaymentType
        '
        Me.cbPaymentType.BackColor = System.Drawing.SystemColors.Window
        Me.cbPaymentType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPaymentType.ItemHeight = 13
        Me.cbPaymentType.Location = New System.Drawing.Point(114, 88)
        Me.cbPaymentType.Name = "cbPaymentType"
        Me.cbPaymentType.Size = New System.Drawing.Size(140, 21)
        Me.cbPaymentType.TabIndex = 1
        '
        'lblRemaining
        '
        Me.lblRemaining.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRemaining.Location = New System.Drawing.Point(267, 172)
        Me.lblRemaining.Name = "lblRemaining"
        Me.lblRemaining.Size = New System.Drawing.Size(58, 17)
        Me.lblRemaining.TabIndex = 8
        Me.lblRemaining.Text = "Остатък"
        '
        'chbPrintDocument
        '
        Me.chbPrintDocument.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbPrintDocument.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbPrintDocument.Location = New System.Drawing.Point(114, 195)
        Me.chbPrintDocument.Name = "chbPrintDocument"
        Me.chbPrintDocument.Size = New System.Drawing.Size(228, 18)
        Me.chbPrintDocument.TabIndex = 7
        Me.chbPrintDocument.Text = "Печат на документ за плащане"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(145, 242)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(223, 242)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Отказ"
        '
        'lbPaymentType
        '
        Me.lbPaymentType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbPaymentType.Location = New System.Drawing.Point(6, 91)
        Me.lbPaymentType.Name = "lbPaymentType"
        Me.lbPaymentType.Size = New System.Drawing.Size(104, 17)
        Me.lbPaymentType.TabIndex = 12
        Me.lbPaymentType.Text = "Начин на плащане"
        '
        'tbRemaining
        '
        Me.tbRemaining.Browse_Button = Nothing
        Me.tbRemaining.BrowseButton = False
        Me.tbRemaining.Cue = Nothing
        Me.tbRemaining.EnableEmpty = False
        Me.tbRemaining.IsOperational = False
        Me.tbRemaining.Location = New System.Drawing.Point(342, 168)
        Me.tbRemaining.Name = "tbRemaining"
        Me.tbRemaining.NumbersOnly = False
        Me.tbRemaining.Size = New System.Drawing.Size(78, 20)
        Me.tbRemaining.TabIndex = 6
        Me.tbRemaining.TabStop = False
        Me.tbRemaining.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbDebtSum
        '
        Me.tbDebtSum.Browse_Button = Nothing
        Me.tbDebtSum.BrowseButton = False
        Me.tbDebtSum.Cue = Nothing
        Me.tbDebtSum.EnableEmpty = False
        Me.tbDebtSum.IsOperational = False
        Me.tbDebtSum.Location = New System.Drawing.Point(342, 87)
        Me.tbDebtSum.Name = "tbDebtSum"
        Me.tbDebtSum.NumbersOnly = False
        Me.tbDebtSum.Size = New System.Drawing.Size(78, 20)
        Me.tbDebtSum.TabIndex = 5
        Me.tbDebtSum.TabStop = False
        Me.tbDebtSum.Text = "0.00"
        Me.tbDebtSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbDays
        '
        Me.tbDays.Browse_Button = Nothing
        Me.tbDays.BrowseButton = False
        Me.tbDays.Cue = Nothing
        Me.tbDays.EnableEmpty = False
        Me.tbDays.IsOperational = False
        Me.tbDays.Location = New System.Drawing.Point(114, 141)
        Me.tbDays.MaxLength = 4
        Me.tbDays.Name = "tbDays"
        Me.tbDays.NumbersOnly = True
        Me.tbDays.Size = New System.Drawing.Size(140, 20)
        Me.tbDays.TabIndex = 3
        Me.tbDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblDelimiter
        '
        Me.lblDelimiter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDelimiter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDelimiter.Location = New System.Drawing.Point(266, 164)
        Me.lblDelimiter.Name = "lblDelimiter"
        Me.lblDelimiter.Size = New System.Drawing.Size(155, 2)
        Me.lblDelimiter.TabIndex = 85
        Me.lblDelimiter.Text = "NOT TRANSLATED"
        '
        'tbPayDate
        '
        Me.tbPayDate.BrowseButton = True
        Me.tbPayDate.Cue = Nothing
        Me.tbPayDate.EnableEmpty = False
        Me.tbPayDate.IsOperational = False
        Me.tbPayDate.Location = New System.Drawing.Point(114, 114)
        Me.tbPayDate.Name = "tbPayDate"
        Me.tbPayDate.NumbersOnly = False
        Me.tbPayDate.Size = New System.Drawing.Size(140, 20)
        Me.tbPayDate.TabIndex = 2
        Me.tbPayDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblPayDate
        '
        Me.lblPayDate.Location = New System.Drawing.Point(6, 117)
        Me.lblPayDate.Name = "lblPayDate"
        Me.lblPayDate.Size = New System.Drawing.Size(100, 17)
        Me.lblPayDate.TabIndex = 87
        Me.lblPayDate.Text = "Дата на падеж"
        '
        'lblDays
        '
        Me.lblDays.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDays.Location = New System.Drawing.Point(6, 140)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.Size = New System.Drawing.Size(106, 26)
        Me.lblDays.TabIndex = 89
        Me.lblDays.Text = "Дни до падежа"
        '
        'lblTransactionNo
        '
        Me.lblTransactionNo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTransactionNo.Location = New System.Drawing.Point(6, 172)
        Me.lblTransactionNo.Name = "lblTransactionNo"
        Me.lblTransactionNo.Size = New System.Drawing.Size(100, 17)
        Me.lblTransactionNo.TabIndex = 91
        Me.lblTransactionNo.Text = "Транзакция №"
        '
        'tbCardNumber
        '
        Me.tbCardNumber.Browse_Button = Nothing
        Me.tbCardNumber.BrowseButton = False
        Me.tbCardNumber.Cue = Nothing
        Me.tbCardNumber.Enabled = False
        Me.tbCardNumber.EnableEmpty = False
        Me.tbCardNumber.IsOperational = False
        Me.tbCardNumber.Location = New System.Drawing.Point(114, 168)
        Me.tbCardNumber.MaxLength = 255
        Me.tbCardNumber.Name = "tbCardNumber"
        Me.tbCardNumber.NumbersOnly = False
        Me.tbCardNumber.Size = New System.Drawing.Size(140, 20)
        Me.tbCardNumber.TabIndex = 4
        '
        'lblAdvanceSum
        '
        Me.lblAdvanceSum.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblAdvanceSum.Location = New System.Drawing.Point(267, 110)
        Me.lblAdvanceSum.Name = "lblAdvanceSum"
        Me.lblAdvanceSum.Size = New System.Drawing.Size(74, 28)
        Me.lblAdvanceSum.TabIndex = 93
        Me.lblAdvanceSum.Text = "Авансово"
        Me.lblAdvanceSum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbAdvanceSum
        '
        Me.tbAdvanceSum.Browse_Button = Nothing
        Me.tbAdvanceSum.BrowseButton = False
        Me.tbAdvanceSum.Cue = Nothing
        Me.tbAdvanceSum.EnableEmpty = False
        Me.tbAdvanceSum.IsOperational = False
        Me.tbAdvanceSum.Location = New System.Drawing.Point(358, 114)
        Me.tbAdvanceSum.Name = "tbAdvanceSum"
        Me.tbAdvanceSum.NumbersOnly = False
        Me.tbAdvanceSum.Size = New System.Drawing.Size(62, 20)
        Me.tbAdvanceSum.TabIndex = 92
        Me.tbAdvanceSum.TabStop = False
        Me.tbAdvanceSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cbApplyAdvancePayment
        '
        Me.cbApplyAdvancePayment.Checked = True
        Me.cbApplyAdvancePayment.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbApplyAdvancePayment.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbApplyAdvancePayment.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cbApplyAdvancePayment.Location = New System.Drawing.Point(342, 116)
        Me.cbApplyAdvancePayment.Name = "cbApplyAdvancePayment"
        Me.cbApplyAdvancePayment.Size = New System.Drawing.Size(16, 18)
        Me.cbApplyAdvancePayment.TabIndex = 5
        Me.cbApplyAdvancePayment.Text = "NOT TRANSLATED"
        '
        'lblPaymentWarning
        '
        Me.lblPaymentWarning.ForeColor = System.Drawing.Color.Red
        Me.lblPaymentWarning.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPaymentWarning.Location = New System.Drawing.Point(4, 70)
        Me.lblPaymentWarning.Name = "lblPaymentWarning"
        Me.lblPaymentWarning.Size = New System.Drawing.Size(400, 17)
        Me.lblPaymentWarning.TabIndex = 94
        Me.lblPaymentWarning.Text = "NOT TRANSLATED"
        Me.lblPaymentWarning.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblPaymentWarning.Visible = False
        '
        'lblTotalDue
        '
        Me.lblTotalDue.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTotalDue.Location = New System.Drawing.Point(267, 54)
        Me.lblTotalDue.Name = "lblTotalDue"
        Me.lblTotalDue.Size = New System.Drawing.Size(74, 28)
        Me.lblTotalDue.TabIndex = 100
        Me.lblTotalDue.Text = "Общо задължение"
        Me.lblTotalDue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTotalBalance
        '
        Me.lblTotalBalance.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTotalBalance.Location = New System.Drawing.Point(267, 26)
        Me.lblTotalBalance.Name = "lblTotalBalance"
        Me.lblTotalBalance.Size = New System.Drawing.Size(74, 28)
        Me.lblTotalBalance.TabIndex = 96
        Me.lblTotalBalance.Text = "Общ баланс"
        Me.lblTotalBalance.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDueDelimiter
        '
        Me.lblDueDelimiter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDueDelimiter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDueDelimiter.Location = New System.Drawing.Point(266, 83)
        Me.lblDueDelimiter.Name = "lblDueDelimiter"
        Me.lblDueDelimiter.Size = New System.Drawing.Size(155, 2)
        Me.lblDueDelimiter.TabIndex = 97
        Me.lblDueDelimiter.Text = "NOT TRANSLATED"
        '
        'tbTotalDue
        '
        Me.tbTotalDue.Browse_Button = Nothing
        Me.tbTotalDue.BrowseButton = False
        Me.tbTotalDue.Cue = Nothing
        Me.tbTotalDue.EnableEmpty = False
        Me.tbTotalDue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbTotalDue.IsOperational = False
        Me.tbTotalDue.Location = New System.Drawing.Point(342, 60)
        Me.tbTotalDue.Name = "tbTotalDue"
        Me.tbTotalDue.NumbersOnly = False
        Me.tbTotalDue.ReadOnly = True
        Me.tbTotalDue.Size = New System.Drawing.Size(78, 20)
        Me.tbTotalDue.TabIndex = 98
        Me.tbTotalDue.TabStop = False
        Me.tbTotalDue.Text = "0.00"
        Me.tbTotalDue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chbPrintReceipt
        '
        Me.chbPrintReceipt.Location = New System.Drawing.Point(114, 215)
        Me.chbPrintReceipt.Name = "chbPrintReceipt"
        Me.chbPrintReceipt.Size = New System.Drawing.Size(228, 18)
        Me.chbPrintReceipt.TabIndex = 8
        Me.chbPrintReceipt.Text = "Фискален бон"
        '
        'tbTotalBalance
        '
        Me.tbTotalBalance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tbTotalBalance.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tbTotalBalance.Location = New System.Drawing.Point(343, 32)
        Me.tbTotalBalance.Name = "tbTotalBalance"
        Me.tbTotalBalance.Size = New System.Drawing.Size(78, 20)
        Me.tbTotalBalance.TabIndex = 101
        Me.tbTotalBalance.Text = "0.00"
        Me.tbTotalBalance.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PaymentsEditForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(427, 274)
        Me.Controls.Add(Me.tbTotalBalance)
        Me.Controls.Add(Me.tbTotalDue)
        Me.Controls.Add(Me.lblDueDelimiter)
        Me.Controls.Add(Me.lblTotalBalance)
        Me.Controls.Add(Me.lblTotalDue)
        Me.Controls.Add(Me.cbApplyAdvancePayment)
        Me.Controls.Add(Me.tbAdvanceSum)
        Me.Controls.Add(Me.lblTransactionNo)
        Me.Controls.Add(Me.tbCardNumber)
        Me.Controls.Add(Me.lblDays)
        Me.Controls.Add(Me.tbDays)
        Me.Controls.Add(Me.lblPayDate)
        Me.Controls.Add(Me.tbPayDate)
        Me.Controls.Add(Me.lblDelimiter)
        Me.Controls.Add(Me.lbPaymentType)
        Me.Controls.Add(Me.lblOperation)
        Me.Controls.Add(Me.tbRemaining)
        Me.Controls.Add(Me.tbPaidSum)
        Me.Controls.Add(Me.tbDebtSum)
        Me.Controls.Add(Me.lblPartner)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chbPrintDocument)
        Me.Controls.Add(Me.cbPaymentType)
        Me.Controls.Add(Me.lblAdvanceSum)
        Me.Controls.Add(Me.lblRemaining)
        Me.Controls.Add(Me.lblPayment)
        Me.Controls.Add(Me.lblSum)
        Me.Controls.Add(Me.lblPaymentWarning)
        Me.Controls.Add(Me.chbPrintReceipt)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PaymentsEditForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Разплащане"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
