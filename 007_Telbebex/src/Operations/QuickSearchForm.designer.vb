Namespace Operations
Partial Class QuickSearchForm
    Inherits Telbebex.Controls.MIForm

    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents btnEdit As Telbebex.Controls.MIButton
    Friend WithEvents cmbOperType As Telbebex.Controls.MIComboBox
    Private components As System.ComponentModel.IContainer
    Friend WithEvents tbNumber As Telbebex.Controls.MITextBox
    Friend WithEvents lblDocNumber As Telbebex.Controls.MILabel
    Friend WithEvents btnTransform As Telbebex.Controls.MIButton
    Friend WithEvents btnPrint As Telbebex.Controls.MIButton
    Friend WithEvents lblSelectedOper As Telbebex.Controls.MILabel
    Friend WithEvents lblDate As Telbebex.Controls.MILabel
    Friend WithEvents lblSum As Telbebex.Controls.MILabel
    Friend WithEvents lblOperationType As Telbebex.Controls.MILabel

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(QuickSearchForm))
        Me.lblOperationType = New Telbebex.Controls.MILabel()
        Me.lblDocNumber = New Telbebex.Controls.MILabel()
        Me.tbNumber = New Telbebex.Controls.MITextBox(Me.components)
        Me.cmbOperType = New Telbebex.Controls.MIComboBox()
        Me.btnEdit = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.btnTransform = New Telbebex.Controls.MIButton()
        Me.btnPrint = New Telbebex.Controls.MIButton()
        Me.lblSelectedOper = New Telbebex.Controls.MILabel()
        Me.lblDate = New Telbebex.Controls.MILabel()
        Me.lblSum = New Telbebex.Controls.MILabel()
        Me.SuspendLayout()
        '
        'lblOperationType
        '
        Me.lblOperationType.Location = New System.Drawing.Point(9, 1)
        Me.lblOperationType.Name = "lblOperationType"
        Me.lblOperationType.Size = New System.Drawing.Size(247, 28)
        Me.lblOperationType.TabIndex = 0
        Me.lblOperationType.Text = "NOT TRANSLATED"
        Me.lblOperationType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDocNumber
        '
        Me.lblDocNumber.Location = New System.Drawing.Point(9, 44)
        Me.lblDocNumber.Name = "lblDocNumber"
        Me.lblDocNumber.Size = New System.Drawing.Size(247, 28)
        Me.lblDocNumber.TabIndex = 2
        Me.lblDocNumber.Text = "NOT TRANSLATED"
        Me.lblDocNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbNumber
        '
        Me.tbNumber.Browse_Button = Nothing
        Me.tbNumber.BrowseButton = False
        Me.tbNumber.Cue = Nothing
        Me.tbNumber.EnableEmpty = False
        Me.tbNumber.IsOperational = False
        Me.tbNumber.Location = New System.Drawing.Point(12, 70)
        Me.tbNumber.Name = "tbNumber"
        Me.tbNumber.NumbersOnly = False
        Me.tbNumber.Size = New System.Drawing.Size(244, 20)
        Me.tbNumber.TabIndex = 3
        '
        'cmbOperType
        '
        Me.cmbOperType.BackColor = System.Drawing.SystemColors.Window
        Me.cmbOperType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOperType.DropDownWidth = 160
        Me.cmbOperType.ItemHeight = 13
        Me.cmbOperType.Location = New System.Drawing.Point(12, 27)
        Me.cmbOperType.MaxDropDownItems = 17
        Me.cmbOperType.Name = "cmbOperType"
        Me.cmbOperType.Size = New System.Drawing.Size(244, 21)
        Me.cmbOperType.TabIndex = 0
        '
        'btnEdit
        '
        Me.btnEdit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnEdit.IsComboButton = False
        Me.btnEdit.Location = New System.Drawing.Point(262, 4)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(110, 38)
        Me.btnEdit.TabIndex = 6
        Me.btnEdit.Text = "NOT TRANSLATED"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(262, 124)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(110, 38)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "NOT TRANSLATED"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnTransform
        '
        Me.btnTransform.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnTransform.IsComboButton = False
        Me.btnTransform.Location = New System.Drawing.Point(262, 84)
        Me.btnTransform.Name = "btnTransform"
        Me.btnTransform.Size = New System.Drawing.Size(110, 38)
        Me.btnTransform.TabIndex = 8
        Me.btnTransform.Text = "NOT TRANSLATED"
        Me.btnTransform.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPrint.IsComboButton = False
        Me.btnPrint.Location = New System.Drawing.Point(262, 44)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(110, 38)
        Me.btnPrint.TabIndex = 9
        Me.btnPrint.Text = "NOT TRANSLATED"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'lblSelectedOper
        '
        Me.lblSelectedOper.Location = New System.Drawing.Point(12, 95)
        Me.lblSelectedOper.Name = "lblSelectedOper"
        Me.lblSelectedOper.Size = New System.Drawing.Size(244, 28)
        Me.lblSelectedOper.TabIndex = 10
        Me.lblSelectedOper.Text = "NOT TRANSLATED"
        Me.lblSelectedOper.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDate
        '
        Me.lblDate.Location = New System.Drawing.Point(12, 116)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(237, 28)
        Me.lblDate.TabIndex = 11
        Me.lblDate.Text = "NOT TRANSLATED"
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSum
        '
        Me.lblSum.Location = New System.Drawing.Point(12, 138)
        Me.lblSum.Name = "lblSum"
        Me.lblSum.Size = New System.Drawing.Size(244, 28)
        Me.lblSum.TabIndex = 13
        Me.lblSum.Text = "NOT TRANSLATED"
        Me.lblSum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'QuickSearchForm
        '
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(381, 166)
        Me.Controls.Add(Me.lblSum)
        Me.Controls.Add(Me.lblDate)
        Me.Controls.Add(Me.lblSelectedOper)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnTransform)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.cmbOperType)
        Me.Controls.Add(Me.tbNumber)
        Me.Controls.Add(Me.lblDocNumber)
        Me.Controls.Add(Me.lblOperationType)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "QuickSearch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NOT TRANSLATED"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' Clean resources.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)

    End Sub
End Class
End Namespace
