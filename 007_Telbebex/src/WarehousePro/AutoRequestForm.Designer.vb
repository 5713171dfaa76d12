Namespace WarehousePro
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoRequestForm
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
        Me.components = New System.ComponentModel.Container()
        Me.lblLine = New Telbebex.Controls.MILabel()
        Me.cmbOperation = New Telbebex.Controls.MIComboBox()
        Me.lblOperation = New Telbebex.Controls.MILabel()
        Me.cmbUser = New Telbebex.Controls.MIComboBox()
        Me.cmbObject = New Telbebex.Controls.MIComboBox()
        Me.lblUser = New Telbebex.Controls.MILabel()
        Me.lblObject = New Telbebex.Controls.MILabel()
        Me.lblPartner = New Telbebex.Controls.MILabel()
        Me.btnOK = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.cmbCriteria = New Telbebex.Controls.MIComboBox()
        Me.lblCriteria = New Telbebex.Controls.MILabel()
        Me.lblItemGroup = New Telbebex.Controls.MILabel()
        Me.tbItemGroup = New Telbebex.Controls.MITextBox(Me.components)
        Me.chbSupplierItemsOnly = New Telbebex.Controls.MICheckBox()
        Me.chbRoundQttyByMeasure2 = New Telbebex.Controls.MICheckBox()
        Me.tbPartners = New Telbebex.Controls.MITextBox(Me.components)
        Me.cmbSourceObject = New Telbebex.Controls.MIComboBox()
        Me.SuspendLayout()
        '
        'lblLine
        '
        Me.lblLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLine.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLine.Location = New System.Drawing.Point(3, 130)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(304, 2)
        Me.lblLine.TabIndex = 14
        '
        'cmbOperation
        '
        Me.cmbOperation.BackColor = System.Drawing.SystemColors.Window
        Me.cmbOperation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOperation.ItemHeight = 13
        Me.cmbOperation.Location = New System.Drawing.Point(105, 8)
        Me.cmbOperation.Name = "cmbOperation"
        Me.cmbOperation.Size = New System.Drawing.Size(200, 21)
        Me.cmbOperation.TabIndex = 0
        '
        'lblOperation
        '
        Me.lblOperation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblOperation.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOperation.Location = New System.Drawing.Point(4, 9)
        Me.lblOperation.Name = "lblOperation"
        Me.lblOperation.Size = New System.Drawing.Size(75, 16)
        Me.lblOperation.TabIndex = 12
        Me.lblOperation.Text = "Операция"
        '
        'cmbUser
        '
        Me.cmbUser.BackColor = System.Drawing.SystemColors.Window
        Me.cmbUser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUser.ItemHeight = 13
        Me.cmbUser.Location = New System.Drawing.Point(105, 194)
        Me.cmbUser.Name = "cmbUser"
        Me.cmbUser.Size = New System.Drawing.Size(200, 21)
        Me.cmbUser.TabIndex = 5
        '
        'cmbObject
        '
        Me.cmbObject.BackColor = System.Drawing.SystemColors.Window
        Me.cmbObject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbObject.ItemHeight = 13
        Me.cmbObject.Location = New System.Drawing.Point(105, 167)
        Me.cmbObject.Name = "cmbObject"
        Me.cmbObject.Size = New System.Drawing.Size(200, 21)
        Me.cmbObject.TabIndex = 4
        '
        'lblUser
        '
        Me.lblUser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblUser.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblUser.Location = New System.Drawing.Point(4, 196)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(95, 16)
        Me.lblUser.TabIndex = 8
        Me.lblUser.Text = "Потребител"
        '
        'lblObject
        '
        Me.lblObject.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblObject.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblObject.Location = New System.Drawing.Point(4, 169)
        Me.lblObject.Name = "lblObject"
        Me.lblObject.Size = New System.Drawing.Size(75, 16)
        Me.lblObject.TabIndex = 7
        Me.lblObject.Text = "Обект"
        '
        'lblPartner
        '
        Me.lblPartner.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPartner.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPartner.Location = New System.Drawing.Point(4, 142)
        Me.lblPartner.Name = "lblPartner"
        Me.lblPartner.Size = New System.Drawing.Size(75, 16)
        Me.lblPartner.TabIndex = 6
        Me.lblPartner.Text = "Партньор"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(80, 226)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(161, 226)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Отказ"
        '
        'cmbCriteria
        '
        Me.cmbCriteria.BackColor = System.Drawing.SystemColors.Window
        Me.cmbCriteria.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCriteria.ItemHeight = 13
        Me.cmbCriteria.Location = New System.Drawing.Point(105, 35)
        Me.cmbCriteria.Name = "cmbCriteria"
        Me.cmbCriteria.Size = New System.Drawing.Size(200, 21)
        Me.cmbCriteria.TabIndex = 1
        '
        'lblCriteria
        '
        Me.lblCriteria.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCriteria.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCriteria.Location = New System.Drawing.Point(4, 36)
        Me.lblCriteria.Name = "lblCriteria"
        Me.lblCriteria.Size = New System.Drawing.Size(75, 16)
        Me.lblCriteria.TabIndex = 16
        Me.lblCriteria.Text = "Критерий"
        '
        'lblItemGroup
        '
        Me.lblItemGroup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblItemGroup.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblItemGroup.Location = New System.Drawing.Point(4, 56)
        Me.lblItemGroup.Name = "lblItemGroup"
        Me.lblItemGroup.Size = New System.Drawing.Size(102, 28)
        Me.lblItemGroup.TabIndex = 3
        Me.lblItemGroup.Text = "Група стоки"
        Me.lblItemGroup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbItemGroup
        '
        Me.tbItemGroup.BrowseButton = True
        Me.tbItemGroup.Cue = Nothing
        Me.tbItemGroup.EnableEmpty = False
        Me.tbItemGroup.IsOperational = False
        Me.tbItemGroup.Location = New System.Drawing.Point(105, 60)
        Me.tbItemGroup.Name = "tbItemGroup"
        Me.tbItemGroup.NumbersOnly = False
        Me.tbItemGroup.Size = New System.Drawing.Size(200, 20)
        Me.tbItemGroup.TabIndex = 2
        '
        'chbSupplierItemsOnly
        '
        Me.chbSupplierItemsOnly.Location = New System.Drawing.Point(4, 86)
        Me.chbSupplierItemsOnly.Name = "chbSupplierItemsOnly"
        Me.chbSupplierItemsOnly.Size = New System.Drawing.Size(300, 16)
        Me.chbSupplierItemsOnly.TabIndex = 18
        Me.chbSupplierItemsOnly.Text = "Само стоките от доставчика"
        '
        'chbRoundQttyByMeasure2
        '
        Me.chbRoundQttyByMeasure2.Location = New System.Drawing.Point(4, 108)
        Me.chbRoundQttyByMeasure2.Name = "chbRoundQttyByMeasure2"
        Me.chbRoundQttyByMeasure2.Size = New System.Drawing.Size(306, 16)
        Me.chbRoundQttyByMeasure2.TabIndex = 19
        Me.chbRoundQttyByMeasure2.Text = "Допълване на количествата до втора мерна единица"
        '
        'tbPartners
        '
        Me.tbPartners.BrowseButton = True
        Me.tbPartners.Cue = Nothing
        Me.tbPartners.EnableEmpty = False
        Me.tbPartners.IsOperational = False
        Me.tbPartners.Location = New System.Drawing.Point(105, 140)
        Me.tbPartners.Name = "tbPartners"
        Me.tbPartners.NumbersOnly = False
        Me.tbPartners.Size = New System.Drawing.Size(200, 20)
        Me.tbPartners.TabIndex = 20
        '
        'cmbSourceObject
        '
        Me.cmbSourceObject.BackColor = System.Drawing.SystemColors.Window
        Me.cmbSourceObject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSourceObject.ItemHeight = 13
        Me.cmbSourceObject.Location = New System.Drawing.Point(105, 140)
        Me.cmbSourceObject.Name = "cmbSourceObject"
        Me.cmbSourceObject.Size = New System.Drawing.Size(200, 21)
        Me.cmbSourceObject.TabIndex = 3
        Me.cmbSourceObject.Visible = False
        '
        'AutoRequestForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(316, 261)
        Me.Controls.Add(Me.tbPartners)
        Me.Controls.Add(Me.tbItemGroup)
        Me.Controls.Add(Me.lblItemGroup)
        Me.Controls.Add(Me.lblCriteria)
        Me.Controls.Add(Me.cmbCriteria)
        Me.Controls.Add(Me.lblLine)
        Me.Controls.Add(Me.cmbOperation)
        Me.Controls.Add(Me.lblOperation)
        Me.Controls.Add(Me.cmbUser)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cmbObject)
        Me.Controls.Add(Me.cmbSourceObject)
        Me.Controls.Add(Me.lblUser)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblObject)
        Me.Controls.Add(Me.lblPartner)
        Me.Controls.Add(Me.chbSupplierItemsOnly)
        Me.Controls.Add(Me.chbRoundQttyByMeasure2)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AutoRequestForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Автоматични операции"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblObject As Telbebex.Controls.MILabel
    Friend WithEvents lblPartner As Telbebex.Controls.MILabel
    Friend WithEvents lblLine As Telbebex.Controls.MILabel
    Friend WithEvents cmbOperation As Telbebex.Controls.MIComboBox
    Friend WithEvents lblOperation As Telbebex.Controls.MILabel
    Friend WithEvents cmbUser As Telbebex.Controls.MIComboBox
    Friend WithEvents cmbObject As Telbebex.Controls.MIComboBox
    Friend WithEvents lblUser As Telbebex.Controls.MILabel
    Friend WithEvents btnOK As Telbebex.Controls.MIButton
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents cmbCriteria As Telbebex.Controls.MIComboBox
    Friend WithEvents lblCriteria As Telbebex.Controls.MILabel
    Friend WithEvents lblItemGroup As Telbebex.Controls.MILabel
    Friend WithEvents tbItemGroup As Telbebex.Controls.MITextBox
    Friend WithEvents chbSupplierItemsOnly As Telbebex.Controls.MICheckBox
    Friend WithEvents chbRoundQttyByMeasure2 As Telbebex.Controls.MICheckBox
    Friend WithEvents tbPartners As Telbebex.Controls.MITextBox
    Friend WithEvents cmbSourceObject As Telbebex.Controls.MIComboBox
End Class
End Namespace
