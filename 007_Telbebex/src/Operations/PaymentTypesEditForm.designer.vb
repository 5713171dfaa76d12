Namespace Operations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PaymentTypesEditForm
    Inherits Controls.MIForm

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
        Me.components = New System.ComponentModel.Container
        Me.lblName = New Controls.MILabel
        Me.lblType = New Controls.MILabel
        Me.tbName = New Controls.MITextBox(Me.components)
        Me.cmbPaymentType = New Controls.MIComboBox
        Me.btnSave = New Controls.MIButton
        Me.btnCancel = New Controls.MIButton
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(3, 10)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(29, 13)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Име"
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(3, 33)
        Me.lblType.Name = "lType"
        Me.lblType.Size = New System.Drawing.Size(26, 13)
        Me.lblType.TabIndex = 1
        Me.lblType.Text = "Тип"
        '
        'tbName
        '
        Me.tbName.BrowseButton = False
        Me.tbName.EnableEmpty = False
        Me.tbName.IsOperational = False
        Me.tbName.Location = New System.Drawing.Point(105, 6)
        Me.tbName.Name = "tbName"
        Me.tbName.NumbersOnly = False
        Me.tbName.Size = New System.Drawing.Size(180, 20)
        Me.tbName.TabIndex = 2
        '
        'cmbPaymentType
        '
        Me.cmbPaymentType.DataSource = Nothing
        Me.cmbPaymentType.DisplayMember = ""
        Me.cmbPaymentType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cmbPaymentType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPaymentType.IntegralHeight = True
        Me.cmbPaymentType.ItemHeight = 15
        Me.cmbPaymentType.Location = New System.Drawing.Point(105, 30)
        Me.cmbPaymentType.MaxDropDownItems = 8
        Me.cmbPaymentType.MaxLength = 0
        Me.cmbPaymentType.Name = "cmbPaymentType"
        Me.cmbPaymentType.SelectedIndex = -1
        Me.cmbPaymentType.SelectedItem = Nothing
        Me.cmbPaymentType.SelectedValue = Nothing
        Me.cmbPaymentType.Size = New System.Drawing.Size(180, 19)
        Me.cmbPaymentType.TabIndex = 3
        Me.cmbPaymentType.ValueMember = ""
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSave.IsComboButton = False
        Me.btnSave.Location = New System.Drawing.Point(82, 64)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "Запис"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(163, 64)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Отказ"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'PaymentTypesEditForm
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(294, 95)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.cmbPaymentType)
        Me.Controls.Add(Me.tbName)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.lblName)
        Me.Culture = Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PaymentTypesEditForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit payment type"
        Resources.Dictionary.ApplyResources(Me)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblName As Controls.MILabel
    Friend WithEvents lblType As Controls.MILabel
    Friend WithEvents tbName As Controls.MITextBox
    Friend WithEvents cmbPaymentType As Controls.MIComboBox
    Friend WithEvents btnSave As Controls.MIButton
    Friend WithEvents btnCancel As Controls.MIButton
End Class
End Namespace
