Namespace Operations
Partial Class PaymentsListForm
    Inherits Telbebex.Controls.MIForm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnOK As Telbebex.Controls.MIButton
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents lblPartner As Telbebex.Controls.MILabel
    Friend WithEvents lblOperation As Telbebex.Controls.MILabel
    Friend WithEvents chbPrintDocument As Telbebex.Controls.MICheckBox
    Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents tbPayDate As Telbebex.Controls.MITextBox
    Friend WithEvents lblPayDate As Telbebex.Controls.MILabel
    Friend WithEvents dgPayments As Telbebex.Controls.MIDataGridViewOperations
    Friend WithEvents lblRemaining As Telbebex.Controls.MILabel
    Friend WithEvents lblDays As Telbebex.Controls.MILabel
    Friend WithEvents tbDays As Telbebex.Controls.MITextBox
    'Windows Form Designer required
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblPartner = New Telbebex.Controls.MILabel()
        Me.lblOperation = New Telbebex.Controls.MILabel()
        Me.chbPrintDocument = New Telbebex.Controls.MICheckBox()
        Me.btnOK = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.tbDays = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbPayDate = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblPayDate = New Telbebex.Controls.MILabel()
        Me.dgPayments = New Telbebex.Controls.MIDataGridViewOperations()
        Me.lblRemaining = New Telbebex.Controls.MILabel()
        Me.lblDays = New Telbebex.Controls.MILabel()
        CType(Me.dgPayments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblPartner
        '
        Me.lblPartner.AutoSize = True
        Me.lblPartner.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold)
        Me.lblPartner.ForeColor = System.Drawing.Color.Navy
        Me.lblPartner.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPartner.Location = New System.Drawing.Point(135, 12)
        Me.lblPartner.Name = "lblPartner"
        Me.lblPartner.Size = New System.Drawing.Size(106, 24)
        Me.lblPartner.TabIndex = 0
        Me.lblPartner.Text = "Партньор"
        '
        'lblOperation
        '
        Me.lblOperation.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblOperation.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOperation.Location = New System.Drawing.Point(12, 36)
        Me.lblOperation.Name = "lblOperation"
        Me.lblOperation.Size = New System.Drawing.Size(363, 49)
        Me.lblOperation.TabIndex = 4
        Me.lblOperation.Text = "Операция"
        Me.lblOperation.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chbPrintDocument
        '
        Me.chbPrintDocument.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chbPrintDocument.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbPrintDocument.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbPrintDocument.Location = New System.Drawing.Point(106, 278)
        Me.chbPrintDocument.Name = "chbPrintDocument"
        Me.chbPrintDocument.Size = New System.Drawing.Size(243, 18)
        Me.chbPrintDocument.TabIndex = 3
        Me.chbPrintDocument.Text = "Печат на документ за плащане"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(120, 300)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(198, 300)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Отказ"
        '
        'tbDays
        '
        Me.tbDays.Browse_Button = Nothing
        Me.tbDays.BrowseButton = False
        Me.tbDays.Cue = Nothing
        Me.tbDays.EnableEmpty = False
        Me.tbDays.IsOperational = False
        Me.tbDays.Location = New System.Drawing.Point(110, 112)
        Me.tbDays.MaxLength = 4
        Me.tbDays.Name = "tbDays"
        Me.tbDays.NumbersOnly = True
        Me.tbDays.Size = New System.Drawing.Size(112, 20)
        Me.tbDays.TabIndex = 1
        Me.tbDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbPayDate
        '
        Me.tbPayDate.BrowseButton = True
        Me.tbPayDate.Cue = Nothing
        Me.tbPayDate.EnableEmpty = False
        Me.tbPayDate.IsOperational = False
        Me.tbPayDate.Location = New System.Drawing.Point(110, 88)
        Me.tbPayDate.Name = "tbPayDate"
        Me.tbPayDate.NumbersOnly = False
        Me.tbPayDate.Size = New System.Drawing.Size(112, 20)
        Me.tbPayDate.TabIndex = 0
        Me.tbPayDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblPayDate
        '
        Me.lblPayDate.Location = New System.Drawing.Point(3, 91)
        Me.lblPayDate.Name = "lblPayDate"
        Me.lblPayDate.Size = New System.Drawing.Size(100, 17)
        Me.lblPayDate.TabIndex = 87
        Me.lblPayDate.Text = "Дата на падеж"
        '
        'dgPayments
        '
        Me.dgPayments.AllowNewRow = True
        Me.dgPayments.AllowUserToAddRows = False
        Me.dgPayments.AllowUserToDeleteRows = False
        Me.dgPayments.AllowUserToResizeColumns = False
        Me.dgPayments.AllowUserToResizeRows = False
        Me.dgPayments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgPayments.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgPayments.BackgroundImageOpacity = 0.0!
        Me.dgPayments.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgPayments.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgPayments.EnableHeadersVisualStyles = False
        Me.dgPayments.HeaderContextMenu = Nothing
        Me.dgPayments.IsBackgroundImage = True
        Me.dgPayments.Location = New System.Drawing.Point(6, 138)
        Me.dgPayments.Name = "dgPayments"
        Me.dgPayments.RowHeadersWidth = 21
        Me.dgPayments.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgPayments.RowTemplate.Height = 18
        Me.dgPayments.Size = New System.Drawing.Size(374, 133)
        Me.dgPayments.TabIndex = 2
        '
        'lblRemaining
        '
        Me.lblRemaining.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblRemaining.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRemaining.Location = New System.Drawing.Point(228, 86)
        Me.lblRemaining.Name = "lblRemaining"
        Me.lblRemaining.Size = New System.Drawing.Size(152, 22)
        Me.lblRemaining.TabIndex = 90
        Me.lblRemaining.Text = "Остатък"
        Me.lblRemaining.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDays
        '
        Me.lblDays.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDays.Location = New System.Drawing.Point(3, 110)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.Size = New System.Drawing.Size(106, 26)
        Me.lblDays.TabIndex = 92
        Me.lblDays.Text = "Дни до падежа"
        '
        'PaymentsListForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(387, 333)
        Me.Controls.Add(Me.lblDays)
        Me.Controls.Add(Me.tbDays)
        Me.Controls.Add(Me.lblRemaining)
        Me.Controls.Add(Me.dgPayments)
        Me.Controls.Add(Me.lblPayDate)
        Me.Controls.Add(Me.tbPayDate)
        Me.Controls.Add(Me.lblOperation)
        Me.Controls.Add(Me.lblPartner)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chbPrintDocument)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PaymentsListForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Разплащане"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        CType(Me.dgPayments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
