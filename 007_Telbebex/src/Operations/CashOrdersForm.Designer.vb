Namespace Operations
Partial Class CashOrdersForm
    Inherits Telbebex.Controls.MIForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblAccountant As Telbebex.Controls.MILabel
    Friend WithEvents lblRecivedBy As Telbebex.Controls.MILabel
    Friend WithEvents lblAcceptedBy As Telbebex.Controls.MILabel
    Friend WithEvents tbAccountant As Telbebex.Controls.MITextBox
    Friend WithEvents tbRecivedBy As Telbebex.Controls.MITextBox
    Friend WithEvents tbAcceptedBy As Telbebex.Controls.MITextBox
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents btnOK As Telbebex.Controls.MIButton
    Friend WithEvents Panel2 As Telbebex.Controls.MIPanel
    Friend WithEvents lblDate As Telbebex.Controls.MILabel
    Friend WithEvents tbDate As Telbebex.Controls.MITextBox
    Friend WithEvents lblNumber As Telbebex.Controls.MILabel
    Friend WithEvents tbNumber As Telbebex.Controls.MITextBox
    Friend WithEvents lblCashOrderCaption As Telbebex.Controls.MILabel
    Friend WithEvents pnlCredit As Telbebex.Controls.MIPanel
    Friend WithEvents pnlExpense As Telbebex.Controls.MIPanel
    Friend WithEvents lblCurrencyCode As Telbebex.Controls.MILabel
    Friend WithEvents lblAddress As Telbebex.Controls.MILabel
    Friend WithEvents lblCountingTo As Telbebex.Controls.MILabel
    Friend WithEvents tbAddress As Telbebex.Controls.MITextBox
    Friend WithEvents tbCountingTo As Telbebex.Controls.MITextBox
    Friend WithEvents lblIdentityDocDate As Telbebex.Controls.MILabel
    Friend WithEvents lblCreditSum As Telbebex.Controls.MILabel
    Friend WithEvents lblCreditReason As Telbebex.Controls.MILabel
    Friend WithEvents tbCreditSum As Telbebex.Controls.MITextBox
    Friend WithEvents tbCreditReason As Telbebex.Controls.MITextBox
    Friend WithEvents lblIdentityDocPublishedBy As Telbebex.Controls.MILabel
    Friend WithEvents tbIdentityDocPublishedBy As Telbebex.Controls.MITextBox
    Friend WithEvents lblExpenseSum As Telbebex.Controls.MILabel
    Friend WithEvents lblExpenseReason As Telbebex.Controls.MILabel
    Friend WithEvents tbExpenseSum As Telbebex.Controls.MITextBox
    Friend WithEvents tbExpenseReason As Telbebex.Controls.MITextBox
    Friend WithEvents tbIdentityDocDate As Telbebex.Controls.MITextBox
    Friend WithEvents lblIdentityDoc As Telbebex.Controls.MILabel
    Friend WithEvents tbIdentityDoc As Telbebex.Controls.MITextBox
    Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents lblSeparator1 As Telbebex.Controls.MILabel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified Using the Windows Form Designer.  
    'Do Not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlCredit = New Telbebex.Controls.MIPanel()
        Me.lblAccountant = New Telbebex.Controls.MILabel()
        Me.lblRecivedBy = New Telbebex.Controls.MILabel()
        Me.lblCreditSum = New Telbebex.Controls.MILabel()
        Me.lblCreditReason = New Telbebex.Controls.MILabel()
        Me.lblAcceptedBy = New Telbebex.Controls.MILabel()
        Me.tbAccountant = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbRecivedBy = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbCreditSum = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbCreditReason = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbAcceptedBy = New Telbebex.Controls.MITextBox(Me.components)
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.btnOK = New Telbebex.Controls.MIButton()
        Me.Panel2 = New Telbebex.Controls.MIPanel()
        Me.lblSeparator1 = New Telbebex.Controls.MILabel()
        Me.lblDate = New Telbebex.Controls.MILabel()
        Me.tbDate = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblNumber = New Telbebex.Controls.MILabel()
        Me.tbNumber = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblCashOrderCaption = New Telbebex.Controls.MILabel()
        Me.pnlExpense = New Telbebex.Controls.MIPanel()
        Me.lblCountingTo = New Telbebex.Controls.MILabel()
        Me.lblIdentityDocPublishedBy = New Telbebex.Controls.MILabel()
        Me.tbIdentityDocPublishedBy = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblIdentityDocDate = New Telbebex.Controls.MILabel()
        Me.tbIdentityDocDate = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblCurrencyCode = New Telbebex.Controls.MILabel()
        Me.lblIdentityDoc = New Telbebex.Controls.MILabel()
        Me.lblAddress = New Telbebex.Controls.MILabel()
        Me.lblExpenseSum = New Telbebex.Controls.MILabel()
        Me.lblExpenseReason = New Telbebex.Controls.MILabel()
        Me.tbIdentityDoc = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbAddress = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbExpenseSum = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbExpenseReason = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbCountingTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlCredit.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlExpense.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCredit
        '
        Me.pnlCredit.BackColor = System.Drawing.SystemColors.Control
        Me.pnlCredit.Controls.Add(Me.lblAccountant)
        Me.pnlCredit.Controls.Add(Me.lblRecivedBy)
        Me.pnlCredit.Controls.Add(Me.lblCreditSum)
        Me.pnlCredit.Controls.Add(Me.lblCreditReason)
        Me.pnlCredit.Controls.Add(Me.lblAcceptedBy)
        Me.pnlCredit.Controls.Add(Me.tbAccountant)
        Me.pnlCredit.Controls.Add(Me.tbRecivedBy)
        Me.pnlCredit.Controls.Add(Me.tbCreditSum)
        Me.pnlCredit.Controls.Add(Me.tbCreditReason)
        Me.pnlCredit.Controls.Add(Me.tbAcceptedBy)
        Me.pnlCredit.Location = New System.Drawing.Point(6, 93)
        Me.pnlCredit.Name = "pnlCredit"
        Me.pnlCredit.Size = New System.Drawing.Size(414, 147)
        Me.pnlCredit.TabIndex = 1
        Me.pnlCredit.Visible = False
        '
        'lblAccountant
        '
        Me.lblAccountant.AutoSize = True
        Me.lblAccountant.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblAccountant.Location = New System.Drawing.Point(6, 120)
        Me.lblAccountant.Name = "lblAccountant"
        Me.lblAccountant.Size = New System.Drawing.Size(96, 16)
        Me.lblAccountant.TabIndex = 114
        Me.lblAccountant.Text = "Гл. счетоводител"
        '
        'lblRecivedBy
        '
        Me.lblRecivedBy.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRecivedBy.Location = New System.Drawing.Point(6, 86)
        Me.lblRecivedBy.Name = "lblRecivedBy"
        Me.lblRecivedBy.Size = New System.Drawing.Size(96, 26)
        Me.lblRecivedBy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblRecivedBy.Text = "Получил сумата"
        '
        'lblCreditSum
        '
        Me.lblCreditSum.AutoSize = True
        Me.lblCreditSum.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCreditSum.Location = New System.Drawing.Point(6, 66)
        Me.lblCreditSum.Name = "lblCreditSum"
        Me.lblCreditSum.Size = New System.Drawing.Size(44, 16)
        Me.lblCreditSum.TabIndex = 112
        Me.lblCreditSum.Text = "Сумата"
        '
        'lblCreditReason
        '
        Me.lblCreditReason.AutoSize = True
        Me.lblCreditReason.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCreditReason.Location = New System.Drawing.Point(6, 39)
        Me.lblCreditReason.Name = "lblCreditReason"
        Me.lblCreditReason.Size = New System.Drawing.Size(61, 16)
        Me.lblCreditReason.TabIndex = 111
        Me.lblCreditReason.Text = "За (срещу)"
        '
        'lblAcceptedBy
        '
        Me.lblAcceptedBy.AutoSize = True
        Me.lblAcceptedBy.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblAcceptedBy.Location = New System.Drawing.Point(6, 12)
        Me.lblAcceptedBy.Name = "lblAcceptedBy"
        Me.lblAcceptedBy.Size = New System.Drawing.Size(91, 16)
        Me.lblAcceptedBy.TabIndex = 110
        Me.lblAcceptedBy.Text = "Да се приеме от"
        '
        'tbAccountant
        '
        Me.tbAccountant.BrowseButton = False
        Me.tbAccountant.EnableEmpty = False
        Me.tbAccountant.IsOperational = False
        Me.tbAccountant.Location = New System.Drawing.Point(102, 117)
        Me.tbAccountant.Name = "tbAccountant"
        Me.tbAccountant.NumbersOnly = False
        Me.tbAccountant.Size = New System.Drawing.Size(303, 20)
        Me.tbAccountant.TabIndex = 9
        '
        'tbRecivedBy
        '
        Me.tbRecivedBy.BrowseButton = False
        Me.tbRecivedBy.EnableEmpty = False
        Me.tbRecivedBy.IsOperational = False
        Me.tbRecivedBy.Location = New System.Drawing.Point(102, 90)
        Me.tbRecivedBy.Name = "tbRecivedBy"
        Me.tbRecivedBy.NumbersOnly = False
        Me.tbRecivedBy.Size = New System.Drawing.Size(303, 20)
        Me.tbRecivedBy.TabIndex = 8
        '
        'tbCreditSum
        '
        Me.tbCreditSum.BrowseButton = False
        Me.tbCreditSum.EnableEmpty = False
        Me.tbCreditSum.IsOperational = False
        Me.tbCreditSum.Location = New System.Drawing.Point(102, 63)
        Me.tbCreditSum.Name = "tbCreditSum"
        Me.tbCreditSum.NumbersOnly = True
        Me.tbCreditSum.Size = New System.Drawing.Size(84, 20)
        Me.tbCreditSum.TabIndex = 7
        Me.tbCreditSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbCreditReason
        '
        Me.tbCreditReason.BrowseButton = False
        Me.tbCreditReason.EnableEmpty = False
        Me.tbCreditReason.IsOperational = False
        Me.tbCreditReason.Location = New System.Drawing.Point(102, 36)
        Me.tbCreditReason.Name = "tbCreditReason"
        Me.tbCreditReason.NumbersOnly = False
        Me.tbCreditReason.Size = New System.Drawing.Size(303, 20)
        Me.tbCreditReason.TabIndex = 6
        '
        'tbAcceptedBy
        '
        Me.tbAcceptedBy.BrowseButton = False
        Me.tbAcceptedBy.EnableEmpty = False
        Me.tbAcceptedBy.IsOperational = False
        Me.tbAcceptedBy.Location = New System.Drawing.Point(102, 9)
        Me.tbAcceptedBy.Name = "tbAcceptedBy"
        Me.tbAcceptedBy.NumbersOnly = False
        Me.tbAcceptedBy.Size = New System.Drawing.Size(303, 20)
        Me.tbAcceptedBy.TabIndex = 5
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(213, 249)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 18
        Me.btnCancel.Text = "Отказ"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(135, 249)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 17
        Me.btnOK.Text = "ОК"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.Controls.Add(Me.lblSeparator1)
        Me.Panel2.Controls.Add(Me.lblDate)
        Me.Panel2.Controls.Add(Me.tbDate)
        Me.Panel2.Controls.Add(Me.lblNumber)
        Me.Panel2.Controls.Add(Me.tbNumber)
        Me.Panel2.Controls.Add(Me.lblCashOrderCaption)
        Me.Panel2.Location = New System.Drawing.Point(6, 6)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(414, 87)
        Me.Panel2.TabIndex = 0
        '
        'lblSeparator1
        '
        Me.lblSeparator1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSeparator1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSeparator1.Location = New System.Drawing.Point(9, 78)
        Me.lblSeparator1.Name = "lblSeparator1"
        Me.lblSeparator1.Size = New System.Drawing.Size(402, 4)
        Me.lblSeparator1.TabIndex = 137
        '
        'lblDate
        '
        Me.lblDate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDate.Location = New System.Drawing.Point(244, 48)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(44, 13)
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblDate.Text = "Дата"
        '
        'tbDate
        '
        Me.tbDate.BrowseButton = True
        Me.tbDate.EnableEmpty = False
        Me.tbDate.IsOperational = False
        Me.tbDate.Location = New System.Drawing.Point(291, 45)
        Me.tbDate.Name = "tbDate"
        Me.tbDate.NumbersOnly = False
        Me.tbDate.Size = New System.Drawing.Size(114, 20)
        Me.tbDate.TabIndex = 4
        Me.tbDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblNumber
        '
        Me.lblNumber.AutoSize = True
        Me.lblNumber.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblNumber.Location = New System.Drawing.Point(6, 48)
        Me.lblNumber.Name = "lblNumber"
        Me.lblNumber.Size = New System.Drawing.Size(41, 13)
        Me.lblNumber.TabIndex = 135
        Me.lblNumber.Text = "Номер"
        '
        'tbNumber
        '
        Me.tbNumber.BrowseButton = False
        Me.tbNumber.EnableEmpty = False
        Me.tbNumber.IsOperational = False
        Me.tbNumber.Location = New System.Drawing.Point(102, 45)
        Me.tbNumber.Name = "tbNumber"
        Me.tbNumber.NumbersOnly = False
        Me.tbNumber.Size = New System.Drawing.Size(96, 20)
        Me.tbNumber.TabIndex = 3
        '
        'lblCashOrderCaption
        '
        Me.lblCashOrderCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblCashOrderCaption.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCashOrderCaption.Location = New System.Drawing.Point(6, 3)
        Me.lblCashOrderCaption.Name = "lblCashOrderCaption"
        Me.lblCashOrderCaption.Size = New System.Drawing.Size(405, 27)
        Me.lblCashOrderCaption.TabIndex = 134
        Me.lblCashOrderCaption.Text = "Приходен/Разходен касов ордер"
        Me.lblCashOrderCaption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlExpense
        '
        Me.pnlExpense.BackColor = System.Drawing.SystemColors.Control
        Me.pnlExpense.Controls.Add(Me.lblCountingTo)
        Me.pnlExpense.Controls.Add(Me.lblIdentityDocPublishedBy)
        Me.pnlExpense.Controls.Add(Me.tbIdentityDocPublishedBy)
        Me.pnlExpense.Controls.Add(Me.lblIdentityDocDate)
        Me.pnlExpense.Controls.Add(Me.tbIdentityDocDate)
        Me.pnlExpense.Controls.Add(Me.lblCurrencyCode)
        Me.pnlExpense.Controls.Add(Me.lblIdentityDoc)
        Me.pnlExpense.Controls.Add(Me.lblAddress)
        Me.pnlExpense.Controls.Add(Me.lblExpenseSum)
        Me.pnlExpense.Controls.Add(Me.lblExpenseReason)
        Me.pnlExpense.Controls.Add(Me.tbIdentityDoc)
        Me.pnlExpense.Controls.Add(Me.tbAddress)
        Me.pnlExpense.Controls.Add(Me.tbExpenseSum)
        Me.pnlExpense.Controls.Add(Me.tbExpenseReason)
        Me.pnlExpense.Controls.Add(Me.tbCountingTo)
        Me.pnlExpense.Location = New System.Drawing.Point(6, 288)
        Me.pnlExpense.Name = "pnlExpense"
        Me.pnlExpense.Size = New System.Drawing.Size(414, 174)
        Me.pnlExpense.TabIndex = 2
        Me.pnlExpense.Visible = False
        '
        'lblCountingTo
        '
        Me.lblCountingTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCountingTo.Location = New System.Drawing.Point(6, 12)
        Me.lblCountingTo.Name = "lblCountingTo"
        Me.lblCountingTo.Size = New System.Drawing.Size(96, 13)
        Me.lblCountingTo.TabIndex = 110
        Me.lblCountingTo.Text = "Да се брои на"
        '
        'lblIdentityDocPublishedBy
        '
        Me.lblIdentityDocPublishedBy.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblIdentityDocPublishedBy.Location = New System.Drawing.Point(218, 87)
        Me.lblIdentityDocPublishedBy.Name = "lblIdentityDocPublishedBy"
        Me.lblIdentityDocPublishedBy.Size = New System.Drawing.Size(38, 26)
        Me.lblIdentityDocPublishedBy.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblIdentityDocPublishedBy.Text = "от"
        '
        'tbIdentityDocPublishedBy
        '
        Me.tbIdentityDocPublishedBy.BrowseButton = False
        Me.tbIdentityDocPublishedBy.EnableEmpty = False
        Me.tbIdentityDocPublishedBy.IsOperational = False
        Me.tbIdentityDocPublishedBy.Location = New System.Drawing.Point(258, 90)
        Me.tbIdentityDocPublishedBy.Name = "tbIdentityDocPublishedBy"
        Me.tbIdentityDocPublishedBy.NumbersOnly = False
        Me.tbIdentityDocPublishedBy.Size = New System.Drawing.Size(148, 20)
        Me.tbIdentityDocPublishedBy.TabIndex = 14
        '
        'lblIdentityDocDate
        '
        Me.lblIdentityDocDate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblIdentityDocDate.Location = New System.Drawing.Point(6, 93)
        Me.lblIdentityDocDate.Name = "lblIdentityDocDate"
        Me.lblIdentityDocDate.Size = New System.Drawing.Size(96, 16)
        Me.lblIdentityDocDate.TabIndex = 119
        Me.lblIdentityDocDate.Text = "Издадена на"
        '
        'tbIdentityDocDate
        '
        Me.tbIdentityDocDate.BrowseButton = True
        Me.tbIdentityDocDate.EnableEmpty = False
        Me.tbIdentityDocDate.Location = New System.Drawing.Point(106, 90)
        Me.tbIdentityDocDate.Name = "tbIdentityDocDate"
        Me.tbIdentityDocDate.Size = New System.Drawing.Size(114, 20)
        Me.tbIdentityDocDate.TabIndex = 13
        Me.tbIdentityDocDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblCurrencyCode
        '
        Me.lblCurrencyCode.AutoSize = True
        Me.lblCurrencyCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCurrencyCode.Location = New System.Drawing.Point(192, 147)
        Me.lblCurrencyCode.Name = "lblCurrencyCode"
        Me.lblCurrencyCode.Size = New System.Drawing.Size(20, 16)
        Me.lblCurrencyCode.TabIndex = 117
        Me.lblCurrencyCode.Text = "лв."
        '
        'lblIdentityDoc
        '
        Me.lblIdentityDoc.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblIdentityDoc.Location = New System.Drawing.Point(6, 66)
        Me.lblIdentityDoc.Name = "lblIdentityDoc"
        Me.lblIdentityDoc.Size = New System.Drawing.Size(98, 13)
        Me.lblIdentityDoc.TabIndex = 114
        Me.lblIdentityDoc.Text = "Лична карта"
        '
        'lblAddress
        '
        Me.lblAddress.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblAddress.Location = New System.Drawing.Point(6, 39)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(96, 16)
        Me.lblAddress.TabIndex = 113
        Me.lblAddress.Text = "Адрес"
        '
        'lblExpenseSum
        '
        Me.lblExpenseSum.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblExpenseSum.Location = New System.Drawing.Point(6, 147)
        Me.lblExpenseSum.Name = "lblExpenseSum"
        Me.lblExpenseSum.Size = New System.Drawing.Size(96, 13)
        Me.lblExpenseSum.TabIndex = 112
        Me.lblExpenseSum.Text = "Сумата"
        '
        'lblExpenseReason
        '
        Me.lblExpenseReason.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblExpenseReason.Location = New System.Drawing.Point(6, 120)
        Me.lblExpenseReason.Name = "lblExpenseReason"
        Me.lblExpenseReason.Size = New System.Drawing.Size(96, 13)
        Me.lblExpenseReason.TabIndex = 111
        Me.lblExpenseReason.Text = "За"
        '
        'tbIdentityDoc
        '
        Me.tbIdentityDoc.BrowseButton = False
        Me.tbIdentityDoc.EnableEmpty = False
        Me.tbIdentityDoc.IsOperational = False
        Me.tbIdentityDoc.Location = New System.Drawing.Point(106, 63)
        Me.tbIdentityDoc.Name = "tbIdentityDoc"
        Me.tbIdentityDoc.NumbersOnly = False
        Me.tbIdentityDoc.Size = New System.Drawing.Size(300, 20)
        Me.tbIdentityDoc.TabIndex = 12
        '
        'tbAddress
        '
        Me.tbAddress.BrowseButton = False
        Me.tbAddress.EnableEmpty = False
        Me.tbAddress.IsOperational = False
        Me.tbAddress.Location = New System.Drawing.Point(106, 36)
        Me.tbAddress.Name = "tbAddress"
        Me.tbAddress.NumbersOnly = False
        Me.tbAddress.Size = New System.Drawing.Size(300, 20)
        Me.tbAddress.TabIndex = 11
        '
        'tbExpenseSum
        '
        Me.tbExpenseSum.BrowseButton = False
        Me.tbExpenseSum.EnableEmpty = False
        Me.tbExpenseSum.IsOperational = False
        Me.tbExpenseSum.Location = New System.Drawing.Point(106, 144)
        Me.tbExpenseSum.Name = "tbExpenseSum"
        Me.tbExpenseSum.NumbersOnly = True
        Me.tbExpenseSum.Size = New System.Drawing.Size(84, 20)
        Me.tbExpenseSum.TabIndex = 16
        Me.tbExpenseSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbExpenseReason
        '
        Me.tbExpenseReason.BrowseButton = False
        Me.tbExpenseReason.EnableEmpty = False
        Me.tbExpenseReason.IsOperational = False
        Me.tbExpenseReason.Location = New System.Drawing.Point(106, 117)
        Me.tbExpenseReason.Name = "tbExpenseReason"
        Me.tbExpenseReason.NumbersOnly = False
        Me.tbExpenseReason.Size = New System.Drawing.Size(300, 20)
        Me.tbExpenseReason.TabIndex = 15
        '
        'tbCountingTo
        '
        Me.tbCountingTo.BrowseButton = False
        Me.tbCountingTo.EnableEmpty = False
        Me.tbCountingTo.IsOperational = False
        Me.tbCountingTo.Location = New System.Drawing.Point(106, 9)
        Me.tbCountingTo.Name = "tbCountingTo"
        Me.tbCountingTo.NumbersOnly = False
        Me.tbCountingTo.Size = New System.Drawing.Size(300, 20)
        Me.tbCountingTo.TabIndex = 10
        '
        'CashOrdersForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(429, 281)
        Me.CancelButton = Me.btnCancel
        Me.AcceptButton = Me.btnOK
        Me.Controls.Add(Me.pnlExpense)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.pnlCredit)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CashOrdersForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Приходен/Разходен касов ордер"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.pnlCredit.ResumeLayout(False)
        Me.pnlCredit.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.pnlExpense.ResumeLayout(False)
        Me.pnlExpense.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
