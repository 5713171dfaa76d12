Namespace Operations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CashBookEditForm
    Inherits Controls.MIForm

    'Форма пепризаписва dispose за да почисти листата от компоненти.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cbType As Controls.MIComboBox
    Friend WithEvents cmbDescription As Controls.MIComboBox
    Friend WithEvents btnCancel As Controls.MIButton
    Friend WithEvents tbSum As Controls.MITextBox
    Friend WithEvents tbDate As Controls.MITextBox
    Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents btnOK As Controls.MIButton
    Friend WithEvents chPrintOrder As Controls.MICheckBox
    Friend WithEvents lblSum As Controls.MILabel
    Friend WithEvents lblType As Controls.MILabel
    Friend WithEvents lblDescription As Controls.MILabel
    Friend WithEvents lblDate As Controls.MILabel
    Friend WithEvents cbObjects As Controls.MIComboBox
    Friend WithEvents lblObject As Controls.MILabel
    Friend WithEvents lblUser As Controls.MILabel
    Friend WithEvents cbUsers As Controls.MIComboBox
    'Необходим за Windows Form дизайнер.
    Private components As System.ComponentModel.IContainer

    'NOTE: Следната процедура е необходима за Windows Form дизайнер.
    'Може да се променя чрез дизайнер за Windows Forms.  
    'Не го променяйте чрез редактор за програмен код.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lblType = New Telbebex.Controls.MILabel
        Me.cbType = New Telbebex.Controls.MIComboBox
        Me.cmbDescription = New Telbebex.Controls.MIComboBox
        Me.lblDescription = New Telbebex.Controls.MILabel
        Me.tbSum = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbDate = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblSum = New Telbebex.Controls.MILabel
        Me.lblDate = New Telbebex.Controls.MILabel
        Me.btnCancel = New Telbebex.Controls.MIButton
        Me.btnOK = New Telbebex.Controls.MIButton
        Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.chPrintOrder = New Telbebex.Controls.MICheckBox
        Me.cbObjects = New Telbebex.Controls.MIComboBox
        Me.lblObject = New Telbebex.Controls.MILabel
        Me.lblUser = New Telbebex.Controls.MILabel
        Me.cbUsers = New Telbebex.Controls.MIComboBox
        Me.SuspendLayout()
        '
        'lblType
        '
        Me.lblType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblType.AutoSize = True
        Me.lblType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblType.Location = New System.Drawing.Point(6, 111)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(26, 13)
        Me.lblType.TabIndex = 350
        Me.lblType.Text = "Тип"
        '
        'cbType
        '
        Me.cbType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbType.BackColor = System.Drawing.SystemColors.Window
        Me.cbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbType.ItemHeight = 13
        Me.cbType.Location = New System.Drawing.Point(100, 108)
        Me.cbType.Name = "cbType"
        Me.cbType.Size = New System.Drawing.Size(228, 21)
        Me.cbType.TabIndex = 3
        '
        'cmbDescription
        '
        Me.cmbDescription.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDescription.ItemHeight = 13
        Me.cmbDescription.Location = New System.Drawing.Point(100, 36)
        Me.cmbDescription.Name = "cmbDescription"
        Me.cmbDescription.Size = New System.Drawing.Size(368, 21)
        Me.cmbDescription.TabIndex = 1
        '
        'lblDescription
        '
        Me.lblDescription.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDescription.Location = New System.Drawing.Point(6, 33)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(88, 26)
        Me.lblDescription.TabIndex = 354
        Me.lblDescription.Text = "Описание"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbSum
        '
        Me.tbSum.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tbSum.Browse_Button = Nothing
        Me.tbSum.BrowseButton = False
        Me.tbSum.Cue = Nothing
        Me.tbSum.EnableEmpty = False
        Me.tbSum.IsOperational = False
        Me.tbSum.Location = New System.Drawing.Point(100, 132)
        Me.tbSum.Name = "tbSum"
        Me.tbSum.NumbersOnly = True
        Me.tbSum.Size = New System.Drawing.Size(100, 20)
        Me.tbSum.TabIndex = 4
        Me.tbSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbDate
        '
        Me.tbDate.BrowseButton = True
        Me.tbDate.Cue = Nothing
        Me.tbDate.EnableEmpty = False
        Me.tbDate.IsOperational = False
        Me.tbDate.Location = New System.Drawing.Point(100, 12)
        Me.tbDate.Name = "tbDate"
        Me.tbDate.NumbersOnly = False
        Me.tbDate.Size = New System.Drawing.Size(124, 20)
        Me.tbDate.TabIndex = 0
        Me.tbDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblSum
        '
        Me.lblSum.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSum.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSum.Location = New System.Drawing.Point(6, 129)
        Me.lblSum.Name = "lblSum"
        Me.lblSum.Size = New System.Drawing.Size(88, 28)
        Me.lblSum.TabIndex = 355
        Me.lblSum.Text = "Сума"
        Me.lblSum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDate
        '
        Me.lblDate.AutoSize = True
        Me.lblDate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDate.Location = New System.Drawing.Point(6, 15)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(33, 13)
        Me.lblDate.TabIndex = 345
        Me.lblDate.Text = "Дата"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(251, 180)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(77, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Отказ"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(170, 180)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(77, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        Me.TelbebexToolTip.SetToolTip(Me.btnOK, "Записва данните за прихода/разхода и затваря прозореца")
        '
        'chPrintOrder
        '
        Me.chPrintOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chPrintOrder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chPrintOrder.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chPrintOrder.Location = New System.Drawing.Point(184, 156)
        Me.chPrintOrder.Name = "chPrintOrder"
        Me.chPrintOrder.Size = New System.Drawing.Size(284, 18)
        Me.chPrintOrder.TabIndex = 5
        Me.chPrintOrder.Text = "Печат на касов ордер"
        '
        'cbObjects
        '
        Me.cbObjects.BackColor = System.Drawing.SystemColors.Window
        Me.cbObjects.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbObjects.ItemHeight = 13
        Me.cbObjects.Location = New System.Drawing.Point(100, 60)
        Me.cbObjects.Name = "cbObjects"
        Me.cbObjects.Size = New System.Drawing.Size(368, 21)
        Me.cbObjects.TabIndex = 2
        '
        'lblObject
        '
        Me.lblObject.AutoSize = True
        Me.lblObject.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblObject.Location = New System.Drawing.Point(6, 63)
        Me.lblObject.Name = "lblObject"
        Me.lblObject.Size = New System.Drawing.Size(38, 13)
        Me.lblObject.TabIndex = 353
        Me.lblObject.Text = "Обект"
        '
        'lblUser
        '
        Me.lblUser.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblUser.Location = New System.Drawing.Point(6, 81)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(88, 26)
        Me.lblUser.TabIndex = 357
        Me.lblUser.Text = "Потребител"
        Me.lblUser.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbUsers
        '
        Me.cbUsers.BackColor = System.Drawing.SystemColors.Window
        Me.cbUsers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUsers.ItemHeight = 13
        Me.cbUsers.Location = New System.Drawing.Point(100, 84)
        Me.cbUsers.Name = "cbUsers"
        Me.cbUsers.Size = New System.Drawing.Size(368, 21)
        Me.cbUsers.TabIndex = 356
        '
        'CashBookEditForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(474, 215)
        Me.Controls.Add(Me.cbUsers)
        Me.Controls.Add(Me.lblObject)
        Me.Controls.Add(Me.cbObjects)
        Me.Controls.Add(Me.chPrintOrder)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.cmbDescription)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.tbSum)
        Me.Controls.Add(Me.tbDate)
        Me.Controls.Add(Me.lblSum)
        Me.Controls.Add(Me.lblDate)
        Me.Controls.Add(Me.cbType)
        Me.Controls.Add(Me.lblUser)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(306, 171)
        Me.Name = "CashBookEditForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Приход/Разход"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
