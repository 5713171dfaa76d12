Namespace Operations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NoteForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NoteForm))
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.btnOK = New Telbebex.Controls.MIButton()
        Me.tbNote = New Telbebex.Controls.MITextBox(Me.components)
        Me.chbKeepNote = New Telbebex.Controls.MICheckBox()
        Me.cmbNoteList = New Telbebex.Controls.MIComboBox()
        Me.tbPhone = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbEmail = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblEmail = New Telbebex.Controls.MILabel()
        Me.lblPhone = New Telbebex.Controls.MILabel()
        Me.EmailErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.chbApplyToAll = New Telbebex.Controls.MICheckBox()
        Me.lblVATNumber = New Telbebex.Controls.MILabel()
        Me.tbVATNumber = New Telbebex.Controls.MITextBox(Me.components)
        Me.chbVATNumber = New Telbebex.Controls.MICheckBox()
        CType(Me.EmailErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(310, 40)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Отказ"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(310, 12)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        '
        'tbNote
        '
        Me.tbNote.Browse_Button = Nothing
        Me.tbNote.BrowseButton = False
        Me.tbNote.Cue = Nothing
        Me.tbNote.EnableEmpty = False
        Me.tbNote.IsOperational = False
        Me.tbNote.Location = New System.Drawing.Point(12, 36)
        Me.tbNote.MaxLength = 255
        Me.tbNote.Multiline = True
        Me.tbNote.Name = "tbNote"
        Me.tbNote.NumbersOnly = False
        Me.tbNote.Size = New System.Drawing.Size(285, 94)
        Me.tbNote.TabIndex = 0
        '
        'chbKeepNote
        '
        Me.chbKeepNote.Location = New System.Drawing.Point(12, 134)
        Me.chbKeepNote.Name = "chbKeepNote"
        Me.chbKeepNote.Size = New System.Drawing.Size(285, 20)
        Me.chbKeepNote.TabIndex = 1
        Me.chbKeepNote.Text = "Постоянна забележка"
        '
        'cmbNoteList
        '
        Me.cmbNoteList.BackColor = System.Drawing.Color.White
        Me.cmbNoteList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNoteList.ForeColor = System.Drawing.Color.Black
        Me.cmbNoteList.ItemHeight = 13
        Me.cmbNoteList.Location = New System.Drawing.Point(12, 12)
        Me.cmbNoteList.Name = "cmbNoteList"
        Me.cmbNoteList.Size = New System.Drawing.Size(285, 21)
        Me.cmbNoteList.TabIndex = 6
        '
        'tbPhone
        '
        Me.tbPhone.Browse_Button = Nothing
        Me.tbPhone.BrowseButton = False
        Me.tbPhone.Cue = Nothing
        Me.tbPhone.EnableEmpty = False
        Me.tbPhone.IsOperational = False
        Me.tbPhone.Location = New System.Drawing.Point(122, 206)
        Me.tbPhone.Name = "tbPhone"
        Me.tbPhone.NumbersOnly = False
        Me.tbPhone.Size = New System.Drawing.Size(175, 20)
        Me.tbPhone.TabIndex = 3
        '
        'tbEmail
        '
        Me.tbEmail.Browse_Button = Nothing
        Me.tbEmail.BrowseButton = False
        Me.tbEmail.Cue = Nothing
        Me.tbEmail.EnableEmpty = False
        Me.tbEmail.IsOperational = False
        Me.tbEmail.Location = New System.Drawing.Point(122, 180)
        Me.tbEmail.Name = "tbEmail"
        Me.tbEmail.NumbersOnly = False
        Me.tbEmail.Size = New System.Drawing.Size(175, 20)
        Me.tbEmail.TabIndex = 2
        '
        'lblEmail
        '
        Me.lblEmail.AutoSize = True
        Me.lblEmail.Location = New System.Drawing.Point(12, 183)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(35, 13)
        Me.lblEmail.TabIndex = 7
        Me.lblEmail.Text = "E-mail"
        '
        'lblPhone
        '
        Me.lblPhone.AutoSize = True
        Me.lblPhone.Location = New System.Drawing.Point(12, 209)
        Me.lblPhone.Name = "lblPhone"
        Me.lblPhone.Size = New System.Drawing.Size(52, 13)
        Me.lblPhone.TabIndex = 8
        Me.lblPhone.Text = "Телефон"
        '
        'EmailErrorProvider
        '
        Me.EmailErrorProvider.ContainerControl = Me
        Me.EmailErrorProvider.Icon = CType(resources.GetObject("EmailErrorProvider.Icon"), System.Drawing.Icon)
        '
        'chbApplyToAll
        '
        Me.chbApplyToAll.Checked = True
        Me.chbApplyToAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbApplyToAll.Location = New System.Drawing.Point(12, 154)
        Me.chbApplyToAll.Name = "chbApplyToAll"
        Me.chbApplyToAll.Size = New System.Drawing.Size(285, 20)
        Me.chbApplyToAll.TabIndex = 9
        Me.chbApplyToAll.Text = "Приложи за всички"
        '
        'lblVATNumber
        '
        Me.lblVATNumber.AutoSize = True
        Me.lblVATNumber.Location = New System.Drawing.Point(12, 183)
        Me.lblVATNumber.Name = "lblVATNumber"
        Me.lblVATNumber.Size = New System.Drawing.Size(46, 13)
        Me.lblVATNumber.TabIndex = 10
        Me.lblVATNumber.Text = "ДДС №"
        '
        'tbVATNumber
        '
        Me.tbVATNumber.Browse_Button = Nothing
        Me.tbVATNumber.BrowseButton = False
        Me.tbVATNumber.Cue = Nothing
        Me.tbVATNumber.EnableEmpty = False
        Me.tbVATNumber.IsOperational = False
        Me.tbVATNumber.Location = New System.Drawing.Point(122, 180)
        Me.tbVATNumber.Name = "tbVATNumber"
        Me.tbVATNumber.NumbersOnly = False
        Me.tbVATNumber.Size = New System.Drawing.Size(175, 20)
        Me.tbVATNumber.TabIndex = 11
        '
        'chbVATNumber
        '
        Me.chbVATNumber.Checked = True
        Me.chbVATNumber.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbVATNumber.Location = New System.Drawing.Point(12, 180)
        Me.chbVATNumber.Name = "chbVATNumber"
        Me.chbVATNumber.Size = New System.Drawing.Size(104, 20)
        Me.chbVATNumber.TabIndex = 12
        Me.chbVATNumber.Text = "ДДС Номер"
        Me.chbVATNumber.Visible = False
        '
        'NoteForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(397, 234)
        Me.Controls.Add(Me.chbVATNumber)
        Me.Controls.Add(Me.tbVATNumber)
        Me.Controls.Add(Me.lblVATNumber)
        Me.Controls.Add(Me.chbApplyToAll)
        Me.Controls.Add(Me.lblPhone)
        Me.Controls.Add(Me.lblEmail)
        Me.Controls.Add(Me.tbEmail)
        Me.Controls.Add(Me.tbPhone)
        Me.Controls.Add(Me.cmbNoteList)
        Me.Controls.Add(Me.chbKeepNote)
        Me.Controls.Add(Me.tbNote)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NoteForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Забележка към операция"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        CType(Me.EmailErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents btnOK As Telbebex.Controls.MIButton
    Friend WithEvents tbNote As Telbebex.Controls.MITextBox
    Friend WithEvents chbKeepNote As Telbebex.Controls.MICheckBox
    Friend WithEvents cmbNoteList As Telbebex.Controls.MIComboBox
    Friend WithEvents tbPhone As Telbebex.Controls.MITextBox
    Friend WithEvents tbEmail As Telbebex.Controls.MITextBox
    Friend WithEvents lblEmail As Telbebex.Controls.MILabel
    Friend WithEvents lblPhone As Telbebex.Controls.MILabel
    Friend WithEvents EmailErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents chbApplyToAll As Telbebex.Controls.MICheckBox
    Friend WithEvents lblVATNumber As Telbebex.Controls.MILabel
    Friend WithEvents tbVATNumber As Telbebex.Controls.MITextBox
    Friend WithEvents chbVATNumber As Telbebex.Controls.MICheckBox
End Class
End Namespace
