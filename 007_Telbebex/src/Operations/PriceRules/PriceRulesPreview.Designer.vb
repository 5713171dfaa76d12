Namespace Operations.PriceRules
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PriceRulesPreview
    Inherits Telbebex.Controls.MIForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PriceRulesPreview))
        Me.lblPartner = New Telbebex.Controls.MILabel
        Me.lblObject = New Telbebex.Controls.MILabel
        Me.lblUser = New Telbebex.Controls.MILabel
        Me.tbPartner = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbObject = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbUser = New Telbebex.Controls.MITextBox(Me.components)
        Me.dgView = New Telbebex.Controls.MIDataGridView
        Me.MiGroupBox1 = New Telbebex.Controls.MIGroupBox
        Me.lbAppliedRules = New System.Windows.Forms.ListBox
        Me.btnOK = New Telbebex.Controls.MIButton
        Me.btnCancel = New Telbebex.Controls.MIButton
        Me.lblTotalSum = New Telbebex.Controls.MILabel
        Me.lblTotalVAT = New Telbebex.Controls.MILabel
        Me.lblTotalValue = New Telbebex.Controls.MILabel
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MiGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblPartner
        '
        Me.lblPartner.AutoSize = True
        Me.lblPartner.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPartner.Location = New System.Drawing.Point(11, 24)
        Me.lblPartner.Name = "lblPartner"
        Me.lblPartner.Size = New System.Drawing.Size(56, 13)
        Me.lblPartner.TabIndex = 0
        Me.lblPartner.Text = "Партньор"
        '
        'lblObject
        '
        Me.lblObject.AutoSize = True
        Me.lblObject.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblObject.Location = New System.Drawing.Point(12, 49)
        Me.lblObject.Name = "lblObject"
        Me.lblObject.Size = New System.Drawing.Size(38, 13)
        Me.lblObject.TabIndex = 1
        Me.lblObject.Text = "Обект"
        '
        'lblUser
        '
        Me.lblUser.AutoSize = True
        Me.lblUser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblUser.Location = New System.Drawing.Point(11, 75)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(67, 13)
        Me.lblUser.TabIndex = 2
        Me.lblUser.Text = "Потребител"
        '
        'tbPartner
        '
        Me.tbPartner.BrowseButton = False
        Me.tbPartner.Enabled = False
        Me.tbPartner.EnableEmpty = False
        Me.tbPartner.IsOperational = False
        Me.tbPartner.Location = New System.Drawing.Point(86, 21)
        Me.tbPartner.Name = "tbPartner"
        Me.tbPartner.NumbersOnly = False
        Me.tbPartner.Size = New System.Drawing.Size(206, 20)
        Me.tbPartner.TabIndex = 3
        Me.tbPartner.TabStop = False
        '
        'tbObject
        '
        Me.tbObject.BrowseButton = False
        Me.tbObject.Enabled = False
        Me.tbObject.EnableEmpty = False
        Me.tbObject.IsOperational = False
        Me.tbObject.Location = New System.Drawing.Point(86, 46)
        Me.tbObject.Name = "tbObject"
        Me.tbObject.NumbersOnly = False
        Me.tbObject.Size = New System.Drawing.Size(206, 20)
        Me.tbObject.TabIndex = 4
        Me.tbObject.TabStop = False
        '
        'tbUser
        '
        Me.tbUser.BrowseButton = False
        Me.tbUser.Enabled = False
        Me.tbUser.EnableEmpty = False
        Me.tbUser.IsOperational = False
        Me.tbUser.Location = New System.Drawing.Point(86, 72)
        Me.tbUser.Name = "tbUser"
        Me.tbUser.NumbersOnly = False
        Me.tbUser.Size = New System.Drawing.Size(206, 20)
        Me.tbUser.TabIndex = 5
        Me.tbUser.TabStop = False
        '
        'dgView
        '
        Me.dgView.AllowUserToAddRows = False
        Me.dgView.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgView.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.dgView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgView.EnableHeadersVisualStyles = False
        Me.dgView.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgView.Location = New System.Drawing.Point(12, 107)
        Me.dgView.Name = "dgView"
        Me.dgView.ReadOnly = True
        Me.dgView.RowHeadersWidth = 16
        Me.dgView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgView.RowTemplate.Height = 18
        Me.dgView.Size = New System.Drawing.Size(864, 298)
        Me.dgView.TabIndex = 6
        Me.dgView.TabStop = False
        Me.dgView.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.[Default]
        '
        'MiGroupBox1
        '
        Me.MiGroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.MiGroupBox1.Controls.Add(Me.lbAppliedRules)
        Me.MiGroupBox1.Location = New System.Drawing.Point(307, 2)
        Me.MiGroupBox1.Name = "MiGroupBox1"
        Me.MiGroupBox1.Size = New System.Drawing.Size(383, 99)
        Me.MiGroupBox1.TabIndex = 7
        Me.MiGroupBox1.TabStop = False
        Me.MiGroupBox1.Text = "Приложени правила"
        '
        'lbAppliedRules
        '
        Me.lbAppliedRules.FormattingEnabled = True
        Me.lbAppliedRules.Location = New System.Drawing.Point(12, 19)
        Me.lbAppliedRules.Name = "lbAppliedRules"
        Me.lbAppliedRules.Size = New System.Drawing.Size(358, 69)
        Me.lbAppliedRules.TabIndex = 0
        Me.lbAppliedRules.TabStop = False
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(366, 410)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "ОК"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(447, 410)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Отказ"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblTotalSum
        '
        Me.lblTotalSum.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotalSum.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblTotalSum.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTotalSum.Location = New System.Drawing.Point(696, 73)
        Me.lblTotalSum.Name = "lblTotalSum"
        Me.lblTotalSum.Size = New System.Drawing.Size(180, 16)
        Me.lblTotalSum.TabIndex = 14
        Me.lblTotalSum.Text = "TotalSum"
        Me.lblTotalSum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotalVAT
        '
        Me.lblTotalVAT.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotalVAT.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblTotalVAT.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTotalVAT.Location = New System.Drawing.Point(696, 47)
        Me.lblTotalVAT.Name = "lblTotalVAT"
        Me.lblTotalVAT.Size = New System.Drawing.Size(180, 16)
        Me.lblTotalVAT.TabIndex = 13
        Me.lblTotalVAT.Text = "TotalVAT"
        Me.lblTotalVAT.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotalValue
        '
        Me.lblTotalValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotalValue.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblTotalValue.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTotalValue.Location = New System.Drawing.Point(696, 21)
        Me.lblTotalValue.Name = "lblTotalValue"
        Me.lblTotalValue.Size = New System.Drawing.Size(180, 16)
        Me.lblTotalValue.TabIndex = 12
        Me.lblTotalValue.Text = "TotalValue"
        Me.lblTotalValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PriceRulesPreview
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(888, 438)
        Me.Controls.Add(Me.lblTotalSum)
        Me.Controls.Add(Me.lblTotalVAT)
        Me.Controls.Add(Me.lblTotalValue)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.MiGroupBox1)
        Me.Controls.Add(Me.dgView)
        Me.Controls.Add(Me.tbUser)
        Me.Controls.Add(Me.tbObject)
        Me.Controls.Add(Me.tbPartner)
        Me.Controls.Add(Me.lblUser)
        Me.Controls.Add(Me.lblObject)
        Me.Controls.Add(Me.lblPartner)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.English
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PriceRulesPreview"
        Me.Text = "Преглед на операция с приложени ценови правила"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MiGroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblPartner As Telbebex.Controls.MILabel
    Friend WithEvents lblObject As Telbebex.Controls.MILabel
    Friend WithEvents lblUser As Telbebex.Controls.MILabel

    Friend WithEvents tbPartner As Telbebex.Controls.MITextBox
    Friend WithEvents tbObject As Telbebex.Controls.MITextBox
    Friend WithEvents tbUser As Telbebex.Controls.MITextBox
    Protected WithEvents dgView As Telbebex.Controls.MIDataGridView
    Friend WithEvents MiGroupBox1 As Telbebex.Controls.MIGroupBox
    Friend WithEvents lbAppliedRules As System.Windows.Forms.ListBox
    Friend WithEvents btnOK As Telbebex.Controls.MIButton
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents lblTotalSum As Telbebex.Controls.MILabel
    Friend WithEvents lblTotalVAT As Telbebex.Controls.MILabel
    Friend WithEvents lblTotalValue As Telbebex.Controls.MILabel
End Class
End Namespace
