Namespace Operations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MixedPaymentForm
    Inherits Telbebex.Controls.MIForm

    'Forms overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (Me.bindingSource Is Nothing) Then
                    Me.bindingSource.Dispose()
                End If
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
                If Me.tablePayments IsNot Nothing Then
                    RemoveHandler Me.tablePayments.RowChanged, AddressOf OnPaymentsTableRowChanged
                End If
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgView = New Telbebex.Controls.MIDataGridViewOperations()
        Me.lblSum = New Telbebex.Controls.MILabel()
        Me.lblPayment = New Telbebex.Controls.MILabel()
        Me.lblRemaining = New Telbebex.Controls.MILabel()
        Me.lblTotalAmount = New Telbebex.Controls.MILabel()
        Me.lblTotalPaid = New Telbebex.Controls.MILabel()
        Me.lblRemainingAmount = New Telbebex.Controls.MILabel()
        Me.btnOK = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.chbPrintReceipt = New Telbebex.Controls.MICheckBox()
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgView
        '
        Me.dgView.AllowNewRow = True
        Me.dgView.AllowUserToAddRows = False
        Me.dgView.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgView.BackgroundImageOpacity = 0!
        Me.dgView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgView.EnableHeadersVisualStyles = False
        Me.dgView.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgView.HeaderContextMenu = Nothing
        Me.dgView.IsBackgroundImage = True
        Me.dgView.Location = New System.Drawing.Point(0, 0)
        Me.dgView.Name = "dgView"
        Me.dgView.RowHeadersWidth = 21
        Me.dgView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgView.RowTemplate.Height = 18
        Me.dgView.Size = New System.Drawing.Size(334, 150)
        Me.dgView.TabIndex = 0
        '
        'lblSum
        '
        Me.lblSum.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSum.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblSum.Location = New System.Drawing.Point(0, 150)
        Me.lblSum.Name = "lblSum"
        Me.lblSum.Size = New System.Drawing.Size(119, 32)
        Me.lblSum.TabIndex = 1
        Me.lblSum.Text = "Сума"
        '
        'lblPayment
        '
        Me.lblPayment.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblPayment.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblPayment.Location = New System.Drawing.Point(0, 182)
        Me.lblPayment.Name = "lblPayment"
        Me.lblPayment.Size = New System.Drawing.Size(140, 32)
        Me.lblPayment.TabIndex = 2
        Me.lblPayment.Text = "Плащане"
        '
        'lblRemaining
        '
        Me.lblRemaining.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblRemaining.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblRemaining.Location = New System.Drawing.Point(0, 214)
        Me.lblRemaining.Name = "lblRemaining"
        Me.lblRemaining.Size = New System.Drawing.Size(140, 32)
        Me.lblRemaining.TabIndex = 3
        Me.lblRemaining.Text = "Остатък"
        '
        'lblTotalAmount
        '
        Me.lblTotalAmount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotalAmount.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblTotalAmount.Location = New System.Drawing.Point(215, 153)
        Me.lblTotalAmount.Margin = New System.Windows.Forms.Padding(12, 0, 12, 0)
        Me.lblTotalAmount.Name = "lblTotalAmount"
        Me.lblTotalAmount.Size = New System.Drawing.Size(119, 32)
        Me.lblTotalAmount.TabIndex = 4
        Me.lblTotalAmount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTotalPaid
        '
        Me.lblTotalPaid.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotalPaid.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblTotalPaid.Location = New System.Drawing.Point(215, 185)
        Me.lblTotalPaid.Margin = New System.Windows.Forms.Padding(12, 0, 12, 0)
        Me.lblTotalPaid.Name = "lblTotalPaid"
        Me.lblTotalPaid.Size = New System.Drawing.Size(119, 32)
        Me.lblTotalPaid.TabIndex = 5
        Me.lblTotalPaid.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblRemainingAmount
        '
        Me.lblRemainingAmount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRemainingAmount.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblRemainingAmount.Location = New System.Drawing.Point(215, 214)
        Me.lblRemainingAmount.Margin = New System.Windows.Forms.Padding(12, 0, 12, 0)
        Me.lblRemainingAmount.Name = "lblRemainingAmount"
        Me.lblRemainingAmount.Size = New System.Drawing.Size(119, 32)
        Me.lblRemainingAmount.TabIndex = 6
        Me.lblRemainingAmount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(89, 278)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "ОК"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(170, 278)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Отказ"
        '
        'chbPrintReceipt
        '
        Me.chbPrintReceipt.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.chbPrintReceipt.Location = New System.Drawing.Point(97, 254)
        Me.chbPrintReceipt.Name = "chbPrintReceipt"
        Me.chbPrintReceipt.Size = New System.Drawing.Size(227, 17)
        Me.chbPrintReceipt.TabIndex = 5
        Me.chbPrintReceipt.Text = "Касова бележка"
        '
        'MixedPaymentForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(334, 304)
        Me.Controls.Add(Me.lblRemainingAmount)
        Me.Controls.Add(Me.lblTotalPaid)
        Me.Controls.Add(Me.lblTotalAmount)
        Me.Controls.Add(Me.lblRemaining)
        Me.Controls.Add(Me.lblPayment)
        Me.Controls.Add(Me.lblSum)
        Me.Controls.Add(Me.dgView)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.chbPrintReceipt)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MixedPaymentForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Комбинирано плащане"
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgView As Telbebex.Controls.MIDataGridViewOperations
    Friend WithEvents lblSum As Telbebex.Controls.MILabel
    Friend WithEvents lblPayment As Telbebex.Controls.MILabel
    Friend WithEvents lblRemaining As Telbebex.Controls.MILabel
    Friend WithEvents lblTotalAmount As Telbebex.Controls.MILabel
    Friend WithEvents lblTotalPaid As Telbebex.Controls.MILabel
    Friend WithEvents lblRemainingAmount As Telbebex.Controls.MILabel
    Friend WithEvents btnOK As Telbebex.Controls.MIButton
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents chbPrintReceipt As Telbebex.Controls.MICheckBox
End Class
End Namespace
