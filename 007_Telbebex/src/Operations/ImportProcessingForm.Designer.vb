Namespace Operations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportProcessingForm
    Inherits Telbebex.Operations.ReceiveDebitCreditNotesForm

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
        Me.lblCalculationByQtty = New Telbebex.Controls.MILabel
        Me.lblCalculationByAmount = New Telbebex.Controls.MILabel
        Me.tbCalculationByQtty = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbCalculationByAmount = New Telbebex.Controls.MITextBox(Me.components)
        Me.SuspendLayout()
        '
        'lblPartner
        '
        Me.lblPartner.Size = New System.Drawing.Size(105, 13)
        Me.lblPartner.Text = "NOT TRANSLATED"
        '
        'lblCalculationByQtty
        '
        Me.lblCalculationByQtty.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCalculationByQtty.Location = New System.Drawing.Point(12, 126)
        Me.lblCalculationByQtty.Name = "lblCalculationByQtty"
        Me.lblCalculationByQtty.Size = New System.Drawing.Size(778, 24)
        Me.lblCalculationByQtty.TabIndex = 25
        Me.lblCalculationByQtty.Text = "NOT TRANSLATED"
        Me.lblCalculationByQtty.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCalculationByAmount
        '
        Me.lblCalculationByAmount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCalculationByAmount.Location = New System.Drawing.Point(12, 150)
        Me.lblCalculationByAmount.Name = "lblCalculationByAmount"
        Me.lblCalculationByAmount.Size = New System.Drawing.Size(778, 24)
        Me.lblCalculationByAmount.TabIndex = 26
        Me.lblCalculationByAmount.Text = "NOT TRANSLATED"
        Me.lblCalculationByAmount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbCalculationByQtty
        '
        Me.tbCalculationByQtty.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbCalculationByQtty.Browse_Button = Nothing
        Me.tbCalculationByQtty.BrowseButton = False
        Me.tbCalculationByQtty.Cue = Nothing
        Me.tbCalculationByQtty.EnableEmpty = False
        Me.tbCalculationByQtty.IsOperational = False
        Me.tbCalculationByQtty.Location = New System.Drawing.Point(796, 130)
        Me.tbCalculationByQtty.Name = "tbCalculationByQtty"
        Me.tbCalculationByQtty.NumbersOnly = True
        Me.tbCalculationByQtty.Size = New System.Drawing.Size(80, 20)
        Me.tbCalculationByQtty.TabIndex = 3
        Me.tbCalculationByQtty.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbCalculationByAmount
        '
        Me.tbCalculationByAmount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbCalculationByAmount.Browse_Button = Nothing
        Me.tbCalculationByAmount.BrowseButton = False
        Me.tbCalculationByAmount.Cue = Nothing
        Me.tbCalculationByAmount.EnableEmpty = False
        Me.tbCalculationByAmount.IsOperational = False
        Me.tbCalculationByAmount.Location = New System.Drawing.Point(796, 154)
        Me.tbCalculationByAmount.Name = "tbCalculationByAmount"
        Me.tbCalculationByAmount.NumbersOnly = True
        Me.tbCalculationByAmount.Size = New System.Drawing.Size(80, 20)
        Me.tbCalculationByAmount.TabIndex = 4
        Me.tbCalculationByAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImportProcessingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(888, 554)
        Me.Controls.Add(Me.tbCalculationByAmount)
        Me.Controls.Add(Me.tbCalculationByQtty)
        Me.Controls.Add(Me.lblCalculationByAmount)
        Me.Controls.Add(Me.lblCalculationByQtty)
        Me.Name = "ImportProcessingForm"
        Me.Text = "NOT TRANSLATED"
        Me.Controls.SetChildIndex(Me.lblCalculationByQtty, 0)
        Me.Controls.SetChildIndex(Me.lblCalculationByAmount, 0)
        Me.Controls.SetChildIndex(Me.tbCalculationByQtty, 0)
        Me.Controls.SetChildIndex(Me.tbCalculationByAmount, 0)
        Resources.Dictionary.ApplyResources(Me)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCalculationByQtty As Telbebex.Controls.MILabel
    Friend WithEvents lblCalculationByAmount As Telbebex.Controls.MILabel
    Friend WithEvents tbCalculationByQtty As Telbebex.Controls.MITextBox
    Friend WithEvents tbCalculationByAmount As Telbebex.Controls.MITextBox
End Class
End Namespace
