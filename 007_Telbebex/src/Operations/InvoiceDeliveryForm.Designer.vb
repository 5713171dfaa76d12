Namespace Operations
Partial Class InvoiceDeliveryForm
    Inherits Telbebex.Controls.MIForm

    'Overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Me.components = New System.ComponentModel.Container()
        Me.tbDate = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbNumber = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblDate = New Telbebex.Controls.MILabel()
        Me.lblNumber = New Telbebex.Controls.MILabel()
        Me.btnOK = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.lblPayment = New Telbebex.Controls.MILabel()
        Me.cmbPaymentType = New Telbebex.Controls.MIComboBox()
        Me.grpInformation = New Telbebex.Controls.MIGroupBox()
        Me.lblPartnerPreview = New Telbebex.Controls.MILabel()
        Me.lblTotalSum = New Telbebex.Controls.MILabel()
        Me.grpBase = New Telbebex.Controls.MIGroupBox()
        Me.tbToInvoiceDate = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbToInvoiceNo = New Telbebex.Controls.MITextBox(Me.components)
        Me.lbExternalInvoiceDate = New Telbebex.Controls.MILabel()
        Me.lbExternalInvoiceNumber = New Telbebex.Controls.MILabel()
        Me.grpInformation.SuspendLayout()
        Me.grpBase.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbDate
        '
        Me.tbDate.BrowseButton = False
        Me.tbDate.EnableEmpty = False
        Me.tbDate.IsOperational = False
        Me.tbDate.Location = New System.Drawing.Point(100, 45)
        Me.tbDate.Name = "tbDate"
        Me.tbDate.NumbersOnly = False
        Me.tbDate.Size = New System.Drawing.Size(200, 20)
        Me.tbDate.TabIndex = 1
        Me.tbDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbNumber
        '
        Me.tbNumber.BrowseButton = False
        Me.tbNumber.EnableEmpty = False
        Me.tbNumber.IsOperational = False
        Me.tbNumber.Location = New System.Drawing.Point(100, 18)
        Me.tbNumber.MaxLength = 10
        Me.tbNumber.Name = "tbNumber"
        Me.tbNumber.NumbersOnly = True
        Me.tbNumber.Size = New System.Drawing.Size(200, 20)
        Me.tbNumber.TabIndex = 0
        Me.tbNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblDate
        '
        Me.lblDate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDate.Location = New System.Drawing.Point(6, 48)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(60, 17)
        Me.lblDate.TabIndex = 6
        Me.lblDate.Text = "Дата"
        '
        'lblNumber
        '
        Me.lblNumber.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblNumber.Location = New System.Drawing.Point(6, 21)
        Me.lblNumber.Name = "lblNumber"
        Me.lblNumber.Size = New System.Drawing.Size(60, 17)
        Me.lblNumber.TabIndex = 7
        Me.lblNumber.Text = "Номер"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(91, 218)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "ОК"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(169, 218)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Отказ"
        '
        'lblPayment
        '
        Me.lblPayment.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblPayment.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPayment.Location = New System.Drawing.Point(6, 127)
        Me.lblPayment.Name = "lblPayment"
        Me.lblPayment.Size = New System.Drawing.Size(80, 17)
        Me.lblPayment.TabIndex = 3
        Me.lblPayment.Text = "Плащане"
        '
        'cmbPaymentType
        '
        Me.cmbPaymentType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbPaymentType.BackColor = System.Drawing.SystemColors.Window
        Me.cmbPaymentType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPaymentType.ItemHeight = 13
        Me.cmbPaymentType.Location = New System.Drawing.Point(100, 124)
        Me.cmbPaymentType.Name = "cmbPaymentType"
        Me.cmbPaymentType.Size = New System.Drawing.Size(200, 21)
        Me.cmbPaymentType.TabIndex = 4
        '
        'grpInformation
        '
        Me.grpInformation.BackColor = System.Drawing.SystemColors.Control
        Me.grpInformation.Controls.Add(Me.lblPartnerPreview)
        Me.grpInformation.Controls.Add(Me.lblTotalSum)
        Me.grpInformation.Location = New System.Drawing.Point(6, 6)
        Me.grpInformation.Name = "grpInformation"
        Me.grpInformation.Size = New System.Drawing.Size(322, 46)
        Me.grpInformation.TabIndex = 2
        Me.grpInformation.TabStop = False
        Me.grpInformation.Text = "Информация"
        '
        'lblPartnerPreview
        '
        Me.lblPartnerPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblPartnerPreview.Location = New System.Drawing.Point(6, 12)
        Me.lblPartnerPreview.Name = "lblPartnerPreview"
        Me.lblPartnerPreview.Size = New System.Drawing.Size(180, 32)
        Me.lblPartnerPreview.TabIndex = 0
        Me.lblPartnerPreview.Text = "Партньор"
        Me.lblPartnerPreview.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTotalSum
        '
        Me.lblTotalSum.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTotalSum.Location = New System.Drawing.Point(186, 12)
        Me.lblTotalSum.Name = "lblTotalSum"
        Me.lblTotalSum.Size = New System.Drawing.Size(132, 32)
        Me.lblTotalSum.TabIndex = 1
        Me.lblTotalSum.Text = "TotalSum"
        Me.lblTotalSum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpBase
        '
        Me.grpBase.BackColor = System.Drawing.SystemColors.Control
        Me.grpBase.Controls.Add(Me.tbToInvoiceDate)
        Me.grpBase.Controls.Add(Me.tbToInvoiceNo)
        Me.grpBase.Controls.Add(Me.lbExternalInvoiceDate)
        Me.grpBase.Controls.Add(Me.lbExternalInvoiceNumber)
        Me.grpBase.Controls.Add(Me.lblNumber)
        Me.grpBase.Controls.Add(Me.tbNumber)
        Me.grpBase.Controls.Add(Me.lblDate)
        Me.grpBase.Controls.Add(Me.tbDate)
        Me.grpBase.Controls.Add(Me.lblPayment)
        Me.grpBase.Controls.Add(Me.cmbPaymentType)
        Me.grpBase.Location = New System.Drawing.Point(6, 56)
        Me.grpBase.Name = "grpBase"
        Me.grpBase.Size = New System.Drawing.Size(322, 158)
        Me.grpBase.TabIndex = 0
        Me.grpBase.TabStop = False
        Me.grpBase.Text = "Основни"
        '
        'tbToInvoiceDate
        '
        Me.tbToInvoiceDate.BrowseButton = False
        Me.tbToInvoiceDate.EnableEmpty = False
        Me.tbToInvoiceDate.IsOperational = False
        Me.tbToInvoiceDate.Location = New System.Drawing.Point(100, 98)
        Me.tbToInvoiceDate.Name = "tbToInvoiceDate"
        Me.tbToInvoiceDate.NumbersOnly = False
        Me.tbToInvoiceDate.Size = New System.Drawing.Size(200, 20)
        Me.tbToInvoiceDate.TabIndex = 3
        Me.tbToInvoiceDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbToInvoiceNo
        '
        Me.tbToInvoiceNo.BrowseButton = False
        Me.tbToInvoiceNo.EnableEmpty = False
        Me.tbToInvoiceNo.IsOperational = False
        Me.tbToInvoiceNo.Location = New System.Drawing.Point(100, 72)
        Me.tbToInvoiceNo.MaxLength = 10
        Me.tbToInvoiceNo.Name = "tbToInvoiceNo"
        Me.tbToInvoiceNo.NumbersOnly = True
        Me.tbToInvoiceNo.Size = New System.Drawing.Size(200, 20)
        Me.tbToInvoiceNo.TabIndex = 2
        Me.tbToInvoiceNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbExternalInvoiceDate
        '
        Me.lbExternalInvoiceDate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbExternalInvoiceDate.Location = New System.Drawing.Point(6, 101)
        Me.lbExternalInvoiceDate.Name = "lbExternalInvoiceDate"
        Me.lbExternalInvoiceDate.Size = New System.Drawing.Size(90, 17)
        Me.lbExternalInvoiceDate.TabIndex = 9
        Me.lbExternalInvoiceDate.Text = "От дата"
        '
        'lbExternalInvoiceNumber
        '
        Me.lbExternalInvoiceNumber.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbExternalInvoiceNumber.Location = New System.Drawing.Point(6, 75)
        Me.lbExternalInvoiceNumber.Name = "lbExternalInvoiceNumber"
        Me.lbExternalInvoiceNumber.Size = New System.Drawing.Size(90, 17)
        Me.lbExternalInvoiceNumber.TabIndex = 8
        Me.lbExternalInvoiceNumber.Text = "Към фактура"
        '
        'InvoiceDeliveryForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(334, 248)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.grpInformation)
        Me.Controls.Add(Me.grpBase)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InvoiceDeliveryForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Доставна фактура"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.grpInformation.ResumeLayout(False)
        Me.grpBase.ResumeLayout(False)
        Me.grpBase.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbDate As Telbebex.Controls.MITextBox
    Friend WithEvents tbNumber As Telbebex.Controls.MITextBox
    Friend WithEvents lblDate As Telbebex.Controls.MILabel
    Friend WithEvents lblNumber As Telbebex.Controls.MILabel
    Friend WithEvents btnOK As Telbebex.Controls.MIButton
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents lblPayment As Telbebex.Controls.MILabel
    Friend WithEvents cmbPaymentType As Telbebex.Controls.MIComboBox
    Friend WithEvents grpInformation As Telbebex.Controls.MIGroupBox
    Friend WithEvents lblPartnerPreview As Telbebex.Controls.MILabel
    Friend WithEvents lblTotalSum As Telbebex.Controls.MILabel
    Friend WithEvents grpBase As Telbebex.Controls.MIGroupBox
    Friend WithEvents lbExternalInvoiceNumber As Telbebex.Controls.MILabel
    Friend WithEvents lbExternalInvoiceDate As Telbebex.Controls.MILabel
    Friend WithEvents tbToInvoiceDate As Telbebex.Controls.MITextBox
    Friend WithEvents tbToInvoiceNo As Telbebex.Controls.MITextBox
End Class
End Namespace
