Namespace WarehousePro
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeletePeriodForm
    Inherits Telbebex.Controls.MIForm

    'Форма преопределя dispose за да почисти списъка с компоненти.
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

    'Задължително е за Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: Следващият процедурен блок е изискван от Windows Form Designer
    'Можете да го модифицирате, като използвате Windows Form Designer.  
    'Не го модифицирайте в редактора за програмен код.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DeletePeriodForm))
        Me.tbDate = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblDate = New Telbebex.Controls.MILabel()
        Me.chbKeepPayments = New Telbebex.Controls.MICheckBox()
        Me.chbRecalculateAveragePrice = New Telbebex.Controls.MICheckBox()
        Me.btnOK = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.SuspendLayout()
        '
        'tbDate
        '
        Me.tbDate.BrowseButton = True
        Me.tbDate.Cue = Nothing
        Me.tbDate.EnableEmpty = False
        Me.tbDate.IsOperational = False
        Me.tbDate.Location = New System.Drawing.Point(109, 6)
        Me.tbDate.Name = "tbDate"
        Me.tbDate.NumbersOnly = False
        Me.tbDate.Size = New System.Drawing.Size(110, 20)
        Me.tbDate.TabIndex = 0
        '
        'lblDate
        '
        Me.lblDate.Location = New System.Drawing.Point(3, 9)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(100, 13)
        Me.lblDate.TabIndex = 1
        Me.lblDate.Text = "NOT TRANSLATED"
        '
        'chbKeepPayments
        '
        Me.chbKeepPayments.Location = New System.Drawing.Point(3, 37)
        Me.chbKeepPayments.Name = "chbKeepPayments"
        Me.chbKeepPayments.Size = New System.Drawing.Size(310, 24)
        Me.chbKeepPayments.TabIndex = 2
        Me.chbKeepPayments.Text = "NOT TRANSLATED"
        Me.chbKeepPayments.UseVisualStyleBackColor = True
        '
        'chbRecalculateAveragePrice
        '
        Me.chbRecalculateAveragePrice.Location = New System.Drawing.Point(3, 63)
        Me.chbRecalculateAveragePrice.Name = "chbRecalculateAveragePrice"
        Me.chbRecalculateAveragePrice.Size = New System.Drawing.Size(310, 24)
        Me.chbRecalculateAveragePrice.TabIndex = 3
        Me.chbRecalculateAveragePrice.Text = "NOT TRANSLATED"
        Me.chbRecalculateAveragePrice.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(79, 98)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "NOT TRANSLATED"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(160, 98)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "NOT TRANSLATED"
        '
        'DeletePeriodForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(314, 130)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chbRecalculateAveragePrice)
        Me.Controls.Add(Me.chbKeepPayments)
        Me.Controls.Add(Me.lblDate)
        Me.Controls.Add(Me.tbDate)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DeletePeriodForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NOT TRANSLATED"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbDate As Controls.MITextBox
    Friend WithEvents lblDate As Controls.MILabel
    Friend WithEvents chbKeepPayments As Controls.MICheckBox
    Friend WithEvents chbRecalculateAveragePrice As Controls.MICheckBox
    Friend WithEvents btnOK As Controls.MIButton
    Friend WithEvents btnCancel As Controls.MIButton
End Class
End Namespace
