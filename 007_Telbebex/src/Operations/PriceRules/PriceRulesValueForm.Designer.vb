Imports Telbebex.Controls

Namespace Operations.PriceRules
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PriceRulesValueForm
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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PriceRulesValueForm))
        Me.btnOK = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.pnValueType1 = New Telbebex.Controls.MIPanel()
        Me.lblTo = New Telbebex.Controls.MILabel()
        Me.lblFrom = New Telbebex.Controls.MILabel()
        Me.tbValueTo = New Telbebex.Controls.MIMaskedTextBox()
        Me.tbValueFrom = New Telbebex.Controls.MIMaskedTextBox()
        Me.lblCaption = New Telbebex.Controls.MILabel()
        Me.pnValueDate = New Telbebex.Controls.MIPanel()
        Me.tbDateTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbDateFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblDateTo = New Telbebex.Controls.MILabel()
        Me.lblDateFrom = New Telbebex.Controls.MILabel()
        Me.lblDateCaption = New Telbebex.Controls.MILabel()
        Me.pnValueType2 = New Telbebex.Controls.MIPanel()
        Me.tbMessage = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblMessage = New Telbebex.Controls.MILabel()
        Me.pnValueType3 = New Telbebex.Controls.MIPanel()
        Me.tbValue = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblValue = New Telbebex.Controls.MILabel()
        Me.lblBody = New Telbebex.Controls.MILabel()
        Me.pnValueType4 = New Telbebex.Controls.MIPanel()
        Me.tbEmail = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbBody = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblToEmail = New Telbebex.Controls.MILabel()
        Me.dgView = New Telbebex.Controls.MIDataGridViewOperations()
        Me.pnPrice = New Telbebex.Controls.MIPanel()
        Me.tbPriceOperand = New Telbebex.Controls.MITextBox(Me.components)
        Me.cmbPriceOperator = New Telbebex.Controls.MIComboBox()
        Me.tbCombo = New Telbebex.Controls.MITextBox(Me.components)
        Me.cmbPrice = New Telbebex.Controls.MIComboBox()
        Me.rbPriceGroup = New Telbebex.Controls.MIRadioButton()
        Me.lblPrice = New Telbebex.Controls.MILabel()
        Me.tbPrice = New Telbebex.Controls.MITextBox(Me.components)
        Me.rdbByValue = New Telbebex.Controls.MIRadioButton()
        Me.pnWeekDay = New Telbebex.Controls.MIPanel()
        Me.chbSunday = New Telbebex.Controls.MICheckBox()
        Me.chbSaturday = New Telbebex.Controls.MICheckBox()
        Me.chbFriday = New Telbebex.Controls.MICheckBox()
        Me.chbThursday = New Telbebex.Controls.MICheckBox()
        Me.chbWednesday = New Telbebex.Controls.MICheckBox()
        Me.chbTuesday = New Telbebex.Controls.MICheckBox()
        Me.chbMonday = New Telbebex.Controls.MICheckBox()
        Me.pnValueType1.SuspendLayout()
        Me.pnValueDate.SuspendLayout()
        Me.pnValueType2.SuspendLayout()
        Me.pnValueType3.SuspendLayout()
        Me.pnValueType4.SuspendLayout()
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnPrice.SuspendLayout()
        Me.cmbPriceOperator.SuspendLayout()
        Me.pnWeekDay.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(302, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 100
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(302, 33)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 101
        Me.btnCancel.Text = "Отказ"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'pnValueType1
        '
        Me.pnValueType1.BackColor = System.Drawing.SystemColors.Control
        Me.pnValueType1.Controls.Add(Me.lblTo)
        Me.pnValueType1.Controls.Add(Me.lblFrom)
        Me.pnValueType1.Controls.Add(Me.tbValueTo)
        Me.pnValueType1.Controls.Add(Me.tbValueFrom)
        Me.pnValueType1.Controls.Add(Me.lblCaption)
        Me.pnValueType1.Location = New System.Drawing.Point(2, 1)
        Me.pnValueType1.Name = "pnValueType1"
        Me.pnValueType1.Size = New System.Drawing.Size(276, 158)
        Me.pnValueType1.TabIndex = 0
        Me.pnValueType1.Visible = False
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblTo.Location = New System.Drawing.Point(147, 42)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(105, 13)
        Me.lblTo.TabIndex = 35
        Me.lblTo.Text = "NOT TRANSLATED"
        '
        'lblFrom
        '
        Me.lblFrom.AutoSize = True
        Me.lblFrom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblFrom.Location = New System.Drawing.Point(10, 41)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(105, 13)
        Me.lblFrom.TabIndex = 34
        Me.lblFrom.Text = "NOT TRANSLATED"
        '
        'tbValueTo
        '
        Me.tbValueTo.Location = New System.Drawing.Point(175, 39)
        Me.tbValueTo.Name = "tbValueTo"
        Me.tbValueTo.Size = New System.Drawing.Size(80, 20)
        Me.tbValueTo.TabIndex = 2
        '
        'tbValueFrom
        '
        Me.tbValueFrom.Location = New System.Drawing.Point(38, 39)
        Me.tbValueFrom.Name = "tbValueFrom"
        Me.tbValueFrom.Size = New System.Drawing.Size(80, 20)
        Me.tbValueFrom.TabIndex = 1
        '
        'lblCaption
        '
        Me.lblCaption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCaption.Location = New System.Drawing.Point(10, 10)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(270, 23)
        Me.lblCaption.TabIndex = 0
        Me.lblCaption.Text = "NOT TRANSLATED"
        '
        'pnValueDate
        '
        Me.pnValueDate.BackColor = System.Drawing.SystemColors.Control
        Me.pnValueDate.Controls.Add(Me.tbDateTo)
        Me.pnValueDate.Controls.Add(Me.tbDateFrom)
        Me.pnValueDate.Controls.Add(Me.lblDateTo)
        Me.pnValueDate.Controls.Add(Me.lblDateFrom)
        Me.pnValueDate.Controls.Add(Me.lblDateCaption)
        Me.pnValueDate.Location = New System.Drawing.Point(2, 1)
        Me.pnValueDate.Name = "pnValueDate"
        Me.pnValueDate.Size = New System.Drawing.Size(296, 158)
        Me.pnValueDate.TabIndex = 36
        Me.pnValueDate.Visible = False
        '
        'tbDateTo
        '
        Me.tbDateTo.BrowseButton = True
        Me.tbDateTo.Cue = Nothing
        Me.tbDateTo.EnableEmpty = False
        Me.tbDateTo.IsOperational = False
        Me.tbDateTo.Location = New System.Drawing.Point(175, 38)
        Me.tbDateTo.Name = "tbDateTo"
        Me.tbDateTo.NumbersOnly = False
        Me.tbDateTo.Size = New System.Drawing.Size(105, 20)
        Me.tbDateTo.TabIndex = 37
        Me.tbDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbDateFrom
        '
        Me.tbDateFrom.BrowseButton = True
        Me.tbDateFrom.Cue = Nothing
        Me.tbDateFrom.EnableEmpty = False
        Me.tbDateFrom.IsOperational = False
        Me.tbDateFrom.Location = New System.Drawing.Point(34, 38)
        Me.tbDateFrom.Name = "tbDateFrom"
        Me.tbDateFrom.NumbersOnly = False
        Me.tbDateFrom.Size = New System.Drawing.Size(105, 20)
        Me.tbDateFrom.TabIndex = 36
        Me.tbDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblDateTo
        '
        Me.lblDateTo.AutoSize = True
        Me.lblDateTo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDateTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDateTo.Location = New System.Drawing.Point(147, 42)
        Me.lblDateTo.Name = "lblDateTo"
        Me.lblDateTo.Size = New System.Drawing.Size(105, 13)
        Me.lblDateTo.TabIndex = 35
        Me.lblDateTo.Text = "NOT TRANSLATED"
        '
        'lblDateFrom
        '
        Me.lblDateFrom.AutoSize = True
        Me.lblDateFrom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDateFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDateFrom.Location = New System.Drawing.Point(10, 41)
        Me.lblDateFrom.Name = "lblDateFrom"
        Me.lblDateFrom.Size = New System.Drawing.Size(105, 13)
        Me.lblDateFrom.TabIndex = 34
        Me.lblDateFrom.Text = "NOT TRANSLATED"
        '
        'lblDateCaption
        '
        Me.lblDateCaption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDateCaption.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDateCaption.Location = New System.Drawing.Point(10, 9)
        Me.lblDateCaption.Name = "lblDateCaption"
        Me.lblDateCaption.Size = New System.Drawing.Size(270, 23)
        Me.lblDateCaption.TabIndex = 0
        Me.lblDateCaption.Text = "NOT TRANSLATED"
        '
        'pnValueType2
        '
        Me.pnValueType2.BackColor = System.Drawing.SystemColors.Control
        Me.pnValueType2.Controls.Add(Me.tbMessage)
        Me.pnValueType2.Controls.Add(Me.lblMessage)
        Me.pnValueType2.Location = New System.Drawing.Point(2, 1)
        Me.pnValueType2.Name = "pnValueType2"
        Me.pnValueType2.Size = New System.Drawing.Size(276, 158)
        Me.pnValueType2.TabIndex = 3
        Me.pnValueType2.Visible = False
        '
        'tbMessage
        '
        Me.tbMessage.Browse_Button = Nothing
        Me.tbMessage.BrowseButton = False
        Me.tbMessage.Cue = Nothing
        Me.tbMessage.EnableEmpty = False
        Me.tbMessage.IsOperational = False
        Me.tbMessage.Location = New System.Drawing.Point(10, 38)
        Me.tbMessage.Multiline = True
        Me.tbMessage.Name = "tbMessage"
        Me.tbMessage.NumbersOnly = False
        Me.tbMessage.Size = New System.Drawing.Size(270, 108)
        Me.tbMessage.TabIndex = 4
        '
        'lblMessage
        '
        Me.lblMessage.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMessage.Location = New System.Drawing.Point(10, 4)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(270, 23)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "NOT TRANSLATED"
        '
        'pnValueType3
        '
        Me.pnValueType3.BackColor = System.Drawing.SystemColors.Control
        Me.pnValueType3.Controls.Add(Me.tbValue)
        Me.pnValueType3.Controls.Add(Me.lblValue)
        Me.pnValueType3.Location = New System.Drawing.Point(2, 1)
        Me.pnValueType3.Name = "pnValueType3"
        Me.pnValueType3.Size = New System.Drawing.Size(276, 158)
        Me.pnValueType3.TabIndex = 5
        Me.pnValueType3.Visible = False
        '
        'tbValue
        '
        Me.tbValue.Browse_Button = Nothing
        Me.tbValue.BrowseButton = False
        Me.tbValue.Cue = Nothing
        Me.tbValue.EnableEmpty = False
        Me.tbValue.IsOperational = False
        Me.tbValue.Location = New System.Drawing.Point(13, 38)
        Me.tbValue.Name = "tbValue"
        Me.tbValue.NumbersOnly = False
        Me.tbValue.Size = New System.Drawing.Size(270, 20)
        Me.tbValue.TabIndex = 7
        '
        'lblValue
        '
        Me.lblValue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblValue.Location = New System.Drawing.Point(10, 6)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(270, 23)
        Me.lblValue.TabIndex = 0
        Me.lblValue.Text = "NOT TRANSLATED"
        '
        'lblBody
        '
        Me.lblBody.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblBody.Location = New System.Drawing.Point(3, 36)
        Me.lblBody.Name = "lblBody"
        Me.lblBody.Size = New System.Drawing.Size(79, 23)
        Me.lblBody.TabIndex = 3
        Me.lblBody.Text = "NOT TRANSLATED"
        '
        'pnValueType4
        '
        Me.pnValueType4.BackColor = System.Drawing.SystemColors.Control
        Me.pnValueType4.Controls.Add(Me.tbEmail)
        Me.pnValueType4.Controls.Add(Me.lblBody)
        Me.pnValueType4.Controls.Add(Me.tbBody)
        Me.pnValueType4.Controls.Add(Me.lblToEmail)
        Me.pnValueType4.Location = New System.Drawing.Point(2, 1)
        Me.pnValueType4.Name = "pnValueType4"
        Me.pnValueType4.Size = New System.Drawing.Size(276, 158)
        Me.pnValueType4.TabIndex = 7
        Me.pnValueType4.Visible = False
        '
        'tbEmail
        '
        Me.tbEmail.Browse_Button = Nothing
        Me.tbEmail.BrowseButton = False
        Me.tbEmail.Cue = Nothing
        Me.tbEmail.EnableEmpty = False
        Me.tbEmail.IsOperational = False
        Me.tbEmail.Location = New System.Drawing.Point(85, 6)
        Me.tbEmail.Name = "tbEmail"
        Me.tbEmail.NumbersOnly = False
        Me.tbEmail.Size = New System.Drawing.Size(208, 20)
        Me.tbEmail.TabIndex = 8
        '
        'tbBody
        '
        Me.tbBody.Browse_Button = Nothing
        Me.tbBody.BrowseButton = False
        Me.tbBody.Cue = Nothing
        Me.tbBody.EnableEmpty = False
        Me.tbBody.IsOperational = False
        Me.tbBody.Location = New System.Drawing.Point(85, 33)
        Me.tbBody.Multiline = True
        Me.tbBody.Name = "tbBody"
        Me.tbBody.NumbersOnly = False
        Me.tbBody.Size = New System.Drawing.Size(208, 122)
        Me.tbBody.TabIndex = 9
        Me.tbBody.Text = "NOT TRANSLATED"
        '
        'lblToEmail
        '
        Me.lblToEmail.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblToEmail.Location = New System.Drawing.Point(3, 9)
        Me.lblToEmail.Name = "lblToEmail"
        Me.lblToEmail.Size = New System.Drawing.Size(56, 23)
        Me.lblToEmail.TabIndex = 0
        Me.lblToEmail.Text = "NOT TRANSLATED"
        '
        'dgView
        '
        Me.dgView.AllowNewRow = True
        Me.dgView.AllowUserToAddRows = False
        Me.dgView.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(235, 235, 235)
        Me.dgView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgView.BackgroundImageOpacity = 0.0!
        Me.dgView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgView.EnableHeadersVisualStyles = False
        Me.dgView.GridColor = System.Drawing.Color.FromArgb(212, 208, 200)
        Me.dgView.HeaderContextMenu = Nothing
        Me.dgView.IsBackgroundImage = True
        Me.dgView.Location = New System.Drawing.Point(2, 6)
        Me.dgView.Name = "dgView"
        Me.dgView.RowHeadersWidth = 21
        Me.dgView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgView.RowTemplate.Height = 18
        Me.dgView.Size = New System.Drawing.Size(296, 149)
        Me.dgView.TabIndex = 10
        Me.dgView.Visible = False
        '
        'pnPrice
        '
        Me.pnPrice.BackColor = System.Drawing.SystemColors.Control
        Me.pnPrice.Controls.Add(Me.tbPriceOperand)
        Me.pnPrice.Controls.Add(Me.cmbPriceOperator)
        Me.pnPrice.Controls.Add(Me.cmbPrice)
        Me.pnPrice.Controls.Add(Me.rbPriceGroup)
        Me.pnPrice.Controls.Add(Me.lblPrice)
        Me.pnPrice.Controls.Add(Me.tbPrice)
        Me.pnPrice.Controls.Add(Me.rdbByValue)
        Me.pnPrice.Location = New System.Drawing.Point(2, 1)
        Me.pnPrice.Name = "pnPrice"
        Me.pnPrice.Size = New System.Drawing.Size(296, 158)
        Me.pnPrice.TabIndex = 37
        Me.pnPrice.Visible = False
        '
        'tbPriceOperand
        '
        Me.tbPriceOperand.Browse_Button = Nothing
        Me.tbPriceOperand.BrowseButton = False
        Me.tbPriceOperand.Cue = Nothing
        Me.tbPriceOperand.EnableEmpty = False
        Me.tbPriceOperand.IsOperational = False
        Me.tbPriceOperand.Location = New System.Drawing.Point(203, 86)
        Me.tbPriceOperand.Name = "tbPriceOperand"
        Me.tbPriceOperand.NumbersOnly = True
        Me.tbPriceOperand.Size = New System.Drawing.Size(90, 20)
        Me.tbPriceOperand.TabIndex = 6
        Me.tbPriceOperand.Text = "1"
        Me.tbPriceOperand.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmbPriceOperator
        '
        Me.cmbPriceOperator.BackColor = System.Drawing.SystemColors.Window
        Me.cmbPriceOperator.Controls.Add(Me.tbCombo)
        Me.cmbPriceOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPriceOperator.ItemHeight = 13
        Me.cmbPriceOperator.Location = New System.Drawing.Point(10, 86)
        Me.cmbPriceOperator.Name = "cmbPriceOperator"
        Me.cmbPriceOperator.Size = New System.Drawing.Size(187, 21)
        Me.cmbPriceOperator.TabIndex = 5
        '
        'tbCombo
        '
        Me.tbCombo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbCombo.Browse_Button = Nothing
        Me.tbCombo.BrowseButton = False
        Me.tbCombo.Cue = Nothing
        Me.tbCombo.EnableEmpty = False
        Me.tbCombo.IsOperational = False
        Me.tbCombo.Location = New System.Drawing.Point(0, 0)
        Me.tbCombo.MaxLength = 0
        Me.tbCombo.Name = "tbCombo"
        Me.tbCombo.NumbersOnly = False
        Me.tbCombo.Size = New System.Drawing.Size(187, 20)
        Me.tbCombo.TabIndex = 2
        Me.tbCombo.Visible = False
        '
        'cmbPrice
        '
        Me.cmbPrice.BackColor = System.Drawing.SystemColors.Window
        Me.cmbPrice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrice.ItemHeight = 13
        Me.cmbPrice.Location = New System.Drawing.Point(74, 58)
        Me.cmbPrice.Name = "cmbPrice"
        Me.cmbPrice.Size = New System.Drawing.Size(219, 21)
        Me.cmbPrice.TabIndex = 4
        '
        'rbPriceGroup
        '
        Me.rbPriceGroup.AutoSize = True
        Me.rbPriceGroup.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rbPriceGroup.Location = New System.Drawing.Point(10, 29)
        Me.rbPriceGroup.Name = "rbPriceGroup"
        Me.rbPriceGroup.Size = New System.Drawing.Size(123, 17)
        Me.rbPriceGroup.TabIndex = 3
        Me.rbPriceGroup.Text = "NOT TRANSLATED"
        Me.rbPriceGroup.UseVisualStyleBackColor = True
        '
        'lblPrice
        '
        Me.lblPrice.AutoSize = True
        Me.lblPrice.Location = New System.Drawing.Point(10, 60)
        Me.lblPrice.Name = "lblPrice"
        Me.lblPrice.Size = New System.Drawing.Size(105, 13)
        Me.lblPrice.TabIndex = 1
        Me.lblPrice.Text = "NOT TRANSLATED"
        '
        'tbPrice
        '
        Me.tbPrice.Browse_Button = Nothing
        Me.tbPrice.BrowseButton = False
        Me.tbPrice.Cue = Nothing
        Me.tbPrice.EnableEmpty = False
        Me.tbPrice.IsOperational = False
        Me.tbPrice.Location = New System.Drawing.Point(74, 58)
        Me.tbPrice.Name = "tbPrice"
        Me.tbPrice.NumbersOnly = True
        Me.tbPrice.Size = New System.Drawing.Size(151, 20)
        Me.tbPrice.TabIndex = 0
        '
        'rdbByValue
        '
        Me.rdbByValue.AutoSize = True
        Me.rdbByValue.Checked = True
        Me.rdbByValue.Location = New System.Drawing.Point(10, 6)
        Me.rdbByValue.Name = "rdbByValue"
        Me.rdbByValue.Size = New System.Drawing.Size(123, 17)
        Me.rdbByValue.TabIndex = 2
        Me.rdbByValue.TabStop = True
        Me.rdbByValue.Text = "NOT TRANSLATED"
        Me.rdbByValue.UseVisualStyleBackColor = True
        '
        'pnWeekDay
        '
        Me.pnWeekDay.BackColor = System.Drawing.SystemColors.Control
        Me.pnWeekDay.Controls.Add(Me.chbSunday)
        Me.pnWeekDay.Controls.Add(Me.chbSaturday)
        Me.pnWeekDay.Controls.Add(Me.chbFriday)
        Me.pnWeekDay.Controls.Add(Me.chbThursday)
        Me.pnWeekDay.Controls.Add(Me.chbWednesday)
        Me.pnWeekDay.Controls.Add(Me.chbTuesday)
        Me.pnWeekDay.Controls.Add(Me.chbMonday)
        Me.pnWeekDay.Location = New System.Drawing.Point(2, 1)
        Me.pnWeekDay.Name = "pnWeekDay"
        Me.pnWeekDay.Size = New System.Drawing.Size(296, 158)
        Me.pnWeekDay.TabIndex = 102
        Me.pnWeekDay.Visible = False
        '
        'chbSunday
        '
        Me.chbSunday.AutoSize = True
        Me.chbSunday.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbSunday.Location = New System.Drawing.Point(13, 129)
        Me.chbSunday.Name = "chbSunday"
        Me.chbSunday.Size = New System.Drawing.Size(124, 17)
        Me.chbSunday.TabIndex = 6
        Me.chbSunday.Text = "NOT TRANSLATED"
        Me.chbSunday.UseVisualStyleBackColor = True
        '
        'chbSaturday
        '
        Me.chbSaturday.AutoSize = True
        Me.chbSaturday.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbSaturday.Location = New System.Drawing.Point(13, 109)
        Me.chbSaturday.Name = "chbSaturday"
        Me.chbSaturday.Size = New System.Drawing.Size(124, 17)
        Me.chbSaturday.TabIndex = 5
        Me.chbSaturday.Text = "NOT TRANSLATED"
        Me.chbSaturday.UseVisualStyleBackColor = True
        '
        'chbFriday
        '
        Me.chbFriday.AutoSize = True
        Me.chbFriday.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbFriday.Location = New System.Drawing.Point(13, 89)
        Me.chbFriday.Name = "chbFriday"
        Me.chbFriday.Size = New System.Drawing.Size(124, 17)
        Me.chbFriday.TabIndex = 4
        Me.chbFriday.Text = "NOT TRANSLATED"
        Me.chbFriday.UseVisualStyleBackColor = True
        '
        'chbThursday
        '
        Me.chbThursday.AutoSize = True
        Me.chbThursday.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbThursday.Location = New System.Drawing.Point(13, 69)
        Me.chbThursday.Name = "chbThursday"
        Me.chbThursday.Size = New System.Drawing.Size(124, 17)
        Me.chbThursday.TabIndex = 3
        Me.chbThursday.Text = "NOT TRANSLATED"
        Me.chbThursday.UseVisualStyleBackColor = True
        '
        'chbWednesday
        '
        Me.chbWednesday.AutoSize = True
        Me.chbWednesday.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbWednesday.Location = New System.Drawing.Point(13, 49)
        Me.chbWednesday.Name = "chbWednesday"
        Me.chbWednesday.Size = New System.Drawing.Size(124, 17)
        Me.chbWednesday.TabIndex = 2
        Me.chbWednesday.Text = "NOT TRANSLATED"
        Me.chbWednesday.UseVisualStyleBackColor = True
        '
        'chbTuesday
        '
        Me.chbTuesday.AutoSize = True
        Me.chbTuesday.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbTuesday.Location = New System.Drawing.Point(13, 29)
        Me.chbTuesday.Name = "chbTuesday"
        Me.chbTuesday.Size = New System.Drawing.Size(124, 17)
        Me.chbTuesday.TabIndex = 1
        Me.chbTuesday.Text = "NOT TRANSLATED"
        Me.chbTuesday.UseVisualStyleBackColor = True
        '
        'chbMonday
        '
        Me.chbMonday.AutoSize = True
        Me.chbMonday.Location = New System.Drawing.Point(13, 9)
        Me.chbMonday.Name = "chbMonday"
        Me.chbMonday.Size = New System.Drawing.Size(124, 17)
        Me.chbMonday.TabIndex = 0
        Me.chbMonday.Text = "NOT TRANSLATED"
        Me.chbMonday.UseVisualStyleBackColor = True
        '
        'PriceRulesValueForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(381, 161)
        Me.Controls.Add(Me.pnValueDate)
        Me.Controls.Add(Me.dgView)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.pnWeekDay)
        Me.Controls.Add(Me.pnValueType4)
        Me.Controls.Add(Me.pnValueType3)
        Me.Controls.Add(Me.pnValueType2)
        Me.Controls.Add(Me.pnValueType1)
        Me.Controls.Add(Me.pnPrice)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PriceRulesValueForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NOT TRANSLATED"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.pnValueType1.ResumeLayout(False)
        Me.pnValueType1.PerformLayout()
        Me.pnValueDate.ResumeLayout(False)
        Me.pnValueDate.PerformLayout()
        Me.pnValueType2.ResumeLayout(False)
        Me.pnValueType2.PerformLayout()
        Me.pnValueType3.ResumeLayout(False)
        Me.pnValueType3.PerformLayout()
        Me.pnValueType4.ResumeLayout(False)
        Me.pnValueType4.PerformLayout()
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnPrice.ResumeLayout(False)
        Me.pnPrice.PerformLayout()
        Me.cmbPriceOperator.ResumeLayout(False)
        Me.cmbPriceOperator.PerformLayout()
        Me.pnWeekDay.ResumeLayout(False)
        Me.pnWeekDay.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnOK As Telbebex.Controls.MIButton
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents pnValueType1 As Telbebex.Controls.MIPanel
    Friend WithEvents lblCaption As Telbebex.Controls.MILabel
    Friend WithEvents tbValueTo As Telbebex.Controls.MIMaskedTextBox
    Friend WithEvents tbValueFrom As Telbebex.Controls.MIMaskedTextBox
    Friend WithEvents lblTo As Telbebex.Controls.MILabel
    Friend WithEvents lblFrom As Telbebex.Controls.MILabel
    Friend WithEvents pnValueType2 As Telbebex.Controls.MIPanel
    Friend WithEvents lblMessage As Telbebex.Controls.MILabel
    Friend WithEvents tbMessage As Telbebex.Controls.MITextBox
    Friend WithEvents pnValueType3 As Telbebex.Controls.MIPanel
    Friend WithEvents lblValue As Telbebex.Controls.MILabel
    Friend WithEvents pnValueType4 As Telbebex.Controls.MIPanel
    Friend WithEvents lblBody As Telbebex.Controls.MILabel
    Friend WithEvents tbEmail As Telbebex.Controls.MITextBox
    Friend WithEvents tbBody As Telbebex.Controls.MITextBox
    Friend WithEvents lblToEmail As Telbebex.Controls.MILabel
    Friend WithEvents dgView As Telbebex.Controls.MIDataGridViewOperations
    Friend WithEvents pnValueDate As Telbebex.Controls.MIPanel
    Friend WithEvents lblDateTo As Telbebex.Controls.MILabel
    Friend WithEvents lblDateFrom As Telbebex.Controls.MILabel
    Friend WithEvents lblDateCaption As Telbebex.Controls.MILabel
    Friend WithEvents tbDateTo As Telbebex.Controls.MITextBox
    Friend WithEvents tbDateFrom As Telbebex.Controls.MITextBox
    Friend WithEvents tbValue As Telbebex.Controls.MITextBox
    Friend WithEvents pnPrice As Telbebex.Controls.MIPanel
    Friend WithEvents rbPriceGroup As Telbebex.Controls.MIRadioButton
    Friend WithEvents rdbByValue As Telbebex.Controls.MIRadioButton
    Friend WithEvents lblPrice As Telbebex.Controls.MILabel
    Friend WithEvents tbPrice As Telbebex.Controls.MITextBox
    Friend WithEvents cmbPrice As Telbebex.Controls.MIComboBox
    Friend WithEvents pnWeekDay As Telbebex.Controls.MIPanel
    Friend WithEvents chbSunday As Telbebex.Controls.MICheckBox
    Friend WithEvents chbSaturday As Telbebex.Controls.MICheckBox
    Friend WithEvents chbFriday As Telbebex.Controls.MICheckBox
    Friend WithEvents chbThursday As Telbebex.Controls.MICheckBox
    Friend WithEvents chbWednesday As Telbebex.Controls.MICheckBox
    Friend WithEvents chbTuesday As Telbebex.Controls.MICheckBox
    Friend WithEvents chbMonday As Telbebex.Controls.MICheckBox
    Friend WithEvents cmbPriceOperator As Telbebex.Controls.MIComboBox
    Friend WithEvents tbCombo As Telbebex.Controls.MITextBox
    Friend WithEvents tbPriceOperand As Telbebex.Controls.MITextBox
End Class
End Namespace
