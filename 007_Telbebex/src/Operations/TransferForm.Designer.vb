Namespace Operations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TransferForm
    Inherits OperationsForm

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
        Me.lblObjectFrom = New Telbebex.Controls.MILabel()
        Me.lblObjectTo = New Telbebex.Controls.MILabel()
        Me.tbObjectFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbObjectTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.SuspendLayout()
        '
        'tbPartner
        '
        Me.tbPartner.Size = New System.Drawing.Size(204, 20)
        '
        'tbObject
        '
        Me.tbObject.Size = New System.Drawing.Size(204, 20)
        '
        'lblObjectFrom
        '
        Me.lblObjectFrom.Location = New System.Drawing.Point(0, 4)
        Me.lblObjectFrom.Name = "lblObjectFrom"
        Me.lblObjectFrom.Size = New System.Drawing.Size(100, 23)
        Me.lblObjectFrom.TabIndex = 10
        Me.lblObjectFrom.Text = "От обект"
        '
        'lblObjectTo
        '
        Me.lblObjectTo.Location = New System.Drawing.Point(0, 27)
        Me.lblObjectTo.Name = "lblObjectTo"
        Me.lblObjectTo.Size = New System.Drawing.Size(100, 23)
        Me.lblObjectTo.TabIndex = 9
        Me.lblObjectTo.Text = "Към обект"
        '
        'tbObjectFrom
        '
        Me.tbObjectFrom.BrowseButton = True
        Me.tbObjectFrom.EnableEmpty = False
        Me.tbObjectFrom.IsOperational = False
        Me.tbObjectFrom.Location = New System.Drawing.Point(0, 0)
        Me.tbObjectFrom.Name = "tbObjectFrom"
        Me.tbObjectFrom.NumbersOnly = False
        Me.tbObjectFrom.Size = New System.Drawing.Size(190, 20)
        Me.tbObjectFrom.TabIndex = 0
        '
        'tbObjectTo
        '
        Me.tbObjectTo.BrowseButton = True
        Me.tbObjectTo.EnableEmpty = False
        Me.tbObjectTo.IsOperational = False
        Me.tbObjectTo.Location = New System.Drawing.Point(0, 0)
        Me.tbObjectTo.Name = "tbObjectTo"
        Me.tbObjectTo.NumbersOnly = False
        Me.tbObjectTo.Size = New System.Drawing.Size(190, 20)
        Me.tbObjectTo.TabIndex = 1
        '
        'TransferForm
        '
        Me.pnlLabels.Controls.Add(Me.lblObjectTo)
        Me.pnlLabels.Controls.Add(Me.lblObjectFrom)
        Me.pnlLabels.Controls.SetChildIndex(Me.lblObjectTo, 0)
        Me.pnlLabels.Controls.SetChildIndex(Me.lblObjectFrom, 0)
        Me.pnlTextboxes.Controls.Add(Me.tbObjectTo)
        Me.pnlTextboxes.Controls.Add(Me.tbObjectFrom)
        Me.pnlTextboxes.Controls.SetChildIndex(Me.tbObjectTo, 0)
        Me.pnlTextboxes.Controls.SetChildIndex(Me.tbObjectFrom, 0)
        Me.Name = "TransferForm"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblObjectFrom As Telbebex.Controls.MILabel
    Friend WithEvents lblObjectTo As Telbebex.Controls.MILabel
    Friend WithEvents tbObjectFrom As Telbebex.Controls.MITextBox
    Friend WithEvents tbObjectTo As Telbebex.Controls.MITextBox
End Class
End Namespace
