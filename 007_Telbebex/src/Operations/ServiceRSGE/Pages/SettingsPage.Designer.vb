Namespace Operations.ServiceRSGE.Pages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsPage
  Inherits System.Windows.Forms.UserControl

  'UserControl overrides dispose to clean up the component list.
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
    Me.btnInitialize = New Telbebex.Controls.MIButton
    Me.tbUserName = New Telbebex.Controls.MITextBox(Me.components)
    Me.tbPassword = New Telbebex.Controls.MIMaskedTextBox
    Me.lblUserName = New Telbebex.Controls.MILabel
    Me.lblPassword = New Telbebex.Controls.MILabel
    Me.SuspendLayout()
    '
    'btnInitialize
    '
    Me.btnInitialize.IsComboButton = False
    Me.btnInitialize.Location = New System.Drawing.Point(70, 134)
    Me.btnInitialize.Name = "btnInitialize"
    Me.btnInitialize.Size = New System.Drawing.Size(303, 23)
    Me.btnInitialize.TabIndex = 0
    Me.btnInitialize.Text = "Initialize"
    Me.btnInitialize.UseVisualStyleBackColor = True
    '
    'tbUserName
    '
    Me.tbUserName.Browse_Button = Nothing
    Me.tbUserName.BrowseButton = False
    Me.tbUserName.Cue = Nothing
    Me.tbUserName.EnableEmpty = False
    Me.tbUserName.IsOperational = False
    Me.tbUserName.Location = New System.Drawing.Point(197, 58)
    Me.tbUserName.Name = "tbUserName"
    Me.tbUserName.NumbersOnly = False
    Me.tbUserName.Size = New System.Drawing.Size(176, 20)
    Me.tbUserName.TabIndex = 1
    '
    'tbPassword
    '
    Me.tbPassword.Location = New System.Drawing.Point(197, 96)
    Me.tbPassword.Name = "tbPassword"
    Me.tbPassword.Size = New System.Drawing.Size(176, 20)
    Me.tbPassword.TabIndex = 2
    '
    'lblUserName
    '
    Me.lblUserName.AutoSize = True
    Me.lblUserName.Location = New System.Drawing.Point(67, 61)
    Me.lblUserName.Name = "lblUserName"
    Me.lblUserName.Size = New System.Drawing.Size(63, 13)
    Me.lblUserName.TabIndex = 3
    Me.lblUserName.Text = "User Name:"
    '
    'lblPassword
    '
    Me.lblPassword.AutoSize = True
    Me.lblPassword.Location = New System.Drawing.Point(67, 99)
    Me.lblPassword.Name = "lblPassword"
    Me.lblPassword.Size = New System.Drawing.Size(56, 13)
    Me.lblPassword.TabIndex = 4
    Me.lblPassword.Text = "Password:"
    '
    'SettingsPage
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.lblPassword)
    Me.Controls.Add(Me.lblUserName)
    Me.Controls.Add(Me.tbPassword)
    Me.Controls.Add(Me.tbUserName)
    Me.Controls.Add(Me.btnInitialize)
    Me.Name = "SettingsPage"
    Me.Size = New System.Drawing.Size(847, 516)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents btnInitialize As Telbebex.Controls.MIButton
  Friend WithEvents tbUserName As Telbebex.Controls.MITextBox
  Friend WithEvents tbPassword As Telbebex.Controls.MIMaskedTextBox
  Friend WithEvents lblUserName As Telbebex.Controls.MILabel
  Friend WithEvents lblPassword As Telbebex.Controls.MILabel

End Class
End Namespace
