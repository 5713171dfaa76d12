Namespace Operations
Partial Class DocumentTransformation
    Inherits Telbebex.Controls.MIForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                If Not m_Dataset Is Nothing Then
                    m_Dataset.Dispose()
                End If
                If Not viewData Is Nothing Then
                    viewData.Dispose()
                End If
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents dgView As Telbebex.Controls.MIDataGridView
    Friend WithEvents chbOrderDesc As Telbebex.Controls.MICheckBox
    Friend WithEvents cbModifySourceDoc As Telbebex.Controls.MIComboBox
    Friend WithEvents lbSearch As Telbebex.Controls.MILabel
    Friend WithEvents lbSearchText As Telbebex.Controls.MILabel
    Friend WithEvents chbFilter As Telbebex.Controls.MICheckBox
    Friend WithEvents ucDateFilter As Telbebex.Controls.MIDateFilter
    Friend WithEvents tlpBottom As Telbebex.Controls.MITableLayoutPanel
    Friend WithEvents btnOK As Telbebex.Controls.MIButton
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents cbTransformFrom As Telbebex.Controls.MIComboBox
    Friend WithEvents cbTransformTo As Telbebex.Controls.MIComboBox
    Friend WithEvents grpSortOrder As Telbebex.Controls.MIGroupBox
    Friend WithEvents rdbByDocument As Telbebex.Controls.MIRadioButton
    Friend WithEvents rdbByCompany As Telbebex.Controls.MIRadioButton
    Friend WithEvents rdbByDate As Telbebex.Controls.MIRadioButton
    Friend WithEvents rdbByOperator As Telbebex.Controls.MIRadioButton
    Friend WithEvents rdbBySum As Telbebex.Controls.MIRadioButton
    Friend WithEvents lblShortcuts As Telbebex.Controls.MILabel
    Friend WithEvents lblTrans As Telbebex.Controls.MILabel
    Friend WithEvents lblInto As Telbebex.Controls.MILabel
    Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim dataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DocumentTransformation))
        Me.cbTransformFrom = New Telbebex.Controls.MIComboBox()
        Me.cbTransformTo = New Telbebex.Controls.MIComboBox()
        Me.btnOK = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.rdbByDocument = New Telbebex.Controls.MIRadioButton()
        Me.rdbByCompany = New Telbebex.Controls.MIRadioButton()
        Me.rdbByDate = New Telbebex.Controls.MIRadioButton()
        Me.rdbByOperator = New Telbebex.Controls.MIRadioButton()
        Me.rdbBySum = New Telbebex.Controls.MIRadioButton()
        Me.grpSortOrder = New Telbebex.Controls.MIGroupBox()
        Me.lblShortcuts = New Telbebex.Controls.MILabel()
        Me.lblTrans = New Telbebex.Controls.MILabel()
        Me.lblInto = New Telbebex.Controls.MILabel()
        Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.chbFilter = New Telbebex.Controls.MICheckBox()
        Me.dgView = New Telbebex.Controls.MIDataGridView()
        Me.chbOrderDesc = New Telbebex.Controls.MICheckBox()
        Me.lbSearch = New Telbebex.Controls.MILabel()
        Me.lbSearchText = New Telbebex.Controls.MILabel()
        Me.ucDateFilter = New Telbebex.Controls.MIDateFilter()
        Me.cbModifySourceDoc = New Telbebex.Controls.MIComboBox()
        Me.tlpBottom = New Telbebex.Controls.MITableLayoutPanel()
        Me.grpSortOrder.SuspendLayout()
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbTransformFrom
        '
        Me.cbTransformFrom.BackColor = System.Drawing.SystemColors.Window
        Me.cbTransformFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTransformFrom.ItemHeight = 13
        Me.cbTransformFrom.Location = New System.Drawing.Point(120, 8)
        Me.cbTransformFrom.MaxDropDownItems = 17
        Me.cbTransformFrom.Name = "cbTransformFrom"
        Me.cbTransformFrom.Size = New System.Drawing.Size(160, 21)
        Me.cbTransformFrom.TabIndex = 0
        '
        'cbTransformTo
        '
        Me.cbTransformTo.BackColor = System.Drawing.SystemColors.Window
        Me.cbTransformTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTransformTo.ItemHeight = 13
        Me.cbTransformTo.Location = New System.Drawing.Point(326, 8)
        Me.cbTransformTo.MaxDropDownItems = 17
        Me.cbTransformTo.Name = "cbTransformTo"
        Me.cbTransformTo.Size = New System.Drawing.Size(160, 21)
        Me.cbTransformTo.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(505, 7)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(505, 36)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Отказ"
        '
        'rdbByDocument
        '
        Me.rdbByDocument.Checked = True
        Me.rdbByDocument.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByDocument.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByDocument.Location = New System.Drawing.Point(4, 16)
        Me.rdbByDocument.Name = "rdbByDocument"
        Me.rdbByDocument.Size = New System.Drawing.Size(80, 16)
        Me.rdbByDocument.TabIndex = 7
        Me.rdbByDocument.TabStop = True
        Me.rdbByDocument.Tag = "Acct"
        Me.rdbByDocument.Text = "Документ"
        '
        'rdbByCompany
        '
        Me.rdbByCompany.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByCompany.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByCompany.Location = New System.Drawing.Point(4, 33)
        Me.rdbByCompany.Name = "rdbByCompany"
        Me.rdbByCompany.Size = New System.Drawing.Size(80, 16)
        Me.rdbByCompany.TabIndex = 8
        Me.rdbByCompany.Tag = "Company"
        Me.rdbByCompany.Text = "Партньор"
        '
        'rdbByDate
        '
        Me.rdbByDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByDate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByDate.Location = New System.Drawing.Point(4, 50)
        Me.rdbByDate.Name = "rdbByDate"
        Me.rdbByDate.Size = New System.Drawing.Size(80, 16)
        Me.rdbByDate.TabIndex = 9
        Me.rdbByDate.Tag = "DocDate"
        Me.rdbByDate.Text = "Дата"
        '
        'rdbByOperator
        '
        Me.rdbByOperator.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByOperator.Location = New System.Drawing.Point(4, 67)
        Me.rdbByOperator.Name = "rdbByOperator"
        Me.rdbByOperator.Size = New System.Drawing.Size(80, 16)
        Me.rdbByOperator.TabIndex = 10
        Me.rdbByOperator.TabStop = True
        Me.rdbByOperator.Tag = "OperatorName"
        Me.rdbByOperator.Text = "Оператор"
        '
        'rdbBySum
        '
        Me.rdbBySum.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbBySum.Location = New System.Drawing.Point(4, 84)
        Me.rdbBySum.Name = "rdbBySum"
        Me.rdbBySum.Size = New System.Drawing.Size(80, 16)
        Me.rdbBySum.TabIndex = 10
        Me.rdbBySum.TabStop = True
        Me.rdbBySum.Tag = "Total"
        Me.rdbBySum.Text = "Сума"
        '
        'grpSortOrder
        '
        Me.grpSortOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSortOrder.Controls.Add(Me.rdbByDocument)
        Me.grpSortOrder.Controls.Add(Me.rdbByCompany)
        Me.grpSortOrder.Controls.Add(Me.rdbByDate)
        Me.grpSortOrder.Controls.Add(Me.rdbByOperator)
        Me.grpSortOrder.Controls.Add(Me.rdbBySum)
        Me.grpSortOrder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSortOrder.Location = New System.Drawing.Point(492, 212)
        Me.grpSortOrder.Name = "grpSortOrder"
        Me.grpSortOrder.Size = New System.Drawing.Size(88, 108)
        Me.grpSortOrder.TabIndex = 4
        Me.grpSortOrder.TabStop = False
        Me.grpSortOrder.Text = "Сортиране"
        '
        'lblShortcuts
        '
        Me.lblShortcuts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblShortcuts.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblShortcuts.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblShortcuts.Location = New System.Drawing.Point(239, 0)
        Me.lblShortcuts.Margin = New System.Windows.Forms.Padding(0)
        Me.lblShortcuts.Name = "lblShortcuts"
        Me.lblShortcuts.Size = New System.Drawing.Size(240, 21)
        Me.lblShortcuts.TabIndex = 11
        Me.lblShortcuts.Text = "ОК - Enter / Отказ - Esc"
        Me.lblShortcuts.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTrans
        '
        Me.lblTrans.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTrans.Location = New System.Drawing.Point(4, 2)
        Me.lblTrans.Name = "lblTrans"
        Me.lblTrans.Size = New System.Drawing.Size(116, 28)
        Me.lblTrans.TabIndex = 10
        Me.lblTrans.Text = "Трансформиране от:"
        Me.lblTrans.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblInto
        '
        Me.lblInto.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblInto.Location = New System.Drawing.Point(285, 9)
        Me.lblInto.Name = "lblInto"
        Me.lblInto.Size = New System.Drawing.Size(32, 16)
        Me.lblInto.TabIndex = 9
        Me.lblInto.Text = "към:"
        Me.lblInto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chbFilter
        '
        Me.chbFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbFilter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbFilter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbFilter.Location = New System.Drawing.Point(492, 357)
        Me.chbFilter.Name = "chbFilter"
        Me.chbFilter.Size = New System.Drawing.Size(80, 16)
        Me.chbFilter.TabIndex = 5
        Me.chbFilter.Text = "филтър"
        '
        'dgView
        '
        dataGridViewCellStyle7.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgView.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle7
        Me.dgView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgView.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgView.Location = New System.Drawing.Point(7, 102)
        Me.dgView.Name = "dgView"
        Me.dgView.Size = New System.Drawing.Size(479, 269)
        Me.dgView.TabIndex = 6
        Me.dgView.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.Standart
        '
        'chbOrderDesc
        '
        Me.chbOrderDesc.AutoSize = True
        Me.chbOrderDesc.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbOrderDesc.Location = New System.Drawing.Point(492, 140)
        Me.chbOrderDesc.Name = "chbOrderDesc"
        Me.chbOrderDesc.Size = New System.Drawing.Size(15, 14)
        Me.chbOrderDesc.TabIndex = 8
        Me.chbOrderDesc.UseVisualStyleBackColor = True
        Me.chbOrderDesc.Visible = False
        '
        'lbSearch
        '
        Me.lbSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbSearch.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbSearch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbSearch.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbSearch.Location = New System.Drawing.Point(492, 341)
        Me.lbSearch.Name = "lbSearch"
        Me.lbSearch.Size = New System.Drawing.Size(88, 16)
        Me.lbSearch.TabIndex = 0
        '
        'lbSearchText
        '
        Me.lbSearchText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbSearchText.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbSearchText.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbSearchText.Location = New System.Drawing.Point(492, 325)
        Me.lbSearchText.Name = "lbSearchText"
        Me.lbSearchText.Size = New System.Drawing.Size(92, 16)
        Me.lbSearchText.TabIndex = 1
        Me.lbSearchText.Text = "Бързо търсене"
        '
        'ucDateFilter
        '
        Me.ucDateFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucDateFilter.DateFrom = New Date(CType(0, Long))
        Me.ucDateFilter.DateRangeSelectedIndex = -1
        Me.ucDateFilter.DateTo = New Date(CType(0, Long))
        Me.ucDateFilter.Location = New System.Drawing.Point(7, 29)
        Me.ucDateFilter.Name = "ucDateFilter"
        Me.ucDateFilter.Size = New System.Drawing.Size(479, 65)
        Me.ucDateFilter.TabIndex = 12
        '
        'cbModifySourceDoc
        '
        Me.cbModifySourceDoc.BackColor = System.Drawing.SystemColors.Window
        Me.cbModifySourceDoc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbModifySourceDoc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbModifySourceDoc.ItemHeight = 13
        Me.cbModifySourceDoc.Location = New System.Drawing.Point(0, 0)
        Me.cbModifySourceDoc.Margin = New System.Windows.Forms.Padding(0)
        Me.cbModifySourceDoc.MaxDropDownItems = 17
        Me.cbModifySourceDoc.Name = "cbModifySourceDoc"
        Me.cbModifySourceDoc.Size = New System.Drawing.Size(239, 21)
        Me.cbModifySourceDoc.TabIndex = 7
        '
        'tlpBottom
        '
        Me.tlpBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpBottom.BackColor = System.Drawing.SystemColors.Control
        Me.tlpBottom.ColumnCount = 2
        Me.tlpBottom.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpBottom.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpBottom.Controls.Add(Me.lblShortcuts, 1, 0)
        Me.tlpBottom.Controls.Add(Me.cbModifySourceDoc, 0, 0)
        Me.tlpBottom.Location = New System.Drawing.Point(7, 378)
        Me.tlpBottom.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpBottom.Name = "tlpBottom"
        Me.tlpBottom.RowCount = 1
        Me.tlpBottom.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpBottom.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpBottom.Size = New System.Drawing.Size(479, 21)
        Me.tlpBottom.TabIndex = 13
        '
        'DocumentTransformation
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(592, 406)
        Me.Controls.Add(Me.tlpBottom)
        Me.Controls.Add(Me.ucDateFilter)
        Me.Controls.Add(Me.lbSearch)
        Me.Controls.Add(Me.lbSearchText)
        Me.Controls.Add(Me.chbFilter)
        Me.Controls.Add(Me.chbOrderDesc)
        Me.Controls.Add(Me.dgView)
        Me.Controls.Add(Me.lblInto)
        Me.Controls.Add(Me.lblTrans)
        Me.Controls.Add(Me.grpSortOrder)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.cbTransformTo)
        Me.Controls.Add(Me.cbTransformFrom)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.BG
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 420)
        Me.Name = "DocumentTransformation"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Трансформация на документи"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.grpSortOrder.ResumeLayout(False)
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpBottom.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

End Sub
End Class
End Namespace
