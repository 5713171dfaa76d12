Namespace Operations
Partial Class DocumentsManagerForm
    Inherits Controls.MIForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DocumentsManagerForm))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.filterPanel = New Telbebex.Controls.MIPanel
        Me.btnFilterClear = New Telbebex.Controls.MIButton
        Me.dateFilter = New Telbebex.Controls.MIDateFilter
        Me.btnFilterOk = New Telbebex.Controls.MIButton
        Me.MiLabel12 = New Telbebex.Controls.MILabel
        Me.tbQuantityTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbQuantityFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblAmountFilter = New Telbebex.Controls.MILabel
        Me.MiLabel10 = New Telbebex.Controls.MILabel
        Me.tbAmountTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbAmountFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblQuantityFilter = New Telbebex.Controls.MILabel
        Me.tbUser = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblUserFilter = New Telbebex.Controls.MILabel
        Me.tbObject = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblObjectFilter = New Telbebex.Controls.MILabel
        Me.tbPartner = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblPartnerFilter = New Telbebex.Controls.MILabel
        Me.tbItem = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblGoodsFilter = New Telbebex.Controls.MILabel
        Me.MiLabel3 = New Telbebex.Controls.MILabel
        Me.tbDocNumberTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbDocNumberFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblDocNumFilter = New Telbebex.Controls.MILabel
        Me.cmbOperType = New Telbebex.Controls.MIComboBox
        Me.lblOperTypeFilter = New Telbebex.Controls.MILabel
        Me.MiSplitContainer1 = New Telbebex.Controls.MISplitContainer
        Me.dgvOperations = New Telbebex.Controls.MIDataGridView
        Me.dgvItems = New Telbebex.Controls.MIDataGridView
        Me.flpButtons = New Telbebex.Controls.MIFlowLayoutPanel
        Me.btnTransform = New Telbebex.Controls.MIButton
        Me.btnInvoice = New Telbebex.Controls.MIButton
        Me.btnPayment = New Telbebex.Controls.MIButton
        Me.btnDelete = New Telbebex.Controls.MIButton
        Me.btnPrint = New Telbebex.Controls.MIButton
        Me.btnEdit = New Telbebex.Controls.MIButton
        Me.bsOperations = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsItems = New System.Windows.Forms.BindingSource(Me.components)
        Me.filterPanel.SuspendLayout()
        CType(Me.MiSplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MiSplitContainer1.Panel1.SuspendLayout()
        Me.MiSplitContainer1.Panel2.SuspendLayout()
        Me.MiSplitContainer1.SuspendLayout()
        CType(Me.dgvOperations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.flpButtons.SuspendLayout()
        CType(Me.bsOperations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'filterPanel
        '
        Me.filterPanel.BackColor = System.Drawing.SystemColors.Control
        Me.filterPanel.Controls.Add(Me.btnFilterClear)
        Me.filterPanel.Controls.Add(Me.dateFilter)
        Me.filterPanel.Controls.Add(Me.btnFilterOk)
        Me.filterPanel.Controls.Add(Me.MiLabel12)
        Me.filterPanel.Controls.Add(Me.tbQuantityTo)
        Me.filterPanel.Controls.Add(Me.tbQuantityFrom)
        Me.filterPanel.Controls.Add(Me.lblAmountFilter)
        Me.filterPanel.Controls.Add(Me.MiLabel10)
        Me.filterPanel.Controls.Add(Me.tbAmountTo)
        Me.filterPanel.Controls.Add(Me.tbAmountFrom)
        Me.filterPanel.Controls.Add(Me.lblQuantityFilter)
        Me.filterPanel.Controls.Add(Me.tbUser)
        Me.filterPanel.Controls.Add(Me.lblUserFilter)
        Me.filterPanel.Controls.Add(Me.tbObject)
        Me.filterPanel.Controls.Add(Me.lblObjectFilter)
        Me.filterPanel.Controls.Add(Me.tbPartner)
        Me.filterPanel.Controls.Add(Me.lblPartnerFilter)
        Me.filterPanel.Controls.Add(Me.tbItem)
        Me.filterPanel.Controls.Add(Me.lblGoodsFilter)
        Me.filterPanel.Controls.Add(Me.MiLabel3)
        Me.filterPanel.Controls.Add(Me.tbDocNumberTo)
        Me.filterPanel.Controls.Add(Me.tbDocNumberFrom)
        Me.filterPanel.Controls.Add(Me.lblDocNumFilter)
        Me.filterPanel.Controls.Add(Me.cmbOperType)
        Me.filterPanel.Controls.Add(Me.lblOperTypeFilter)
        Me.filterPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.filterPanel.Location = New System.Drawing.Point(0, 0)
        Me.filterPanel.Name = "filterPanel"
        Me.filterPanel.Size = New System.Drawing.Size(213, 473)
        Me.filterPanel.TabIndex = 1
        '
        'btnFilterClear
        '
        Me.btnFilterClear.IsComboButton = False
        Me.btnFilterClear.Location = New System.Drawing.Point(116, 447)
        Me.btnFilterClear.Name = "btnFilterClear"
        Me.btnFilterClear.Size = New System.Drawing.Size(81, 23)
        Me.btnFilterClear.TabIndex = 30
        Me.btnFilterClear.Text = "Clear"
        Me.btnFilterClear.UseVisualStyleBackColor = True
        '
        'dateFilter
        '
        Me.dateFilter.DateFrom = New Date(CType(0, Long))
        Me.dateFilter.DateRangeSelectedIndex = -1
        Me.dateFilter.DateTo = New Date(CType(0, Long))
        Me.dateFilter.Location = New System.Drawing.Point(16, 97)
        Me.dateFilter.Name = "dateFilter"
        Me.dateFilter.Size = New System.Drawing.Size(180, 66)
        Me.dateFilter.TabIndex = 4
        '
        'btnFilterOk
        '
        Me.btnFilterOk.IsComboButton = False
        Me.btnFilterOk.Location = New System.Drawing.Point(17, 447)
        Me.btnFilterOk.Name = "btnFilterOk"
        Me.btnFilterOk.Size = New System.Drawing.Size(80, 23)
        Me.btnFilterOk.TabIndex = 29
        Me.btnFilterOk.Text = "OK"
        Me.btnFilterOk.UseVisualStyleBackColor = True
        '
        'MiLabel12
        '
        Me.MiLabel12.AutoSize = True
        Me.MiLabel12.BackColor = System.Drawing.Color.Transparent
        Me.MiLabel12.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.MiLabel12.Location = New System.Drawing.Point(101, 373)
        Me.MiLabel12.Name = "MiLabel12"
        Me.MiLabel12.Size = New System.Drawing.Size(14, 20)
        Me.MiLabel12.TabIndex = 28
        Me.MiLabel12.Text = "-"
        '
        'tbQuantityTo
        '
        Me.tbQuantityTo.Browse_Button = Nothing
        Me.tbQuantityTo.BrowseButton = False
        Me.tbQuantityTo.Cue = Nothing
        Me.tbQuantityTo.EnableEmpty = True
        Me.tbQuantityTo.IsOperational = False
        Me.tbQuantityTo.Location = New System.Drawing.Point(117, 373)
        Me.tbQuantityTo.Name = "tbQuantityTo"
        Me.tbQuantityTo.NumbersOnly = True
        Me.tbQuantityTo.Size = New System.Drawing.Size(80, 20)
        Me.tbQuantityTo.TabIndex = 10
        '
        'tbQuantityFrom
        '
        Me.tbQuantityFrom.Browse_Button = Nothing
        Me.tbQuantityFrom.BrowseButton = False
        Me.tbQuantityFrom.Cue = Nothing
        Me.tbQuantityFrom.EnableEmpty = True
        Me.tbQuantityFrom.IsOperational = False
        Me.tbQuantityFrom.Location = New System.Drawing.Point(17, 373)
        Me.tbQuantityFrom.Name = "tbQuantityFrom"
        Me.tbQuantityFrom.NumbersOnly = True
        Me.tbQuantityFrom.Size = New System.Drawing.Size(80, 20)
        Me.tbQuantityFrom.TabIndex = 9
        '
        'lblAmountFilter
        '
        Me.lblAmountFilter.AutoSize = True
        Me.lblAmountFilter.Location = New System.Drawing.Point(14, 398)
        Me.lblAmountFilter.Name = "lblAmountFilter"
        Me.lblAmountFilter.Size = New System.Drawing.Size(43, 13)
        Me.lblAmountFilter.TabIndex = 25
        Me.lblAmountFilter.Text = "Amount"
        '
        'MiLabel10
        '
        Me.MiLabel10.AutoSize = True
        Me.MiLabel10.BackColor = System.Drawing.Color.Transparent
        Me.MiLabel10.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.MiLabel10.Location = New System.Drawing.Point(101, 417)
        Me.MiLabel10.Name = "MiLabel10"
        Me.MiLabel10.Size = New System.Drawing.Size(14, 20)
        Me.MiLabel10.TabIndex = 24
        Me.MiLabel10.Text = "-"
        '
        'tbAmountTo
        '
        Me.tbAmountTo.Browse_Button = Nothing
        Me.tbAmountTo.BrowseButton = False
        Me.tbAmountTo.Cue = Nothing
        Me.tbAmountTo.EnableEmpty = True
        Me.tbAmountTo.IsOperational = False
        Me.tbAmountTo.Location = New System.Drawing.Point(117, 417)
        Me.tbAmountTo.Name = "tbAmountTo"
        Me.tbAmountTo.NumbersOnly = True
        Me.tbAmountTo.Size = New System.Drawing.Size(80, 20)
        Me.tbAmountTo.TabIndex = 12
        '
        'tbAmountFrom
        '
        Me.tbAmountFrom.Browse_Button = Nothing
        Me.tbAmountFrom.BrowseButton = False
        Me.tbAmountFrom.Cue = Nothing
        Me.tbAmountFrom.EnableEmpty = True
        Me.tbAmountFrom.IsOperational = False
        Me.tbAmountFrom.Location = New System.Drawing.Point(17, 417)
        Me.tbAmountFrom.Name = "tbAmountFrom"
        Me.tbAmountFrom.NumbersOnly = True
        Me.tbAmountFrom.Size = New System.Drawing.Size(80, 20)
        Me.tbAmountFrom.TabIndex = 11
        '
        'lblQuantityFilter
        '
        Me.lblQuantityFilter.AutoSize = True
        Me.lblQuantityFilter.Location = New System.Drawing.Point(15, 357)
        Me.lblQuantityFilter.Name = "lblQuantityFilter"
        Me.lblQuantityFilter.Size = New System.Drawing.Size(46, 13)
        Me.lblQuantityFilter.TabIndex = 21
        Me.lblQuantityFilter.Text = "Quantity"
        '
        'tbUser
        '
        Me.tbUser.BrowseButton = True
        Me.tbUser.Cue = Nothing
        Me.tbUser.EnableEmpty = True
        Me.tbUser.IsOperational = False
        Me.tbUser.Location = New System.Drawing.Point(17, 332)
        Me.tbUser.Name = "tbUser"
        Me.tbUser.NumbersOnly = False
        Me.tbUser.Size = New System.Drawing.Size(180, 20)
        Me.tbUser.TabIndex = 8
        '
        'lblUserFilter
        '
        Me.lblUserFilter.AutoSize = True
        Me.lblUserFilter.Location = New System.Drawing.Point(14, 316)
        Me.lblUserFilter.Name = "lblUserFilter"
        Me.lblUserFilter.Size = New System.Drawing.Size(29, 13)
        Me.lblUserFilter.TabIndex = 19
        Me.lblUserFilter.Text = "User"
        '
        'tbObject
        '
        Me.tbObject.BrowseButton = True
        Me.tbObject.Cue = Nothing
        Me.tbObject.EnableEmpty = True
        Me.tbObject.IsOperational = False
        Me.tbObject.Location = New System.Drawing.Point(17, 288)
        Me.tbObject.Name = "tbObject"
        Me.tbObject.NumbersOnly = False
        Me.tbObject.Size = New System.Drawing.Size(180, 20)
        Me.tbObject.TabIndex = 7
        '
        'lblObjectFilter
        '
        Me.lblObjectFilter.AutoSize = True
        Me.lblObjectFilter.Location = New System.Drawing.Point(13, 272)
        Me.lblObjectFilter.Name = "lblObjectFilter"
        Me.lblObjectFilter.Size = New System.Drawing.Size(38, 13)
        Me.lblObjectFilter.TabIndex = 17
        Me.lblObjectFilter.Text = "Object"
        '
        'tbPartner
        '
        Me.tbPartner.BrowseButton = True
        Me.tbPartner.Cue = Nothing
        Me.tbPartner.EnableEmpty = True
        Me.tbPartner.IsOperational = False
        Me.tbPartner.Location = New System.Drawing.Point(17, 246)
        Me.tbPartner.Name = "tbPartner"
        Me.tbPartner.NumbersOnly = False
        Me.tbPartner.Size = New System.Drawing.Size(180, 20)
        Me.tbPartner.TabIndex = 6
        '
        'lblPartnerFilter
        '
        Me.lblPartnerFilter.AutoSize = True
        Me.lblPartnerFilter.Location = New System.Drawing.Point(13, 230)
        Me.lblPartnerFilter.Name = "lblPartnerFilter"
        Me.lblPartnerFilter.Size = New System.Drawing.Size(41, 13)
        Me.lblPartnerFilter.TabIndex = 15
        Me.lblPartnerFilter.Text = "Partner"
        '
        'tbItem
        '
        Me.tbItem.BrowseButton = True
        Me.tbItem.Cue = Nothing
        Me.tbItem.EnableEmpty = True
        Me.tbItem.IsOperational = False
        Me.tbItem.Location = New System.Drawing.Point(17, 206)
        Me.tbItem.Name = "tbItem"
        Me.tbItem.NumbersOnly = False
        Me.tbItem.Size = New System.Drawing.Size(180, 20)
        Me.tbItem.TabIndex = 5
        '
        'lblGoodsFilter
        '
        Me.lblGoodsFilter.AutoSize = True
        Me.lblGoodsFilter.Location = New System.Drawing.Point(13, 190)
        Me.lblGoodsFilter.Name = "lblGoodsFilter"
        Me.lblGoodsFilter.Size = New System.Drawing.Size(38, 13)
        Me.lblGoodsFilter.TabIndex = 11
        Me.lblGoodsFilter.Text = "Goods"
        '
        'MiLabel3
        '
        Me.MiLabel3.AutoSize = True
        Me.MiLabel3.BackColor = System.Drawing.Color.Transparent
        Me.MiLabel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.MiLabel3.Location = New System.Drawing.Point(100, 71)
        Me.MiLabel3.Name = "MiLabel3"
        Me.MiLabel3.Size = New System.Drawing.Size(14, 20)
        Me.MiLabel3.TabIndex = 5
        Me.MiLabel3.Text = "-"
        '
        'tbDocNumberTo
        '
        Me.tbDocNumberTo.Browse_Button = Nothing
        Me.tbDocNumberTo.BrowseButton = False
        Me.tbDocNumberTo.Cue = Nothing
        Me.tbDocNumberTo.EnableEmpty = True
        Me.tbDocNumberTo.IsOperational = False
        Me.tbDocNumberTo.Location = New System.Drawing.Point(116, 71)
        Me.tbDocNumberTo.Name = "tbDocNumberTo"
        Me.tbDocNumberTo.NumbersOnly = True
        Me.tbDocNumberTo.Size = New System.Drawing.Size(80, 20)
        Me.tbDocNumberTo.TabIndex = 3
        '
        'tbDocNumberFrom
        '
        Me.tbDocNumberFrom.Browse_Button = Nothing
        Me.tbDocNumberFrom.BrowseButton = False
        Me.tbDocNumberFrom.Cue = Nothing
        Me.tbDocNumberFrom.EnableEmpty = True
        Me.tbDocNumberFrom.IsOperational = False
        Me.tbDocNumberFrom.Location = New System.Drawing.Point(16, 71)
        Me.tbDocNumberFrom.Name = "tbDocNumberFrom"
        Me.tbDocNumberFrom.NumbersOnly = True
        Me.tbDocNumberFrom.Size = New System.Drawing.Size(80, 20)
        Me.tbDocNumberFrom.TabIndex = 2
        '
        'lblDocNumFilter
        '
        Me.lblDocNumFilter.AutoSize = True
        Me.lblDocNumFilter.Location = New System.Drawing.Point(13, 55)
        Me.lblDocNumFilter.Name = "lblDocNumFilter"
        Me.lblDocNumFilter.Size = New System.Drawing.Size(94, 13)
        Me.lblDocNumFilter.TabIndex = 2
        Me.lblDocNumFilter.Text = "Document number"
        '
        'cmbOperType
        '
        Me.cmbOperType.BackColor = System.Drawing.Color.White
        Me.cmbOperType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOperType.ForeColor = System.Drawing.Color.Black
        Me.cmbOperType.FormattingEnabled = True
        Me.cmbOperType.ItemHeight = 13
        Me.cmbOperType.Location = New System.Drawing.Point(16, 26)
        Me.cmbOperType.Name = "cmbOperType"
        Me.cmbOperType.Size = New System.Drawing.Size(180, 21)
        Me.cmbOperType.TabIndex = 1
        '
        'lblOperTypeFilter
        '
        Me.lblOperTypeFilter.AutoSize = True
        Me.lblOperTypeFilter.Location = New System.Drawing.Point(13, 9)
        Me.lblOperTypeFilter.Name = "lblOperTypeFilter"
        Me.lblOperTypeFilter.Size = New System.Drawing.Size(76, 13)
        Me.lblOperTypeFilter.TabIndex = 0
        Me.lblOperTypeFilter.Text = "Operation type"
        '
        'MiSplitContainer1
        '
        Me.MiSplitContainer1.BackColor = System.Drawing.SystemColors.Control
        Me.MiSplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MiSplitContainer1.Location = New System.Drawing.Point(213, 0)
        Me.MiSplitContainer1.Name = "MiSplitContainer1"
        Me.MiSplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'MiSplitContainer1.Panel1
        '
        Me.MiSplitContainer1.Panel1.Controls.Add(Me.dgvOperations)
        '
        'MiSplitContainer1.Panel2
        '
        Me.MiSplitContainer1.Panel2.Controls.Add(Me.dgvItems)
        Me.MiSplitContainer1.Panel2.Controls.Add(Me.flpButtons)
        Me.MiSplitContainer1.Size = New System.Drawing.Size(791, 473)
        Me.MiSplitContainer1.SplitterDistance = 224
        Me.MiSplitContainer1.TabIndex = 3
        '
        'dgvOperations
        '
        Me.dgvOperations.AllowUserToAddRows = False
        Me.dgvOperations.AllowUserToDeleteRows = False
        Me.dgvOperations.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgvOperations.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvOperations.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvOperations.ColumnHeadersHeight = 20
        Me.dgvOperations.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvOperations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvOperations.EnableHeadersVisualStyles = False
        Me.dgvOperations.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgvOperations.IsActiveLinkColumns = False
        Me.dgvOperations.LinkColumnsName = CType(resources.GetObject("dgvOperations.LinkColumnsName"), System.Collections.Generic.Dictionary(Of String, String))
        Me.dgvOperations.Location = New System.Drawing.Point(0, 0)
        Me.dgvOperations.Name = "dgvOperations"
        Me.dgvOperations.ReadOnly = True
        Me.dgvOperations.RowHeadersWidth = 16
        Me.dgvOperations.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvOperations.RowTemplate.Height = 18
        Me.dgvOperations.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvOperations.ShowCellToolTips = False
        Me.dgvOperations.Size = New System.Drawing.Size(791, 224)
        Me.dgvOperations.StandardTab = True
        Me.dgvOperations.TabIndex = 0
        Me.dgvOperations.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.List
        '
        'dgvItems
        '
        Me.dgvItems.AllowUserToAddRows = False
        Me.dgvItems.AllowUserToDeleteRows = False
        Me.dgvItems.AllowUserToResizeRows = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgvItems.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvItems.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvItems.ColumnHeadersHeight = 20
        Me.dgvItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvItems.EnableHeadersVisualStyles = False
        Me.dgvItems.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgvItems.IsActiveLinkColumns = False
        Me.dgvItems.LinkColumnsName = CType(resources.GetObject("dgvItems.LinkColumnsName"), System.Collections.Generic.Dictionary(Of String, String))
        Me.dgvItems.Location = New System.Drawing.Point(0, 0)
        Me.dgvItems.Name = "dgvItems"
        Me.dgvItems.ReadOnly = True
        Me.dgvItems.RowHeadersWidth = 16
        Me.dgvItems.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvItems.RowTemplate.Height = 18
        Me.dgvItems.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvItems.ShowCellToolTips = False
        Me.dgvItems.Size = New System.Drawing.Size(791, 216)
        Me.dgvItems.StandardTab = True
        Me.dgvItems.TabIndex = 0
        Me.dgvItems.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.List
        '
        'flpButtons
        '
        Me.flpButtons.BackColor = System.Drawing.SystemColors.Control
        Me.flpButtons.Brush = Nothing
        Me.flpButtons.Controls.Add(Me.btnTransform)
        Me.flpButtons.Controls.Add(Me.btnInvoice)
        Me.flpButtons.Controls.Add(Me.btnPayment)
        Me.flpButtons.Controls.Add(Me.btnDelete)
        Me.flpButtons.Controls.Add(Me.btnPrint)
        Me.flpButtons.Controls.Add(Me.btnEdit)
        Me.flpButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.flpButtons.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.flpButtons.Location = New System.Drawing.Point(0, 216)
        Me.flpButtons.Name = "flpButtons"
        Me.flpButtons.SelectedRectangle = Nothing
        Me.flpButtons.Size = New System.Drawing.Size(791, 29)
        Me.flpButtons.TabIndex = 4
        '
        'btnTransform
        '
        Me.btnTransform.AutoSize = True
        Me.btnTransform.IsComboButton = False
        Me.btnTransform.Location = New System.Drawing.Point(688, 3)
        Me.btnTransform.MinimumSize = New System.Drawing.Size(90, 23)
        Me.btnTransform.Name = "btnTransform"
        Me.btnTransform.Size = New System.Drawing.Size(100, 23)
        Me.btnTransform.TabIndex = 29
        Me.btnTransform.Text = "Transform"
        Me.btnTransform.UseVisualStyleBackColor = True
        '
        'btnInvoice
        '
        Me.btnInvoice.AutoSize = True
        Me.btnInvoice.IsComboButton = False
        Me.btnInvoice.Location = New System.Drawing.Point(592, 3)
        Me.btnInvoice.MinimumSize = New System.Drawing.Size(90, 23)
        Me.btnInvoice.Name = "btnInvoice"
        Me.btnInvoice.Size = New System.Drawing.Size(90, 23)
        Me.btnInvoice.TabIndex = 1
        Me.btnInvoice.Text = "Invoice"
        Me.btnInvoice.UseVisualStyleBackColor = True
        '
        'btnPayment
        '
        Me.btnPayment.AutoSize = True
        Me.btnPayment.IsComboButton = False
        Me.btnPayment.Location = New System.Drawing.Point(496, 3)
        Me.btnPayment.MinimumSize = New System.Drawing.Size(90, 23)
        Me.btnPayment.Name = "btnPayment"
        Me.btnPayment.Size = New System.Drawing.Size(90, 23)
        Me.btnPayment.TabIndex = 2
        Me.btnPayment.Text = "Payment"
        Me.btnPayment.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.AutoSize = True
        Me.btnDelete.IsComboButton = False
        Me.btnDelete.Location = New System.Drawing.Point(400, 3)
        Me.btnDelete.MinimumSize = New System.Drawing.Size(90, 23)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(90, 23)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "Annulment"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.AutoSize = True
        Me.btnPrint.IsComboButton = False
        Me.btnPrint.Location = New System.Drawing.Point(304, 3)
        Me.btnPrint.MinimumSize = New System.Drawing.Size(90, 23)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(90, 23)
        Me.btnPrint.TabIndex = 4
        Me.btnPrint.Text = "Print"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        Me.btnEdit.AutoSize = True
        Me.btnEdit.IsComboButton = False
        Me.btnEdit.Location = New System.Drawing.Point(208, 3)
        Me.btnEdit.MinimumSize = New System.Drawing.Size(90, 23)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(90, 23)
        Me.btnEdit.TabIndex = 5
        Me.btnEdit.Text = "Edit"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'DocumentsManagerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1004, 473)
        Me.Controls.Add(Me.MiSplitContainer1)
        Me.Controls.Add(Me.filterPanel)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Belarusian
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1020, 512)
        Me.Name = "DocumentsManagerForm"
        Me.Text = "DocumentsManagerForm"
        Me.filterPanel.ResumeLayout(False)
        Me.filterPanel.PerformLayout()
        Me.MiSplitContainer1.Panel1.ResumeLayout(False)
        Me.MiSplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.MiSplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MiSplitContainer1.ResumeLayout(False)
        CType(Me.dgvOperations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.flpButtons.ResumeLayout(False)
        Me.flpButtons.PerformLayout()
        CType(Me.bsOperations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
