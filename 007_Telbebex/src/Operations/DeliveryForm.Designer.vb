Namespace Operations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeliveryForm
    Inherits OperationsForm

    'Формата подменя Dispose, за да почисти списъка с компоненти.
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
    Friend WithEvents mnuUpdateSalePrices As Telbebex.Controls.MIMenuItem
    Friend WithEvents mnuInboundControl As Telbebex.Controls.MIMenuItem

    'Изисква се от Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: Процедурата следва да се променя ако се използва Windows Form Designer.  
    'Не я променяйте ако може да използвате кодовия редактор.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mnuUpdateSalePrices = New Telbebex.Controls.MIMenuItem()
        Me.mnuInboundControl = New Telbebex.Controls.MIMenuItem()
        Me.SuspendLayout()
        '
        'mnuOptionsContext
        '
        If m_operation.Config.Country = Telbebex.Common.CommonModule.TCountry.Macedonia Then
            Me.mnuOptionsContext.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuUpdateSalePrices, Me.mnuInboundControl})
        Else
            Me.mnuOptionsContext.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuUpdateSalePrices})
        End If
        '
        'mnuUpdateSalePrices
        '
        Me.mnuUpdateSalePrices.Checked = True
        Me.mnuUpdateSalePrices.Name = "mnuUpdateSalePrices"
        Me.mnuUpdateSalePrices.Text = "Смяна на продажната цена"
        '
        'mnuInboundControl
        '
        Me.mnuInboundControl.Checked = False
        Me.mnuInboundControl.MenuIcon = Nothing
        Me.mnuInboundControl.Name = "mnuInboundControl"
        Me.mnuInboundControl.OwnerDraw = True
        Me.mnuInboundControl.Text = "Входящ контрол"
        '
        'mnuOperInvoicePublish
        '
        Me.mnuOperInvoicePublish.Enabled = Not Me.mnuInboundControl.Checked
        '
        'mnuOperInvoicePublish
        '
        Me.mnuOperInvoicePublish.Checked = False
        '
        'DeliveryForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Default
        Me.Name = "DeliveryForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
