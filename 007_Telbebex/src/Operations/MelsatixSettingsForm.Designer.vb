Namespace Operations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MelsatixSettingsForm
    Inherits Telbebex.Controls.MIForm

    'Назначено Windows Forms Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.btnSave = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.lblEmail = New Telbebex.Controls.MILabel()
        Me.tbEmail = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblPassword = New Telbebex.Controls.MILabel()
        Me.tbPassword = New Telbebex.Controls.MITextBox(Me.components)
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Enabled = True
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSave.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSave.IsComboButton = False
        Me.btnSave.Location = New System.Drawing.Point(209, 69)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 9
        Me.btnSave.Text = "NOT TRANSLATED"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(8, 69)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "NOT TRANSLATED"
        '
        'lblEmail
        '
        Me.lblEmail.AutoSize = True
        Me.lblEmail.Location = New System.Drawing.Point(13, 13)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(105, 13)
        Me.lblEmail.TabIndex = 10
        Me.lblEmail.Text = "NOT TRANSLATED"
        '
        'tbEmail
        '
        Me.tbEmail.Browse_Button = Nothing
        Me.tbEmail.BrowseButton = False
        Me.tbEmail.Cue = Nothing
        Me.tbEmail.EnableEmpty = False
        Me.tbEmail.IsOperational = False
        Me.tbEmail.Location = New System.Drawing.Point(124, 10)
        Me.tbEmail.Name = "tbEmail"
        Me.tbEmail.NumbersOnly = False
        Me.tbEmail.Size = New System.Drawing.Size(155, 20)
        Me.tbEmail.TabIndex = 11
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(13, 43)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(105, 13)
        Me.lblPassword.TabIndex = 10
        Me.lblPassword.Text = "NOT TRANSLATED"
        '
        'tbPassword
        '
        Me.tbPassword.Browse_Button = Nothing
        Me.tbPassword.BrowseButton = False
        Me.tbPassword.Cue = Nothing
        Me.tbPassword.EnableEmpty = False
        Me.tbPassword.IsOperational = False
        Me.tbPassword.Location = New System.Drawing.Point(124, 40)
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.NumbersOnly = False
        Me.tbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbPassword.Size = New System.Drawing.Size(155, 20)
        Me.tbPassword.TabIndex = 12
        '
        'MelsatixSettingsForm
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(291, 99)
        Me.Controls.Add(Me.tbPassword)
        Me.Controls.Add(Me.tbEmail)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.lblEmail)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MelsatixSettingsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NOT TRANSLATED"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As Telbebex.Controls.MIButton
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents lblEmail As Telbebex.Controls.MILabel
    Friend WithEvents tbEmail As Telbebex.Controls.MITextBox
    Friend WithEvents lblPassword As Telbebex.Controls.MILabel
    Friend WithEvents tbPassword As Telbebex.Controls.MITextBox
End Class
End Namespace
