Imports Telbebex.Controls

Namespace Operations
Partial Class OperationsForm
    Inherits MIForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.dgView = New Telbebex.Controls.MIDataGridViewOperations
        Me.tbPartner = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbOperator = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbObject = New Telbebex.Controls.MITextBox(Me.components)
        Me.btnSave = New Telbebex.Controls.MIButton
        Me.btnCancel = New Telbebex.Controls.MIButton
        Me.lblPartner = New Telbebex.Controls.MILabel
        Me.lblObject = New Telbebex.Controls.MILabel
        Me.lblOperator = New Telbebex.Controls.MILabel
        Me.lblTotalValue = New Telbebex.Controls.MILabel
        Me.lblTotalVAT = New Telbebex.Controls.MILabel
        Me.lblTotalSum = New Telbebex.Controls.MILabel
        Me.lblCaption = New Telbebex.Controls.MICaptionLabel
        Me.btnDocPrevious = New Telbebex.Controls.MIButton
        Me.btnDocNext = New Telbebex.Controls.MIButton
        Me.btnDocFirst = New Telbebex.Controls.MIButton
        Me.btnDocLast = New Telbebex.Controls.MIButton
        Me.OperationsToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnRefresh = New Telbebex.Controls.MIButton
        Me.btnNote = New Telbebex.Controls.MIButton
        Me.btnOptions = New Telbebex.Controls.MIButton
        Me.btnSearch = New Telbebex.Controls.MIButton
        Me.dgLots = New Telbebex.Controls.MIDataGridViewOperations
        Me.tbSearch = New System.Windows.Forms.TextBox
        Me.FieldsLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.pnlLabels = New Telbebex.Controls.MIPanel
        Me.pnlTextboxes = New Telbebex.Controls.MIPanel
        Me.ButtonsLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.SummaryInfoLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.lblRowsCountShort = New Telbebex.Controls.MILabel
        Me.lblBaseMeasureShort = New Telbebex.Controls.MILabel
        Me.lblAdditionalMeasureShort = New Telbebex.Controls.MILabel
        Me.mnuOptionsContext = New System.Windows.Forms.ContextMenu
        Me.mnuIncludeVAT = New Telbebex.Controls.MIMenuItem
        Me.mnuPrintReceipt = New Telbebex.Controls.MIMenuItem
        Me.mnuOperInvoicePublish = New Telbebex.Controls.MIMenuItem
        Me.mnuCaluclatePriceByVAT = New Telbebex.Controls.MIMenuItem
        Me.mnuPrintBarcodes = New Telbebex.Controls.MIMenuItem
        Me.mnuWithoutZeroQuantities = New Telbebex.Controls.MIMenuItem
        Me.mnuSendDocByEMail = New Telbebex.Controls.MIMenuItem
        Me.mnuTransferPriceOut = New Telbebex.Controls.MIMenuItem
        Me.mnuAutomaticRequest = New Telbebex.Controls.MIMenuItem
        Me.mnuAutoFillQuantities = New Telbebex.Controls.MIMenuItem
        Me.lblUSN = New Telbebex.Controls.MILabel
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgLots, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FieldsLayoutPanel.SuspendLayout()
        Me.pnlLabels.SuspendLayout()
        Me.pnlTextboxes.SuspendLayout()
        Me.ButtonsLayoutPanel.SuspendLayout()
        Me.SummaryInfoLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgView
        '
        Me.dgView.AllowNewRow = True
        Me.dgView.AllowUserToAddRows = False
        Me.dgView.AllowUserToResizeRows = False
        Me.dgView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgView.BackgroundImageOpacity = 0.0!
        Me.dgView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgView.EnableHeadersVisualStyles = False
        Me.dgView.HeaderContextMenu = Nothing
        Me.dgView.IsBackgroundImage = True
        Me.dgView.Location = New System.Drawing.Point(12, 130)
        Me.dgView.Name = "dgView"
        Me.dgView.RowHeadersWidth = 21
        Me.dgView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgView.RowTemplate.Height = 18
        Me.dgView.Size = New System.Drawing.Size(864, 317)
        Me.dgView.TabIndex = 3
        '
        'tbPartner
        '
        Me.tbPartner.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbPartner.BrowseButton = True
        Me.tbPartner.Cue = Nothing
        Me.tbPartner.EnableEmpty = False
        Me.tbPartner.IsOperational = False
        Me.tbPartner.Location = New System.Drawing.Point(0, 0)
        Me.tbPartner.Name = "tbPartner"
        Me.tbPartner.NumbersOnly = False
        Me.tbPartner.Size = New System.Drawing.Size(190, 20)
        Me.tbPartner.TabIndex = 0
        '
        'tbOperator
        '
        Me.tbOperator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbOperator.BrowseButton = True
        Me.tbOperator.Cue = Nothing
        Me.tbOperator.EnableEmpty = False
        Me.tbOperator.IsOperational = False
        Me.tbOperator.Location = New System.Drawing.Point(0, 48)
        Me.tbOperator.Name = "tbOperator"
        Me.tbOperator.NumbersOnly = False
        Me.tbOperator.Size = New System.Drawing.Size(190, 20)
        Me.tbOperator.TabIndex = 2
        '
        'tbObject
        '
        Me.tbObject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbObject.BrowseButton = True
        Me.tbObject.Cue = Nothing
        Me.tbObject.EnableEmpty = False
        Me.tbObject.IsOperational = False
        Me.tbObject.Location = New System.Drawing.Point(0, 24)
        Me.tbObject.Name = "tbObject"
        Me.tbObject.NumbersOnly = False
        Me.tbObject.Size = New System.Drawing.Size(190, 20)
        Me.tbObject.TabIndex = 1
        '
        'btnSave
        '
        Me.btnSave.AutoSize = True
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSave.IsComboButton = False
        Me.btnSave.Location = New System.Drawing.Point(484, 3)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(119, 22)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "NOT TRANSLATED"
        '
        'btnCancel
        '
        Me.btnCancel.AutoSize = True
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(609, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(119, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "NOT TRANSLATED"
        '
        'lblPartner
        '
        Me.lblPartner.AutoSize = True
        Me.lblPartner.Location = New System.Drawing.Point(0, 4)
        Me.lblPartner.Name = "lblPartner"
        Me.lblPartner.Size = New System.Drawing.Size(56, 13)
        Me.lblPartner.TabIndex = 6
        Me.lblPartner.Text = "Партньор"
        '
        'lblObject
        '
        Me.lblObject.AutoSize = True
        Me.lblObject.Location = New System.Drawing.Point(0, 27)
        Me.lblObject.Name = "lblObject"
        Me.lblObject.Size = New System.Drawing.Size(38, 13)
        Me.lblObject.TabIndex = 7
        Me.lblObject.Text = "Обект"
        '
        'lblOperator
        '
        Me.lblOperator.AutoSize = True
        Me.lblOperator.Location = New System.Drawing.Point(0, 50)
        Me.lblOperator.Name = "lblOperator"
        Me.lblOperator.Size = New System.Drawing.Size(56, 13)
        Me.lblOperator.TabIndex = 8
        Me.lblOperator.Text = "Оператор"
        '
        'lblTotalValue
        '
        Me.lblTotalValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotalValue.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblTotalValue.Location = New System.Drawing.Point(676, 51)
        Me.lblTotalValue.Name = "lblTotalValue"
        Me.lblTotalValue.Size = New System.Drawing.Size(200, 16)
        Me.lblTotalValue.TabIndex = 9
        Me.lblTotalValue.Text = "NOT TRANSLATED"
        Me.lblTotalValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTotalValue.Visible = False
        '
        'lblTotalVAT
        '
        Me.lblTotalVAT.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotalVAT.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblTotalVAT.Location = New System.Drawing.Point(676, 77)
        Me.lblTotalVAT.Name = "lblTotalVAT"
        Me.lblTotalVAT.Size = New System.Drawing.Size(200, 16)
        Me.lblTotalVAT.TabIndex = 10
        Me.lblTotalVAT.Text = "NOT TRANSLATED"
        Me.lblTotalVAT.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTotalVAT.Visible = False
        '
        'lblTotalSum
        '
        Me.lblTotalSum.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotalSum.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblTotalSum.Location = New System.Drawing.Point(676, 103)
        Me.lblTotalSum.Name = "lblTotalSum"
        Me.lblTotalSum.Size = New System.Drawing.Size(200, 16)
        Me.lblTotalSum.TabIndex = 11
        Me.lblTotalSum.Text = "NOT TRANSLATED"
        Me.lblTotalSum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTotalSum.Visible = False
        '
        'lblCaption
        '
        Me.lblCaption.AutoSize = True
        Me.lblCaption.Font = New System.Drawing.Font("Times New Roman", 20.25!, System.Drawing.FontStyle.Bold)
        Me.lblCaption.Location = New System.Drawing.Point(6, 6)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(263, 31)
        Me.lblCaption.TabIndex = 12
        Me.lblCaption.Text = "NOT TRANSLATED"
        '
        'btnDocPrevious
        '
        Me.btnDocPrevious.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDocPrevious.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDocPrevious.IsComboButton = False
        Me.btnDocPrevious.Location = New System.Drawing.Point(45, 474)
        Me.btnDocPrevious.Name = "btnDocPrevious"
        Me.btnDocPrevious.Size = New System.Drawing.Size(27, 21)
        Me.btnDocPrevious.TabIndex = 13
        Me.btnDocPrevious.Text = "NOT TRANSLATED"
        Me.btnDocPrevious.Visible = False
        '
        'btnDocNext
        '
        Me.btnDocNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDocNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDocNext.IsComboButton = False
        Me.btnDocNext.Location = New System.Drawing.Point(78, 474)
        Me.btnDocNext.Name = "btnDocNext"
        Me.btnDocNext.Size = New System.Drawing.Size(27, 21)
        Me.btnDocNext.TabIndex = 14
        Me.btnDocNext.Text = "NOT TRANSLATED"
        Me.btnDocNext.UseVisualStyleBackColor = True
        Me.btnDocNext.Visible = False
        '
        'btnDocFirst
        '
        Me.btnDocFirst.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDocFirst.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDocFirst.IsComboButton = False
        Me.btnDocFirst.Location = New System.Drawing.Point(12, 474)
        Me.btnDocFirst.Name = "btnDocFirst"
        Me.btnDocFirst.Size = New System.Drawing.Size(27, 21)
        Me.btnDocFirst.TabIndex = 15
        Me.btnDocFirst.Text = "NOT TRANSLATED"
        Me.btnDocFirst.UseVisualStyleBackColor = True
        Me.btnDocFirst.Visible = False
        '
        'btnDocLast
        '
        Me.btnDocLast.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDocLast.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDocLast.IsComboButton = False
        Me.btnDocLast.Location = New System.Drawing.Point(111, 474)
        Me.btnDocLast.Name = "btnDocLast"
        Me.btnDocLast.Size = New System.Drawing.Size(27, 21)
        Me.btnDocLast.TabIndex = 16
        Me.btnDocLast.Text = "NOT TRANSLATED"
        Me.btnDocLast.UseVisualStyleBackColor = True
        Me.btnDocLast.Visible = False
        '
        'btnRefresh
        '
        Me.btnRefresh.AutoSize = True
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRefresh.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnRefresh.IsComboButton = False
        Me.btnRefresh.Location = New System.Drawing.Point(234, 3)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(119, 22)
        Me.btnRefresh.TabIndex = 20
        Me.btnRefresh.Text = "NOT TRANSLATED"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnNote
        '
        Me.btnNote.AutoSize = True
        Me.btnNote.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNote.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnNote.IsComboButton = False
        Me.btnNote.Location = New System.Drawing.Point(359, 3)
        Me.btnNote.Name = "btnNote"
        Me.btnNote.Size = New System.Drawing.Size(119, 22)
        Me.btnNote.TabIndex = 21
        Me.btnNote.Text = "NOT TRANSLATED"
        Me.btnNote.UseVisualStyleBackColor = True
        '
        'btnOptions
        '
        Me.btnOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOptions.IsComboButton = False
        Me.btnOptions.Location = New System.Drawing.Point(12, 473)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(75, 22)
        Me.btnOptions.TabIndex = 23
        Me.btnOptions.Text = "NOT TRANSLATED"
        Me.btnOptions.Visible = False
        '
        'btnSearch
        '
        Me.btnSearch.AutoSize = True
        Me.btnSearch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSearch.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSearch.IsComboButton = False
        Me.btnSearch.Location = New System.Drawing.Point(109, 3)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(119, 22)
        Me.btnSearch.TabIndex = 19
        Me.btnSearch.Text = "NOT TRANSLATED"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'dgLots
        '
        Me.dgLots.AllowNewRow = True
        Me.dgLots.AllowUserToAddRows = False
        Me.dgLots.AllowUserToResizeRows = False
        Me.dgLots.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgLots.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.dgLots.BackgroundImageOpacity = 0.0!
        Me.dgLots.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgLots.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.dgLots.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgLots.EnableHeadersVisualStyles = False
        Me.dgLots.HeaderContextMenu = Nothing
        Me.dgLots.IsBackgroundImage = False
        Me.dgLots.Location = New System.Drawing.Point(270, 31)
        Me.dgLots.Margin = New System.Windows.Forms.Padding(3, 3, 0, 5)
        Me.dgLots.Name = "dgLots"
        Me.dgLots.RowHeadersWidth = 21
        Me.dgLots.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgLots.RowTemplate.Height = 18
        Me.dgLots.Size = New System.Drawing.Size(391, 40)
        Me.dgLots.TabIndex = 17
        Me.dgLots.Visible = False
        '
        'tbSearch
        '
        Me.tbSearch.Location = New System.Drawing.Point(3, 3)
        Me.tbSearch.Name = "tbSearch"
        Me.tbSearch.Size = New System.Drawing.Size(100, 20)
        Me.tbSearch.TabIndex = 18
        '
        'FieldsLayoutPanel
        '
        Me.FieldsLayoutPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FieldsLayoutPanel.BackColor = System.Drawing.Color.Transparent
        Me.FieldsLayoutPanel.ColumnCount = 3
        Me.FieldsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FieldsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FieldsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FieldsLayoutPanel.Controls.Add(Me.dgLots, 2, 0)
        Me.FieldsLayoutPanel.Controls.Add(Me.pnlLabels, 0, 0)
        Me.FieldsLayoutPanel.Controls.Add(Me.pnlTextboxes, 1, 0)
        Me.FieldsLayoutPanel.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.FieldsLayoutPanel.Location = New System.Drawing.Point(9, 51)
        Me.FieldsLayoutPanel.Name = "FieldsLayoutPanel"
        Me.FieldsLayoutPanel.RowCount = 1
        Me.FieldsLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FieldsLayoutPanel.Size = New System.Drawing.Size(661, 76)
        Me.FieldsLayoutPanel.TabIndex = 0
        '
        'pnlLabels
        '
        Me.pnlLabels.AutoSize = True
        Me.pnlLabels.BackColor = System.Drawing.SystemColors.Control
        Me.pnlLabels.Controls.Add(Me.lblOperator)
        Me.pnlLabels.Controls.Add(Me.lblPartner)
        Me.pnlLabels.Controls.Add(Me.lblObject)
        Me.pnlLabels.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLabels.Location = New System.Drawing.Point(3, 3)
        Me.pnlLabels.Name = "pnlLabels"
        Me.pnlLabels.Size = New System.Drawing.Size(59, 70)
        Me.pnlLabels.TabIndex = 0
        '
        'pnlTextboxes
        '
        Me.pnlTextboxes.AutoSize = True
        Me.pnlTextboxes.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTextboxes.Controls.Add(Me.tbOperator)
        Me.pnlTextboxes.Controls.Add(Me.tbPartner)
        Me.pnlTextboxes.Controls.Add(Me.tbObject)
        Me.pnlTextboxes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTextboxes.Location = New System.Drawing.Point(68, 3)
        Me.pnlTextboxes.Name = "pnlTextboxes"
        Me.pnlTextboxes.Size = New System.Drawing.Size(196, 70)
        Me.pnlTextboxes.TabIndex = 1
        '
        'ButtonsLayoutPanel
        '
        Me.ButtonsLayoutPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonsLayoutPanel.AutoSize = True
        Me.ButtonsLayoutPanel.BackColor = System.Drawing.Color.Transparent
        Me.ButtonsLayoutPanel.ColumnCount = 7
        Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ButtonsLayoutPanel.Controls.Add(Me.tbSearch, 0, 0)
        Me.ButtonsLayoutPanel.Controls.Add(Me.btnSearch, 1, 0)
        Me.ButtonsLayoutPanel.Controls.Add(Me.btnRefresh, 3, 0)
        Me.ButtonsLayoutPanel.Controls.Add(Me.btnNote, 4, 0)
        Me.ButtonsLayoutPanel.Controls.Add(Me.btnSave, 5, 0)
        Me.ButtonsLayoutPanel.Controls.Add(Me.btnCancel, 6, 0)
        Me.ButtonsLayoutPanel.Location = New System.Drawing.Point(145, 471)
        Me.ButtonsLayoutPanel.Name = "ButtonsLayoutPanel"
        Me.ButtonsLayoutPanel.RowCount = 1
        Me.ButtonsLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ButtonsLayoutPanel.Size = New System.Drawing.Size(731, locationChangeOnLoad)
        Me.ButtonsLayoutPanel.TabIndex = 22
        '
        'SummaryInfoLayoutPanel
        '
        Me.SummaryInfoLayoutPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SummaryInfoLayoutPanel.BackColor = System.Drawing.Color.Transparent
        Me.SummaryInfoLayoutPanel.ColumnCount = 3
        Me.SummaryInfoLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SummaryInfoLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SummaryInfoLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SummaryInfoLayoutPanel.Controls.Add(Me.lblRowsCountShort, 0, 0)
        Me.SummaryInfoLayoutPanel.Controls.Add(Me.lblBaseMeasureShort, 1, 0)
        Me.SummaryInfoLayoutPanel.Controls.Add(Me.lblAdditionalMeasureShort, 2, 0)
        Me.SummaryInfoLayoutPanel.Location = New System.Drawing.Point(152, 449)
        Me.SummaryInfoLayoutPanel.Name = "SummaryInfoLayoutPanel"
        Me.SummaryInfoLayoutPanel.RowCount = 1
        Me.SummaryInfoLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SummaryInfoLayoutPanel.Size = New System.Drawing.Size(700, 16)
        Me.SummaryInfoLayoutPanel.TabIndex = 0
        '
        'lblRowsCountShort
        '
        Me.lblRowsCountShort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblRowsCountShort.AutoSize = True
        Me.lblRowsCountShort.Location = New System.Drawing.Point(3, 3)
        Me.lblRowsCountShort.Name = "lblRowsCountShort"
        Me.lblRowsCountShort.Size = New System.Drawing.Size(105, 13)
        Me.lblRowsCountShort.TabIndex = 0
        Me.lblRowsCountShort.Text = "NOT TRANSLATED"
        '
        'lblBaseMeasureShort
        '
        Me.lblBaseMeasureShort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblBaseMeasureShort.AutoSize = True
        Me.lblBaseMeasureShort.Location = New System.Drawing.Point(114, 3)
        Me.lblBaseMeasureShort.Name = "lblBaseMeasureShort"
        Me.lblBaseMeasureShort.Size = New System.Drawing.Size(105, 13)
        Me.lblBaseMeasureShort.TabIndex = 1
        Me.lblBaseMeasureShort.Text = "NOT TRANSLATED"
        '
        'lblAdditionalMeasureShort
        '
        Me.lblAdditionalMeasureShort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAdditionalMeasureShort.AutoSize = True
        Me.lblAdditionalMeasureShort.Location = New System.Drawing.Point(225, 3)
        Me.lblAdditionalMeasureShort.Name = "lblAdditionalMeasureShort"
        Me.lblAdditionalMeasureShort.Size = New System.Drawing.Size(105, 13)
        Me.lblAdditionalMeasureShort.TabIndex = 2
        Me.lblAdditionalMeasureShort.Text = "NOT TRANSLATED"
        '
        'mnuOptionsContext
        '
        Me.mnuOptionsContext.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuIncludeVAT, Me.mnuPrintReceipt, Me.mnuOperInvoicePublish, Me.mnuCaluclatePriceByVAT, Me.mnuPrintBarcodes, Me.mnuWithoutZeroQuantities, Me.mnuSendDocByEMail, Me.mnuTransferPriceOut, Me.mnuAutomaticRequest, Me.mnuAutoFillQuantities})
        '
        'mnuIncludeVAT
        '
        Me.mnuIncludeVAT.Checked = True
        Me.mnuIncludeVAT.Index = 0
        Me.mnuIncludeVAT.MenuIcon = Nothing
        Me.mnuIncludeVAT.Name = "mnuIncludeVAT"
        Me.mnuIncludeVAT.OwnerDraw = True
        Me.mnuIncludeVAT.Text = "Начисляване на ДДС"
        '
        'mnuPrintReceipt
        '
        Me.mnuPrintReceipt.Checked = True
        Me.mnuPrintReceipt.Index = 1
        Me.mnuPrintReceipt.MenuIcon = Nothing
        Me.mnuPrintReceipt.Name = "mnuPrintReceipt"
        Me.mnuPrintReceipt.OwnerDraw = True
        Me.mnuPrintReceipt.Text = "Касова бележка"
        '
        'mnuOperInvoicePublish
        '
        Me.mnuOperInvoicePublish.Index = 2
        Me.mnuOperInvoicePublish.MenuIcon = Nothing
        Me.mnuOperInvoicePublish.Name = "mnuOperInvoicePublish"
        Me.mnuOperInvoicePublish.OwnerDraw = True
        Me.mnuOperInvoicePublish.Text = "Издаване на фактура..."
        Me.mnuOperInvoicePublish.Visible = False
        '
        'mnuCaluclatePriceByVAT
        '
        Me.mnuCaluclatePriceByVAT.Index = 3
        Me.mnuCaluclatePriceByVAT.MenuIcon = Nothing
        Me.mnuCaluclatePriceByVAT.Name = "mnuCaluclatePriceByVAT"
        Me.mnuCaluclatePriceByVAT.OwnerDraw = True
        Me.mnuCaluclatePriceByVAT.Text = "Смяна на цените с/без ДДС"
        '
        'mnuPrintBarcodes
        '
        Me.mnuPrintBarcodes.Index = 4
        Me.mnuPrintBarcodes.MenuIcon = Nothing
        Me.mnuPrintBarcodes.Name = "mnuPrintBarcodes"
        Me.mnuPrintBarcodes.OwnerDraw = True
        Me.mnuPrintBarcodes.Text = "Печат на баркод етикети"
        '
        'mnuWithoutZeroQuantities
        '
        Me.mnuWithoutZeroQuantities.Index = 5
        Me.mnuWithoutZeroQuantities.MenuIcon = Nothing
        Me.mnuWithoutZeroQuantities.Name = "mnuWithoutZeroQuantities"
        Me.mnuWithoutZeroQuantities.OwnerDraw = True
        Me.mnuWithoutZeroQuantities.Text = "Без нулеви количества"
        '
        'mnuSendDocByEMail
        '
        Me.mnuSendDocByEMail.Index = 6
        Me.mnuSendDocByEMail.MenuIcon = Nothing
        Me.mnuSendDocByEMail.Name = "mnuSendDocByEMail"
        Me.mnuSendDocByEMail.OwnerDraw = True
        Me.mnuSendDocByEMail.Text = "Изпращане на документа по e-mail"
        '
        'mnuTransferPriceOut
        '
        Me.mnuTransferPriceOut.Index = 7
        Me.mnuTransferPriceOut.MenuIcon = Nothing
        Me.mnuTransferPriceOut.Name = "mnuTransferPriceOut"
        Me.mnuTransferPriceOut.OwnerDraw = True
        Me.mnuTransferPriceOut.Text = "Прехвърляне на продажните цени"
        Me.mnuTransferPriceOut.Visible = False
        '
        'mnuAutomaticRequest
        '
        Me.mnuAutomaticRequest.Index = 8
        Me.mnuAutomaticRequest.MenuIcon = Nothing
        Me.mnuAutomaticRequest.Name = "mnuAutomaticRequest"
        Me.mnuAutomaticRequest.OwnerDraw = True
        Me.mnuAutomaticRequest.Text = "Автоматична заявка"
        Me.mnuAutomaticRequest.Visible = False
        '
        'mnuAutoFillQuantities
        '
        Me.mnuAutoFillQuantities.Index = 9
        Me.mnuAutoFillQuantities.MenuIcon = Nothing
        Me.mnuAutoFillQuantities.Name = "mnuAutoFillQuantities"
        Me.mnuAutoFillQuantities.OwnerDraw = True
        Me.mnuAutoFillQuantities.Text = "Автоматично попълване"
        Me.mnuAutoFillQuantities.Visible = False
        '
        'lblUSN
        '
        Me.lblUSN.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUSN.Location = New System.Drawing.Point(619, 35)
        Me.lblUSN.Name = "lblUSN"
        Me.lblUSN.Size = New System.Drawing.Size(261, 13)
        Me.lblUSN.TabIndex = 24
        Me.lblUSN.Text = "NOT TRANSLATED"
        Me.lblUSN.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblUSN.Visible = False
        '
        'OperationsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(888, 506)
        Me.Controls.Add(Me.lblUSN)
        Me.Controls.Add(Me.lblTotalSum)
        Me.Controls.Add(Me.lblTotalVAT)
        Me.Controls.Add(Me.lblTotalValue)
        Me.Controls.Add(Me.ButtonsLayoutPanel)
        Me.Controls.Add(Me.FieldsLayoutPanel)
        Me.Controls.Add(Me.SummaryInfoLayoutPanel)
        Me.Controls.Add(Me.btnDocLast)
        Me.Controls.Add(Me.btnDocFirst)
        Me.Controls.Add(Me.btnDocNext)
        Me.Controls.Add(Me.btnDocPrevious)
        Me.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.dgView)
        Me.Controls.Add(Me.btnOptions)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(850, 500)
        Me.Name = "OperationsForm"
        Me.Text = "NOT TRANSLATED"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgLots, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FieldsLayoutPanel.ResumeLayout(False)
        Me.FieldsLayoutPanel.PerformLayout()
        Me.pnlLabels.ResumeLayout(False)
        Me.pnlLabels.PerformLayout()
        Me.pnlTextboxes.ResumeLayout(False)
        Me.pnlTextboxes.PerformLayout()
        Me.ButtonsLayoutPanel.ResumeLayout(False)
        Me.ButtonsLayoutPanel.PerformLayout()
        Me.SummaryInfoLayoutPanel.ResumeLayout(False)
        Me.SummaryInfoLayoutPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
