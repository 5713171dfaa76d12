<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdvancePaymentForm
    Inherits Telbebex.Controls.MIForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblPartner = New Telbebex.Controls.MILabel()
        Me.tbPartner = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblAdvanceAmount = New Telbebex.Controls.MILabel()
        Me.tbDebtSum = New Telbebex.Controls.MITextBox(Me.components)
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.btnOK = New Telbebex.Controls.MIButton()
        Me.lblBalance = New Telbebex.Controls.MILabel()
        Me.lblPartnerBalance = New Telbebex.Controls.MILabel()
        Me.lbPaymentType = New Telbebex.Controls.MILabel()
        Me.cbPaymentType = New Telbebex.Controls.MIComboBox()
        Me.lblObject = New Telbebex.Controls.MILabel()
        Me.cbObject = New Telbebex.Controls.MIComboBox()
        Me.chbPrintDocument = New Telbebex.Controls.MICheckBox()
        Me.chbPrintReceipt = New Telbebex.Controls.MICheckBox()
        Me.btnDeleteDoc = New Telbebex.Controls.MIButton()
        Me.cbVATGroup = New Telbebex.Controls.MIComboBox()
        Me.SuspendLayout()
        '
        'lblPartner
        '
        Me.lblPartner.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPartner.Location = New System.Drawing.Point(5, 15)
        Me.lblPartner.Margin = New System.Windows.Forms.Padding(0)
        Me.lblPartner.Name = "lblPartner"
        Me.lblPartner.Size = New System.Drawing.Size(105, 13)
        Me.lblPartner.TabIndex = 8
        Me.lblPartner.Text = "Партньор"
        '
        'tbPartner
        '
        Me.tbPartner.BrowseButton = True
        Me.tbPartner.Cue = Nothing
        Me.tbPartner.EnableEmpty = False
        Me.tbPartner.IsOperational = False
        Me.tbPartner.Location = New System.Drawing.Point(113, 12)
        Me.tbPartner.Name = "tbPartner"
        Me.tbPartner.NumbersOnly = False
        Me.tbPartner.Size = New System.Drawing.Size(250, 20)
        Me.tbPartner.TabIndex = 0
        '
        'lblAdvanceAmount
        '
        Me.lblAdvanceAmount.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblAdvanceAmount.Location = New System.Drawing.Point(5, 117)
        Me.lblAdvanceAmount.Margin = New System.Windows.Forms.Padding(0)
        Me.lblAdvanceAmount.Name = "lblAdvanceAmount"
        Me.lblAdvanceAmount.Size = New System.Drawing.Size(105, 26)
        Me.lblAdvanceAmount.TabIndex = 118
        Me.lblAdvanceAmount.Text = "Авансова сума"
        Me.lblAdvanceAmount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbDebtSum
        '
        Me.tbDebtSum.Browse_Button = Nothing
        Me.tbDebtSum.BrowseButton = False
        Me.tbDebtSum.Cue = Nothing
        Me.tbDebtSum.EnableEmpty = False
        Me.tbDebtSum.IsOperational = False
        Me.tbDebtSum.Location = New System.Drawing.Point(113, 122)
        Me.tbDebtSum.Name = "tbDebtSum"
        Me.tbDebtSum.NumbersOnly = True
        Me.tbDebtSum.Size = New System.Drawing.Size(122, 20)
        Me.tbDebtSum.TabIndex = 3
        Me.tbDebtSum.Text = "0.00"
        Me.tbDebtSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(190, 196)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Отказ"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(109, 196)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        '
        'lblBalance
        '
        Me.lblBalance.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblBalance.Location = New System.Drawing.Point(5, 97)
        Me.lblBalance.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBalance.Name = "lblBalance"
        Me.lblBalance.Size = New System.Drawing.Size(105, 13)
        Me.lblBalance.TabIndex = 13
        Me.lblBalance.Text = "Текущо салдо"
        '
        'lblPartnerBalance
        '
        Me.lblPartnerBalance.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPartnerBalance.Location = New System.Drawing.Point(113, 97)
        Me.lblPartnerBalance.Name = "lblPartnerBalance"
        Me.lblPartnerBalance.Size = New System.Drawing.Size(121, 13)
        Me.lblPartnerBalance.TabIndex = 14
        Me.lblPartnerBalance.Text = "0.00"
        Me.lblPartnerBalance.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbPaymentType
        '
        Me.lbPaymentType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbPaymentType.Location = New System.Drawing.Point(5, 68)
        Me.lbPaymentType.Margin = New System.Windows.Forms.Padding(0)
        Me.lbPaymentType.Name = "lbPaymentType"
        Me.lbPaymentType.Size = New System.Drawing.Size(105, 13)
        Me.lbPaymentType.TabIndex = 16
        Me.lbPaymentType.Text = "Начин на плащане "
        Me.lbPaymentType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbPaymentType
        '
        Me.cbPaymentType.BackColor = System.Drawing.SystemColors.Window
        Me.cbPaymentType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPaymentType.ItemHeight = 13
        Me.cbPaymentType.Location = New System.Drawing.Point(113, 65)
        Me.cbPaymentType.Name = "cbPaymentType"
        Me.cbPaymentType.Size = New System.Drawing.Size(250, 21)
        Me.cbPaymentType.TabIndex = 2
        '
        'lblObject
        '
        Me.lblObject.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblObject.Location = New System.Drawing.Point(5, 41)
        Me.lblObject.Margin = New System.Windows.Forms.Padding(0)
        Me.lblObject.Name = "lblObject"
        Me.lblObject.Size = New System.Drawing.Size(105, 13)
        Me.lblObject.TabIndex = 117
        Me.lblObject.Text = "Обект"
        Me.lblObject.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbObject
        '
        Me.cbObject.BackColor = System.Drawing.SystemColors.Window
        Me.cbObject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbObject.ItemHeight = 13
        Me.cbObject.Location = New System.Drawing.Point(113, 38)
        Me.cbObject.Name = "cbObject"
        Me.cbObject.Size = New System.Drawing.Size(250, 21)
        Me.cbObject.TabIndex = 1
        '
        'chbPrintDocument
        '
        Me.chbPrintDocument.AutoSize = True
        Me.chbPrintDocument.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbPrintDocument.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbPrintDocument.Location = New System.Drawing.Point(113, 148)
        Me.chbPrintDocument.Name = "chbPrintDocument"
        Me.chbPrintDocument.Size = New System.Drawing.Size(191, 18)
        Me.chbPrintDocument.TabIndex = 4
        Me.chbPrintDocument.Text = "Печат на документ за плащане"
        '
        'chbPrintReceipt
        '
        Me.chbPrintReceipt.AutoSize = True
        Me.chbPrintReceipt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbPrintReceipt.Location = New System.Drawing.Point(113, 172)
        Me.chbPrintReceipt.Name = "chbPrintReceipt"
        Me.chbPrintReceipt.Size = New System.Drawing.Size(130, 18)
        Me.chbPrintReceipt.TabIndex = 5
        Me.chbPrintReceipt.Text = "Касова бележка"
        '
        'btnDeleteDoc
        '
        Me.btnDeleteDoc.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteDoc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDeleteDoc.IsComboButton = False
        Me.btnDeleteDoc.Location = New System.Drawing.Point(240, 92)
        Me.btnDeleteDoc.Name = "btnDeleteDoc"
        Me.btnDeleteDoc.Size = New System.Drawing.Size(124, 23)
        Me.btnDeleteDoc.TabIndex = 119
        Me.btnDeleteDoc.Text = "Анулиране"
        '
        'cbVATGroup
        '
        Me.cbVATGroup.BackColor = System.Drawing.SystemColors.Window
        Me.cbVATGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbVATGroup.ItemHeight = 13
        Me.cbVATGroup.Location = New System.Drawing.Point(241, 121)
        Me.cbVATGroup.Name = "cbVATGroup"
        Me.cbVATGroup.Size = New System.Drawing.Size(122, 21)
        Me.cbVATGroup.TabIndex = 120
        '
        'AdvancePaymentForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(375, 229)
        Me.Controls.Add(Me.cbVATGroup)
        Me.Controls.Add(Me.chbPrintReceipt)
        Me.Controls.Add(Me.chbPrintDocument)
        Me.Controls.Add(Me.lblObject)
        Me.Controls.Add(Me.cbObject)
        Me.Controls.Add(Me.lbPaymentType)
        Me.Controls.Add(Me.cbPaymentType)
        Me.Controls.Add(Me.lblPartnerBalance)
        Me.Controls.Add(Me.lblBalance)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblAdvanceAmount)
        Me.Controls.Add(Me.tbDebtSum)
        Me.Controls.Add(Me.lblPartner)
        Me.Controls.Add(Me.tbPartner)
        Me.Controls.Add(Me.btnDeleteDoc)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AdvancePaymentForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Авансово плащане"
        Call Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Protected WithEvents lblPartner As Telbebex.Controls.MILabel
    Protected Friend WithEvents tbPartner As Telbebex.Controls.MITextBox
    Friend WithEvents lblAdvanceAmount As Telbebex.Controls.MILabel
    Friend WithEvents tbDebtSum As Telbebex.Controls.MITextBox
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents btnOK As Telbebex.Controls.MIButton
    Friend WithEvents lblBalance As Telbebex.Controls.MILabel
    Friend WithEvents lblPartnerBalance As Telbebex.Controls.MILabel
    Friend WithEvents lbPaymentType As Telbebex.Controls.MILabel
    Friend WithEvents cbPaymentType As Telbebex.Controls.MIComboBox
    Friend WithEvents lblObject As Telbebex.Controls.MILabel
    Friend WithEvents cbObject As Telbebex.Controls.MIComboBox
    Friend WithEvents chbPrintDocument As Telbebex.Controls.MICheckBox
    Friend WithEvents chbPrintReceipt As Telbebex.Controls.MICheckBox
    Friend WithEvents btnDeleteDoc As Telbebex.Controls.MIButton
    Friend WithEvents cbVATGroup As Telbebex.Controls.MIComboBox
End Class
