Imports Telbebex.Resources

Namespace Operations.PriceRules
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PriceRulesAdvancedEdit
    Inherits Telbebex.Controls.MIForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            For Each ddButton As ToolStripDropDownButton In tsMain.Items
                For Each tsButton As ToolStripItem In ddButton.DropDownItems
                    RemoveHandler tsButton.Click, AddressOf DropDownButton_Click
                Next
            Next
            If components IsNot Nothing Then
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
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PriceRulesAdvancedEdit))
        Me.tbRuleScript = New Telbebex.Controls.MITextBox(Me.components)
        Me.btnSave = New Telbebex.Controls.MIButton
        Me.btnCancel = New Telbebex.Controls.MIButton
        Me.tsMain = New System.Windows.Forms.ToolStrip
        Me.cmsMain = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.lblName = New Telbebex.Controls.MILabel
        Me.tbName = New Telbebex.Controls.MITextBox(Me.components)
        Me.SuspendLayout()
        '
        'tbRuleScript
        '
        Me.tbRuleScript.Browse_Button = Nothing
        Me.tbRuleScript.BrowseButton = False
        Me.tbRuleScript.Cue = Nothing
        Me.tbRuleScript.EnableEmpty = False
        Me.tbRuleScript.IsOperational = False
        Me.tbRuleScript.Location = New System.Drawing.Point(12, 50)
        Me.tbRuleScript.Multiline = True
        Me.tbRuleScript.Name = "tbRuleScript"
        Me.tbRuleScript.NumbersOnly = False
        Me.tbRuleScript.Size = New System.Drawing.Size(457, 172)
        Me.tbRuleScript.TabIndex = 0
        '
        'btnSave
        '
        Me.btnSave.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSave.IsComboButton = False
        Me.btnSave.Location = New System.Drawing.Point(313, 231)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "NOT TRANSLATED"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(394, 231)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "NOT TRANSLATED"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'tsMain
        '
        Me.tsMain.ContextMenuStrip = Me.cmsMain
        Me.tsMain.Location = New System.Drawing.Point(0, 0)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(481, 25)
        Me.tsMain.TabIndex = 4
        Me.tsMain.Text = "NOT TRANSLATED"
        '
        'cmsMain
        '
        Me.cmsMain.Name = "cmsMain"
        Me.cmsMain.Size = New System.Drawing.Size(61, 4)
        '
        'lblName
        '
        Me.lblName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblName.Location = New System.Drawing.Point(15, 29)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(69, 16)
        Me.lblName.TabIndex = 38
        Me.lblName.Text = "NOT TRANSLATED"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbName
        '
        Me.tbName.Browse_Button = Nothing
        Me.tbName.BrowseButton = False
        Me.tbName.Cue = Nothing
        Me.tbName.EnableEmpty = False
        Me.tbName.IsOperational = False
        Me.tbName.Location = New System.Drawing.Point(90, 27)
        Me.tbName.MaxLength = 255
        Me.tbName.Name = "tbName"
        Me.tbName.NumbersOnly = False
        Me.tbName.Size = New System.Drawing.Size(379, 20)
        Me.tbName.TabIndex = 37
        '
        'PriceRulesAdvancedEdit
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(481, 264)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.tbName)
        Me.Controls.Add(Me.tsMain)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.tbRuleScript)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PriceRulesAdvancedEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NOT TRANSLATED"
        Dictionary.ApplyResources(Me)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbRuleScript As Telbebex.Controls.MITextBox
    Friend WithEvents btnSave As Telbebex.Controls.MIButton
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents cmsMain As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents lblName As Telbebex.Controls.MILabel
    Friend WithEvents tbName As Telbebex.Controls.MITextBox
End Class
End Namespace
