Imports Telbebex.Controls

Namespace Operations
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class GetTipsByOperatorForm
        Inherits Telbebex.Controls.MIForm

        ''' <summary>
        ''' Required designer variable.
        ''' </summary>
        Private components As System.ComponentModel.IContainer

        ''' <summary>
        ''' Clean up any resources being used.
        ''' </summary>
        ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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

#Region "Windows Form Designer generated code"

        ''' <summary>
        ''' Required method for Designer support - do not modify
        ''' the contents of this method with the code editor.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.cmbOperators = New MIComboBox()
            Me.lblOperator = New MILabel()
            Me.lblCaption = New MILabel()
            Me.btnGetTip = New MIButton()
            Me.SuspendLayout()
            ' 
            ' cmbOperators
            ' 
            Me.cmbOperators.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbOperators.FormattingEnabled = True
            Me.cmbOperators.Location = New System.Drawing.Point(4, 28)
            Me.cmbOperators.Name = "cmbOperators"
            Me.cmbOperators.Size = New System.Drawing.Size(268, 21)
            Me.cmbOperators.TabIndex = 0
            ' 
            ' lblOperator
            ' 
            Me.lblOperator.Location = New System.Drawing.Point(1, 9)
            Me.lblOperator.Name = "lblOperator"
            Me.lblOperator.Size = New System.Drawing.Size(100, 16)
            Me.lblOperator.TabIndex = 1
            Me.lblOperator.Text = "Потребител"
            ' 
            ' lblCaption
            ' 
            Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
            Me.lblCaption.Location = New System.Drawing.Point(1, 52)
            Me.lblCaption.Name = "lblCaption"
            Me.lblCaption.Size = New System.Drawing.Size(271, 23)
            Me.lblCaption.TabIndex = 2
            Me.lblCaption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            ' 
            ' btnGetTip
            ' 
            Me.btnGetTip.Location = New System.Drawing.Point(100, 84)
            Me.btnGetTip.Name = "btnGetTip"
            Me.btnGetTip.Size = New System.Drawing.Size(90, 23)
            Me.btnGetTip.TabIndex = 3
            Me.btnGetTip.Text = "Теглене"
            Me.btnGetTip.UseVisualStyleBackColor = True
            ' 
            ' GetTipsByOperatorForm
            ' 
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(284, 112)
            Me.Controls.Add(Me.btnGetTip)
            Me.Controls.Add(Me.lblCaption)
            Me.Controls.Add(Me.lblOperator)
            Me.Controls.Add(Me.cmbOperators)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.KeyPreview = True
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "GetTipsByOperatorForm"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Бакшиши"
            Telbebex.Resources.Dictionary.ApplyResources(Me)
            Me.ResumeLayout(False)

        End Sub 'end InitializeComponent

#End Region

        Friend WithEvents cmbOperators As MIComboBox
        Friend WithEvents lblOperator As MILabel
        Friend WithEvents lblCaption As MILabel
        Friend WithEvents btnGetTip As MIButton
    End Class 'end class GetTipsByOperatorForm
End Namespace 'end namespace
