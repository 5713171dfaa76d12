Namespace Operations
Partial Class QuickTransformationForm
    Inherits Telbebex.Controls.MIForm

    Friend WithEvents btnCancel As Controls.MIButton
    Friend WithEvents btnOK As Controls.MIButton
    Friend WithEvents cmbTransformTo As Controls.MIComboBox
    Friend WithEvents cmbTransformFrom As Controls.MIComboBox
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tbNumber As Controls.MITextBox
    Friend WithEvents lblNumberDocument As Controls.MILabel
    Friend WithEvents lblTransformationTo As Controls.MILabel
    Friend WithEvents lblTrans As Controls.MILabel

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(QuickTransformationForm))
        Me.lblTrans = New Telbebex.Controls.MILabel
        Me.lblTransformationTo = New Telbebex.Controls.MILabel
        Me.lblNumberDocument = New Telbebex.Controls.MILabel
        Me.tbNumber = New Controls.MITextBox(Me.components)
        Me.cmbTransformFrom = New Telbebex.Controls.MIComboBox
        Me.cmbTransformTo = New Telbebex.Controls.MIComboBox
        Me.btnOK = New Telbebex.Controls.MIButton
        Me.btnCancel = New Telbebex.Controls.MIButton
        Me.SuspendLayout()
        '
        'lblTrans
        '
        Me.lblTrans.Location = New System.Drawing.Point(1, 3)
        Me.lblTrans.Name = "lblTrans"
        Me.lblTrans.Size = New System.Drawing.Size(116, 28)
        Me.lblTrans.TabIndex = 0
        Me.lblTrans.Text = "Трансформиране от:"
        Me.lblTrans.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTransformationTo
        '
        Me.lblTransformationTo.Location = New System.Drawing.Point(7, 36)
        Me.lblTransformationTo.Name = "lblTransformationTo"
        Me.lblTransformationTo.Size = New System.Drawing.Size(110, 21)
        Me.lblTransformationTo.TabIndex = 1
        Me.lblTransformationTo.Text = "към:"
        Me.lblTransformationTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblNumberDocument
        '
        Me.lblNumberDocument.Location = New System.Drawing.Point(1, 61)
        Me.lblNumberDocument.Name = "lblNumberDocument"
        Me.lblNumberDocument.Size = New System.Drawing.Size(116, 28)
        Me.lblNumberDocument.TabIndex = 2
        Me.lblNumberDocument.Text = "Номер:"
        Me.lblNumberDocument.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbNumber
        '
        Me.tbNumber.BrowseButton = False
        Me.tbNumber.EnableEmpty = False
        Me.tbNumber.IsOperational = False
        Me.tbNumber.Location = New System.Drawing.Point(120, 66)
        Me.tbNumber.Name = "tbNumber"
        Me.tbNumber.NumbersOnly = False
        Me.tbNumber.Size = New System.Drawing.Size(124, 20)
        Me.tbNumber.TabIndex = 3
        '
        'cmbTransformFrom
        '
        Me.cmbTransformFrom.BackColor = System.Drawing.SystemColors.Window
        Me.cmbTransformFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTransformFrom.DropDownWidth = 160
        Me.cmbTransformFrom.ItemHeight = 13
        Me.cmbTransformFrom.Location = New System.Drawing.Point(120, 8)
        Me.cmbTransformFrom.MaxDropDownItems = 17
        Me.cmbTransformFrom.Name = "cmbTransformFrom"
        Me.cmbTransformFrom.Size = New System.Drawing.Size(247, 21)
        Me.cmbTransformFrom.TabIndex = 0
        '
        'cmbTransformTo
        '
        Me.cmbTransformTo.BackColor = System.Drawing.SystemColors.Window
        Me.cmbTransformTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTransformTo.DropDownWidth = 160
        Me.cmbTransformTo.ItemHeight = 13
        Me.cmbTransformTo.Location = New System.Drawing.Point(120, 37)
        Me.cmbTransformTo.MaxDropDownItems = 17
        Me.cmbTransformTo.Name = "cmbTransformTo"
        Me.cmbTransformTo.Size = New System.Drawing.Size(247, 21)
        Me.cmbTransformTo.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(118, 92)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(74, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "ОК"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(200, 92)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Отказ"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'QuickTransformation
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(374, 123)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cmbTransformTo)
        Me.Controls.Add(Me.cmbTransformFrom)
        Me.Controls.Add(Me.tbNumber)
        Me.Controls.Add(Me.lblNumberDocument)
        Me.Controls.Add(Me.lblTransformationTo)
        Me.Controls.Add(Me.lblTrans)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.English
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "QuickTransformation"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Бърза трансформация на документи"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
