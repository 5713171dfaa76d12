Imports System.ComponentModel

Namespace Operations
Partial Class TouchScreenNewForm
    Inherits Telbebex.Operations.OperationsForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TouchScreenNewForm))
        Me.tbPassword = New Telbebex.Controls.MITextBox()
        Me.mnuPaymentsContext = New System.Windows.Forms.ContextMenuStrip()
        Me.btnOKOperation = New Telbebex.Controls.MIButton()
        Me.btnCancelOperation = New Telbebex.Controls.MIButton()
        Me.pnlOKCancel = New Telbebex.Controls.MITableLayoutPanel()
        Me.btnNoteOperation = New Telbebex.Controls.MIButton()
        Me.cmbObjects = New Telbebex.Controls.MIComboBox()
        Me.pnlSettings = New Telbebex.Controls.MITableLayoutPanel()
        Me.dgViewSettings = New Telbebex.Controls.MIDataGridView()
        Me.pnlTouchScreen = New Telbebex.Controls.MIPanel()
        Me.pnlRight = New Telbebex.Controls.MITableLayoutPanel()
        Me.pnlGoodsGroups = New Telbebex.Controls.MIFlowLayoutPanel()
        Me.pnlUp = New Telbebex.Controls.MITableLayoutPanel()
        Me.btnGroupsUp = New Telbebex.Controls.MIButton()
        Me.btnGroupsPageUp = New Telbebex.Controls.MIButton()
        Me.pnlGoods = New Telbebex.Controls.MIFlowLayoutPanel()
        Me.pnlNavigation = New Telbebex.Controls.MITableLayoutPanel()
        Me.btnCodeSort = New Telbebex.Controls.MIButton()
        Me.btnNameSort = New Telbebex.Controls.MIButton()
        Me.btnPriceSort = New Telbebex.Controls.MIButton()
        Me.pnlNavigationPages = New Telbebex.Controls.MITableLayoutPanel()
        Me.btnPrevious = New Telbebex.Controls.MIButton()
        Me.btnNext = New Telbebex.Controls.MIButton()
        Me.tbNavigation = New Telbebex.Controls.MITextBox()
        Me.pnlDown = New Telbebex.Controls.MITableLayoutPanel()
        Me.btnGroupsPageDown = New Telbebex.Controls.MIButton()
        Me.btnGroupsDown = New Telbebex.Controls.MIButton()
        Me.pnlCaption = New Telbebex.Controls.MIPanel()
        Me.lblUSNTS = New Telbebex.Controls.MILabel()
        Me.tbNomenclaturesFilter = New Telbebex.Controls.MITextBox()
        Me.lblMode = New Telbebex.Controls.MILabel()
        Me.splLeftRight = New Telbebex.Controls.MISplitter()
        Me.pnlLeft = New Telbebex.Controls.MITableLayoutPanel()
        Me.pnlTop = New Telbebex.Controls.MITableLayoutPanel()
        Me.btnExit = New Telbebex.Controls.MIButton()
        Me.btnUser = New Telbebex.Controls.MIButton()
        Me.btnSettings = New Telbebex.Controls.MIButton()
        Me.btnPartner = New Telbebex.Controls.MIButton()
        Me.pnlPayments = New Telbebex.Controls.MITableLayoutPanel()
        Me.btnPaymentOthers = New Telbebex.Controls.MIButton()
        Me.btnPaymentCash = New Telbebex.Controls.MIButton()
        Me.btnPaymentCard = New Telbebex.Controls.MIButton()
        Me.btnPaymentCombined = New Telbebex.Controls.MIButton()
        Me.pnlCommon = New Telbebex.Controls.MITableLayoutPanel()
        Me.lblTSTotal = New Telbebex.Controls.MILabel()
        Me.lblPasswordChange = New Telbebex.Controls.MILabel()
        Me.pnlNumPad = New Telbebex.Controls.MITableLayoutPanel()
        Me.btnCollapse = New Telbebex.Controls.MIButton()
        Me.btnClear = New Telbebex.Controls.MIButton()
        Me.btnDigit9 = New Telbebex.Controls.MIButton()
        Me.btnDigit8 = New Telbebex.Controls.MIButton()
        Me.btnDigit7 = New Telbebex.Controls.MIButton()
        Me.btnDigit6 = New Telbebex.Controls.MIButton()
        Me.btnDigit5 = New Telbebex.Controls.MIButton()
        Me.btnDigit4 = New Telbebex.Controls.MIButton()
        Me.btnDigit3 = New Telbebex.Controls.MIButton()
        Me.btnDigit2 = New Telbebex.Controls.MIButton()
        Me.btnDigit1 = New Telbebex.Controls.MIButton()
        Me.btnEnter = New Telbebex.Controls.MIButton()
        Me.btnDigitDot = New Telbebex.Controls.MIButton()
        Me.btnDigit0 = New Telbebex.Controls.MIButton()
        Me.btnBackspace = New Telbebex.Controls.MIButton()
        Me.pnlCollapsed = New Telbebex.Controls.MITableLayoutPanel()
        Me.pnlNote = New Telbebex.Controls.MITableLayoutPanel()
        Me.lblNote = New Telbebex.Controls.MILabel()
        Me.tbNote = New Telbebex.Controls.MITextBox()
        Me.lblEmail = New Telbebex.Controls.MILabel()
        Me.lblPhone = New Telbebex.Controls.MILabel()
        Me.tbEmail = New Telbebex.Controls.MITextBox()
        Me.tbPhone = New Telbebex.Controls.MITextBox()
        Me.pnlVATLabel = New System.Windows.Forms.Panel()
        Me.chbVATNumber = New Telbebex.Controls.MICheckBox()
        Me.lblVATNumber = New Telbebex.Controls.MILabel()
        Me.tbVATNumber = New Telbebex.Controls.MITextBox()
        Me.mnuNomenclatureContext = New System.Windows.Forms.ContextMenuStrip()
        Me.mnuNomenclatureGroupContext = New System.Windows.Forms.ContextMenuStrip()
        Me.EmailErrorProvider = New System.Windows.Forms.ErrorProvider()
        Me.PhoneErrorProvider = New System.Windows.Forms.ErrorProvider()
        Me.pnlOKCancel.SuspendLayout()
        Me.pnlSettings.SuspendLayout()
        CType(Me.dgViewSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTouchScreen.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.pnlUp.SuspendLayout()
        Me.pnlNavigation.SuspendLayout()
        Me.pnlNavigationPages.SuspendLayout()
        Me.pnlDown.SuspendLayout()
        Me.pnlCaption.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlPayments.SuspendLayout()
        Me.pnlCommon.SuspendLayout()
        Me.pnlNumPad.SuspendLayout()
        Me.pnlNote.SuspendLayout()
        Me.pnlVATLabel.SuspendLayout()
        CType(Me.EmailErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PhoneErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbPartner
        '
        Me.tbPartner.Visible = False
        '
        'tbObject
        '
        Me.tbObject.Visible = False
        '
        'lblPartner
        '
        Me.lblPartner.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.lblPartner.Size = New System.Drawing.Size(105, 13)
        Me.lblPartner.Text = "NOT TRANSLATED"
        Me.lblPartner.Visible = False
        '
        'tbPassword
        '
        Me.tbPassword.Browse_Button = Nothing
        Me.tbPassword.BrowseButton = False
        Me.tbPassword.Cue = Nothing
        Me.tbPassword.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbPassword.EnableEmpty = False
        Me.tbPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tbPassword.IsOperational = False
        Me.tbPassword.Location = New System.Drawing.Point(30, 135)
        Me.tbPassword.Margin = New System.Windows.Forms.Padding(30, 3, 30, 3)
        Me.tbPassword.MaxLength = 255
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.NumbersOnly = False
        Me.tbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbPassword.Size = New System.Drawing.Size(180, 20)
        Me.tbPassword.TabIndex = 0
        Me.tbPassword.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.tbPassword.Visible = False
        '
        'mnuPaymentsContext
        '
        Me.mnuPaymentsContext.Name = "mnuPaymentsContext"
        Me.mnuPaymentsContext.Size = New System.Drawing.Size(61, 4)
        '
        'btnOKOperation
        '
        Me.btnOKOperation.AutoSize = True
        Me.btnOKOperation.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOKOperation.Font = New System.Drawing.Font("Microsoft Sans Serif", 28.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnOKOperation.IsComboButton = False
        Me.btnOKOperation.Location = New System.Drawing.Point(391, 3)
        Me.btnOKOperation.Name = "btnOKOperation"
        Me.btnOKOperation.Size = New System.Drawing.Size(1, 60)
        Me.btnOKOperation.TabIndex = 2
        Me.btnOKOperation.Text = "NOT TRANSLATED"
        Me.btnOKOperation.UseVisualStyleBackColor = True
        '
        'btnCancelOperation
        '
        Me.btnCancelOperation.AutoSize = True
        Me.btnCancelOperation.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCancelOperation.Font = New System.Drawing.Font("Microsoft Sans Serif", 28.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnCancelOperation.IsComboButton = False
        Me.btnCancelOperation.Location = New System.Drawing.Point(-145, 3)
        Me.btnCancelOperation.Name = "btnCancelOperation"
        Me.btnCancelOperation.Size = New System.Drawing.Size(382, 60)
        Me.btnCancelOperation.TabIndex = 2
        Me.btnCancelOperation.Text = "NOT TRANSLATED"
        Me.btnCancelOperation.UseVisualStyleBackColor = True
        '
        'pnlOKCancel
        '
        Me.pnlOKCancel.AutoSize = True
        Me.pnlOKCancel.BackColor = System.Drawing.SystemColors.Control
        Me.pnlOKCancel.ColumnCount = 3
        Me.pnlOKCancel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlOKCancel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnlOKCancel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlOKCancel.Controls.Add(Me.btnNoteOperation, 0, 0)
        Me.pnlOKCancel.Controls.Add(Me.btnOKOperation, 1, 0)
        Me.pnlOKCancel.Controls.Add(Me.btnCancelOperation, 2, 0)
        Me.pnlOKCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlOKCancel.Location = New System.Drawing.Point(0, 396)
        Me.pnlOKCancel.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlOKCancel.Name = "pnlOKCancel"
        Me.pnlOKCancel.RowCount = 1
        Me.pnlOKCancel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlOKCancel.Size = New System.Drawing.Size(240, 66)
        Me.pnlOKCancel.TabIndex = 0
        Me.pnlOKCancel.Visible = False
        '
        'btnNoteOperation
        '
        Me.btnNoteOperation.AutoSize = True
        Me.btnNoteOperation.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnNoteOperation.Font = New System.Drawing.Font("Microsoft Sans Serif", 28.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnNoteOperation.IsComboButton = False
        Me.btnNoteOperation.Location = New System.Drawing.Point(3, 3)
        Me.btnNoteOperation.Name = "btnNoteOperation"
        Me.btnNoteOperation.Size = New System.Drawing.Size(382, 60)
        Me.btnNoteOperation.TabIndex = 3
        Me.btnNoteOperation.Text = "NOT TRANSLATED"
        Me.btnNoteOperation.UseVisualStyleBackColor = True
        Me.btnNoteOperation.Visible = False
        '
        'cmbObjects
        '
        Me.cmbObjects.BackColor = System.Drawing.Color.White
        Me.cmbObjects.ForeColor = System.Drawing.Color.Black
        Me.cmbObjects.ItemHeight = 13
        Me.cmbObjects.Location = New System.Drawing.Point(0, 0)
        Me.cmbObjects.Name = "cmbObjects"
        Me.cmbObjects.Size = New System.Drawing.Size(121, 21)
        Me.cmbObjects.TabIndex = 0
        '
        'pnlSettings
        '
        Me.pnlSettings.BackColor = System.Drawing.SystemColors.Control
        Me.pnlSettings.Controls.Add(Me.dgViewSettings, 0, 0)
        Me.pnlSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSettings.Location = New System.Drawing.Point(1, 0)
        Me.pnlSettings.Name = "pnlSettings"
        Me.pnlSettings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.pnlSettings.Size = New System.Drawing.Size(234, 64)
        Me.pnlSettings.TabIndex = 0
        '
        'dgViewSettings
        '
        Me.dgViewSettings.AllowUserToAddRows = False
        Me.dgViewSettings.AllowUserToDeleteRows = False
        Me.dgViewSettings.AllowUserToResizeColumns = False
        Me.dgViewSettings.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgViewSettings.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgViewSettings.AutoGenerateColumns = False
        Me.dgViewSettings.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.0!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgViewSettings.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgViewSettings.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgViewSettings.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgViewSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgViewSettings.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgViewSettings.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgViewSettings.IsActiveLinkColumns = False
        Me.dgViewSettings.LinkColumnsName = Nothing
        Me.dgViewSettings.Location = New System.Drawing.Point(3, 3)
        Me.dgViewSettings.MultiSelect = False
        Me.dgViewSettings.Name = "dgViewSettings"
        Me.dgViewSettings.ReadOnly = True
        Me.dgViewSettings.RowHeadersVisible = False
        Me.dgViewSettings.RowHeadersWidth = 16
        Me.dgViewSettings.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgViewSettings.RowTemplate.Height = 25
        Me.dgViewSettings.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgViewSettings.ShowCellToolTips = False
        Me.dgViewSettings.Size = New System.Drawing.Size(362, 58)
        Me.dgViewSettings.StandardTab = True
        Me.dgViewSettings.TabIndex = 0
        Me.dgViewSettings.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.Normal
        '
        'pnlTouchScreen
        '
        Me.pnlTouchScreen.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTouchScreen.Controls.Add(Me.pnlRight)
        Me.pnlTouchScreen.Controls.Add(Me.splLeftRight)
        Me.pnlTouchScreen.Controls.Add(Me.pnlLeft)
        Me.pnlTouchScreen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTouchScreen.Location = New System.Drawing.Point(0, 0)
        Me.pnlTouchScreen.Name = "pnlTouchScreen"
        Me.pnlTouchScreen.Size = New System.Drawing.Size(960, 600)
        Me.pnlTouchScreen.TabIndex = 28
        '
        'pnlRight
        '
        Me.pnlRight.BackColor = System.Drawing.SystemColors.Control
        Me.pnlRight.ColumnCount = 2
        Me.pnlRight.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlRight.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnlRight.Controls.Add(Me.pnlGoodsGroups, 0, 1)
        Me.pnlRight.Controls.Add(Me.pnlUp, 0, 0)
        Me.pnlRight.Controls.Add(Me.pnlGoods, 1, 1)
        Me.pnlRight.Controls.Add(Me.pnlNavigation, 1, 2)
        Me.pnlRight.Controls.Add(Me.pnlDown, 0, 2)
        Me.pnlRight.Controls.Add(Me.pnlCaption, 1, 0)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRight.Location = New System.Drawing.Point(243, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.RowCount = 4
        Me.pnlRight.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 53.0!))
        Me.pnlRight.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnlRight.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 53.0!))
        Me.pnlRight.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.pnlRight.Size = New System.Drawing.Size(717, 600)
        Me.pnlRight.TabIndex = 101
        '
        'pnlGoodsGroups
        '
        Me.pnlGoodsGroups.AutoSize = True
        Me.pnlGoodsGroups.BackColor = System.Drawing.SystemColors.Control
        Me.pnlGoodsGroups.Brush = Nothing
        Me.pnlGoodsGroups.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGoodsGroups.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.pnlGoodsGroups.Location = New System.Drawing.Point(3, 56)
        Me.pnlGoodsGroups.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.pnlGoodsGroups.Name = "pnlGoodsGroups"
        Me.pnlGoodsGroups.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.pnlGoodsGroups.SelectedRectangle = Nothing
        Me.pnlGoodsGroups.Size = New System.Drawing.Size(103, 468)
        Me.pnlGoodsGroups.TabIndex = 8
        '
        'pnlUp
        '
        Me.pnlUp.AutoSize = True
        Me.pnlUp.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlUp.BackColor = System.Drawing.SystemColors.Control
        Me.pnlUp.ColumnCount = 2
        Me.pnlUp.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnlUp.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnlUp.Controls.Add(Me.btnGroupsUp, 0, 0)
        Me.pnlUp.Controls.Add(Me.btnGroupsPageUp, 1, 0)
        Me.pnlUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlUp.Location = New System.Drawing.Point(3, 3)
        Me.pnlUp.Name = "pnlUp"
        Me.pnlUp.RowCount = 1
        Me.pnlUp.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlUp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 47.0!))
        Me.pnlUp.Size = New System.Drawing.Size(100, 47)
        Me.pnlUp.TabIndex = 13
        '
        'btnGroupsUp
        '
        Me.btnGroupsUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnGroupsUp.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnGroupsUp.IsComboButton = False
        Me.btnGroupsUp.Location = New System.Drawing.Point(3, 3)
        Me.btnGroupsUp.Name = "btnGroupsUp"
        Me.btnGroupsUp.Size = New System.Drawing.Size(44, 41)
        Me.btnGroupsUp.TabIndex = 9
        Me.btnGroupsUp.Text = "NOT TRANSLATED"
        Me.btnGroupsUp.UseVisualStyleBackColor = True
        '
        'btnGroupsPageUp
        '
        Me.btnGroupsPageUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnGroupsPageUp.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnGroupsPageUp.IsComboButton = False
        Me.btnGroupsPageUp.Location = New System.Drawing.Point(53, 3)
        Me.btnGroupsPageUp.Name = "btnGroupsPageUp"
        Me.btnGroupsPageUp.Size = New System.Drawing.Size(44, 41)
        Me.btnGroupsPageUp.TabIndex = 10
        Me.btnGroupsPageUp.Text = "NOT TRANSLATED"
        Me.btnGroupsPageUp.UseVisualStyleBackColor = True
        '
        'pnlGoods
        '
        Me.pnlGoods.AutoSize = True
        Me.pnlGoods.BackColor = System.Drawing.SystemColors.Control
        Me.pnlGoods.Brush = Nothing
        Me.pnlGoods.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGoods.Location = New System.Drawing.Point(106, 56)
        Me.pnlGoods.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.pnlGoods.Name = "pnlGoods"
        Me.pnlGoods.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.pnlGoods.SelectedRectangle = Nothing
        Me.pnlGoods.Size = New System.Drawing.Size(608, 468)
        Me.pnlGoods.TabIndex = 15
        '
        'pnlNavigation
        '
        Me.pnlNavigation.BackColor = System.Drawing.SystemColors.Control
        Me.pnlNavigation.ColumnCount = 4
        Me.pnlNavigation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 49.995!))
        Me.pnlNavigation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66833!))
        Me.pnlNavigation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66833!))
        Me.pnlNavigation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66833!))
        Me.pnlNavigation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.pnlNavigation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.pnlNavigation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.pnlNavigation.Controls.Add(Me.btnCodeSort, 1, 0)
        Me.pnlNavigation.Controls.Add(Me.btnNameSort, 2, 0)
        Me.pnlNavigation.Controls.Add(Me.btnPriceSort, 3, 0)
        Me.pnlNavigation.Controls.Add(Me.pnlNavigationPages, 0, 0)
        Me.pnlNavigation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlNavigation.Location = New System.Drawing.Point(106, 530)
        Me.pnlNavigation.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.pnlNavigation.Name = "pnlNavigation"
        Me.pnlNavigation.RowCount = 1
        Me.pnlNavigation.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnlNavigation.Size = New System.Drawing.Size(611, 47)
        Me.pnlNavigation.TabIndex = 16
        '
        'btnCodeSort
        '
        Me.btnCodeSort.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCodeSort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnCodeSort.IsComboButton = False
        Me.btnCodeSort.Location = New System.Drawing.Point(308, 3)
        Me.btnCodeSort.Name = "btnCodeSort"
        Me.btnCodeSort.Size = New System.Drawing.Size(95, 41)
        Me.btnCodeSort.TabIndex = 3
        Me.btnCodeSort.Text = "NOT TRANSLATED"
        Me.btnCodeSort.UseVisualStyleBackColor = True
        '
        'btnNameSort
        '
        Me.btnNameSort.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnNameSort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnNameSort.IsComboButton = False
        Me.btnNameSort.Location = New System.Drawing.Point(409, 3)
        Me.btnNameSort.Name = "btnNameSort"
        Me.btnNameSort.Size = New System.Drawing.Size(95, 41)
        Me.btnNameSort.TabIndex = 4
        Me.btnNameSort.Text = "NOT TRANSLATED"
        Me.btnNameSort.UseVisualStyleBackColor = True
        '
        'btnPriceSort
        '
        Me.btnPriceSort.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPriceSort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnPriceSort.IsComboButton = False
        Me.btnPriceSort.Location = New System.Drawing.Point(510, 3)
        Me.btnPriceSort.Name = "btnPriceSort"
        Me.btnPriceSort.Size = New System.Drawing.Size(98, 41)
        Me.btnPriceSort.TabIndex = 5
        Me.btnPriceSort.Text = "NOT TRANSLATED"
        Me.btnPriceSort.UseVisualStyleBackColor = True
        '
        'pnlNavigationPages
        '
        Me.pnlNavigationPages.BackColor = System.Drawing.SystemColors.Control
        Me.pnlNavigationPages.ColumnCount = 3
        Me.pnlNavigationPages.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnlNavigationPages.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlNavigationPages.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnlNavigationPages.Controls.Add(Me.btnPrevious, 0, 0)
        Me.pnlNavigationPages.Controls.Add(Me.btnNext, 2, 0)
        Me.pnlNavigationPages.Controls.Add(Me.tbNavigation, 1, 0)
        Me.pnlNavigationPages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlNavigationPages.Location = New System.Drawing.Point(0, 0)
        Me.pnlNavigationPages.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlNavigationPages.Name = "pnlNavigationPages"
        Me.pnlNavigationPages.RowCount = 1
        Me.pnlNavigationPages.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnlNavigationPages.Size = New System.Drawing.Size(305, 47)
        Me.pnlNavigationPages.TabIndex = 6
        '
        'btnPrevious
        '
        Me.btnPrevious.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPrevious.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnPrevious.IsComboButton = False
        Me.btnPrevious.Location = New System.Drawing.Point(3, 3)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(95, 41)
        Me.btnPrevious.TabIndex = 1
        Me.btnPrevious.Text = "NOT TRANSLATED"
        Me.btnPrevious.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnNext.IsComboButton = False
        Me.btnNext.Location = New System.Drawing.Point(207, 3)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(95, 41)
        Me.btnNext.TabIndex = 2
        Me.btnNext.Text = "NOT TRANSLATED"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'tbNavigation
        '
        Me.tbNavigation.Browse_Button = Nothing
        Me.tbNavigation.BrowseButton = False
        Me.tbNavigation.Cue = Nothing
        Me.tbNavigation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbNavigation.Enabled = False
        Me.tbNavigation.EnableEmpty = False
        Me.tbNavigation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbNavigation.IsOperational = False
        Me.tbNavigation.Location = New System.Drawing.Point(104, 3)
        Me.tbNavigation.Name = "tbNavigation"
        Me.tbNavigation.NumbersOnly = False
        Me.tbNavigation.Size = New System.Drawing.Size(97, 20)
        Me.tbNavigation.TabIndex = 0
        Me.tbNavigation.Text = "1/1"
        Me.tbNavigation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnlDown
        '
        Me.pnlDown.AutoSize = True
        Me.pnlDown.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlDown.BackColor = System.Drawing.SystemColors.Control
        Me.pnlDown.ColumnCount = 2
        Me.pnlDown.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnlDown.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnlDown.Controls.Add(Me.btnGroupsPageDown, 1, 0)
        Me.pnlDown.Controls.Add(Me.btnGroupsDown, 0, 0)
        Me.pnlDown.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDown.Location = New System.Drawing.Point(3, 530)
        Me.pnlDown.Name = "pnlDown"
        Me.pnlDown.RowCount = 1
        Me.pnlDown.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnlDown.Size = New System.Drawing.Size(100, 47)
        Me.pnlDown.TabIndex = 14
        '
        'btnGroupsPageDown
        '
        Me.btnGroupsPageDown.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnGroupsPageDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnGroupsPageDown.IsComboButton = False
        Me.btnGroupsPageDown.Location = New System.Drawing.Point(53, 3)
        Me.btnGroupsPageDown.Name = "btnGroupsPageDown"
        Me.btnGroupsPageDown.Size = New System.Drawing.Size(44, 41)
        Me.btnGroupsPageDown.TabIndex = 11
        Me.btnGroupsPageDown.Text = "NOT TRANSLATED"
        Me.btnGroupsPageDown.UseVisualStyleBackColor = True
        '
        'btnGroupsDown
        '
        Me.btnGroupsDown.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnGroupsDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnGroupsDown.IsComboButton = False
        Me.btnGroupsDown.Location = New System.Drawing.Point(3, 3)
        Me.btnGroupsDown.Name = "btnGroupsDown"
        Me.btnGroupsDown.Size = New System.Drawing.Size(44, 41)
        Me.btnGroupsDown.TabIndex = 12
        Me.btnGroupsDown.Text = "NOT TRANSLATED"
        Me.btnGroupsDown.UseVisualStyleBackColor = True
        '
        'pnlCaption
        '
        Me.pnlCaption.BackColor = System.Drawing.SystemColors.Control
        Me.pnlCaption.Controls.Add(Me.lblUSNTS)
        Me.pnlCaption.Controls.Add(Me.tbNomenclaturesFilter)
        Me.pnlCaption.Controls.Add(Me.lblMode)
        Me.pnlCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCaption.Location = New System.Drawing.Point(109, 3)
        Me.pnlCaption.Name = "pnlCaption"
        Me.pnlCaption.Size = New System.Drawing.Size(605, 47)
        Me.pnlCaption.TabIndex = 17
        '
        'lblUSNTS
        '
        Me.lblUSNTS.AutoSize = True
        Me.lblUSNTS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblUSNTS.Location = New System.Drawing.Point(17, 17)
        Me.lblUSNTS.Name = "lblUSNTS"
        Me.lblUSNTS.Size = New System.Drawing.Size(145, 16)
        Me.lblUSNTS.TabIndex = 23
        Me.lblUSNTS.Text = "NOT TRANSLATED"
        Me.lblUSNTS.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbNomenclaturesFilter
        '
        Me.tbNomenclaturesFilter.Browse_Button = Nothing
        Me.tbNomenclaturesFilter.BrowseButton = False
        Me.tbNomenclaturesFilter.Cue = "Search"
        Me.tbNomenclaturesFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbNomenclaturesFilter.EnableEmpty = False
        Me.tbNomenclaturesFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic)
        Me.tbNomenclaturesFilter.IsOperational = False
        Me.tbNomenclaturesFilter.Location = New System.Drawing.Point(0, 0)
        Me.tbNomenclaturesFilter.Margin = New System.Windows.Forms.Padding(6)
        Me.tbNomenclaturesFilter.Name = "tbNomenclaturesFilter"
        Me.tbNomenclaturesFilter.NumbersOnly = False
        Me.tbNomenclaturesFilter.Size = New System.Drawing.Size(315, 20)
        Me.tbNomenclaturesFilter.TabIndex = 22
        Me.tbNomenclaturesFilter.Visible = False
        '
        'lblMode
        '
        Me.lblMode.AutoSize = True
        Me.lblMode.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblMode.Location = New System.Drawing.Point(315, 0)
        Me.lblMode.Margin = New System.Windows.Forms.Padding(0)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(290, 33)
        Me.lblMode.TabIndex = 21
        Me.lblMode.Text = "NOT TRANSLATED"
        Me.lblMode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'splLeftRight
        '
        Me.splLeftRight.BackColor = System.Drawing.SystemColors.Control
        Me.splLeftRight.Location = New System.Drawing.Point(240, 0)
        Me.splLeftRight.Name = "splLeftRight"
        Me.splLeftRight.Size = New System.Drawing.Size(3, 600)
        Me.splLeftRight.TabIndex = 100
        Me.splLeftRight.TabStop = False
        '
        'pnlLeft
        '
        Me.pnlLeft.BackColor = System.Drawing.SystemColors.Control
        Me.pnlLeft.ColumnCount = 1
        Me.pnlLeft.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnlLeft.Controls.Add(Me.pnlTop, 0, 0)
        Me.pnlLeft.Controls.Add(Me.pnlPayments, 0, 1)
        Me.pnlLeft.Controls.Add(Me.pnlCommon, 0, 2)
        Me.pnlLeft.Controls.Add(Me.pnlOKCancel, 0, 5)
        Me.pnlLeft.Controls.Add(Me.pnlNumPad, 0, 6)
        Me.pnlLeft.Controls.Add(Me.pnlCollapsed, 0, 7)
        Me.pnlLeft.Controls.Add(Me.pnlNote, 0, 3)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.RowCount = 8
        Me.pnlLeft.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlLeft.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlLeft.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlLeft.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnlLeft.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlLeft.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlLeft.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlLeft.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlLeft.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.pnlLeft.Size = New System.Drawing.Size(240, 600)
        Me.pnlLeft.TabIndex = 31
        '
        'pnlTop
        '
        Me.pnlTop.AutoSize = True
        Me.pnlTop.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTop.ColumnCount = 4
        Me.pnlTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnlTop.Controls.Add(Me.btnExit, 0, 0)
        Me.pnlTop.Controls.Add(Me.btnUser, 1, 0)
        Me.pnlTop.Controls.Add(Me.btnSettings, 2, 0)
        Me.pnlTop.Controls.Add(Me.btnPartner, 3, 0)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.RowCount = 1
        Me.pnlTop.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnlTop.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 64.0!))
        Me.pnlTop.Size = New System.Drawing.Size(240, 64)
        Me.pnlTop.TabIndex = 35
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.SystemColors.Control
        Me.btnExit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnExit.Image = CType(resources.GetObject("btnExit.Image"), System.Drawing.Image)
        Me.btnExit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnExit.IsComboButton = False
        Me.btnExit.Location = New System.Drawing.Point(3, 3)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(52, 58)
        Me.btnExit.TabIndex = 99
        Me.btnExit.Text = "NOT TRANSLATED"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnUser
        '
        Me.btnUser.BackColor = System.Drawing.SystemColors.Control
        Me.btnUser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnUser.Image = CType(resources.GetObject("btnUser.Image"), System.Drawing.Image)
        Me.btnUser.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnUser.IsComboButton = False
        Me.btnUser.Location = New System.Drawing.Point(61, 3)
        Me.btnUser.Name = "btnUser"
        Me.btnUser.Size = New System.Drawing.Size(52, 58)
        Me.btnUser.TabIndex = 98
        Me.btnUser.Text = "NOT TRANSLATED"
        Me.btnUser.UseVisualStyleBackColor = True
        '
        'btnSettings
        '
        Me.btnSettings.BackColor = System.Drawing.SystemColors.Control
        Me.btnSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnSettings.Image = CType(resources.GetObject("btnSettings.Image"), System.Drawing.Image)
        Me.btnSettings.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSettings.IsComboButton = False
        Me.btnSettings.Location = New System.Drawing.Point(119, 3)
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Size = New System.Drawing.Size(52, 58)
        Me.btnSettings.TabIndex = 98
        Me.btnSettings.Text = "NOT TRANSLATED"
        Me.btnSettings.UseVisualStyleBackColor = True
        '
        'btnPartner
        '
        Me.btnPartner.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPartner.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnPartner.IsComboButton = False
        Me.btnPartner.Location = New System.Drawing.Point(177, 3)
        Me.btnPartner.Name = "btnPartner"
        Me.btnPartner.Size = New System.Drawing.Size(60, 58)
        Me.btnPartner.TabIndex = 32
        Me.btnPartner.Text = "NOT TRANSLATED"
        Me.btnPartner.UseVisualStyleBackColor = True
        '
        'pnlPayments
        '
        Me.pnlPayments.AutoSize = True
        Me.pnlPayments.BackColor = System.Drawing.SystemColors.Control
        Me.pnlPayments.ColumnCount = 4
        Me.pnlPayments.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.pnlPayments.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.pnlPayments.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.pnlPayments.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.pnlPayments.Controls.Add(Me.btnPaymentOthers, 3, 0)
        Me.pnlPayments.Controls.Add(Me.btnPaymentCash, 0, 0)
        Me.pnlPayments.Controls.Add(Me.btnPaymentCard, 1, 0)
        Me.pnlPayments.Controls.Add(Me.btnPaymentCombined, 2, 0)
        Me.pnlPayments.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPayments.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.pnlPayments.Location = New System.Drawing.Point(0, 64)
        Me.pnlPayments.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlPayments.Name = "pnlPayments"
        Me.pnlPayments.RowCount = 1
        Me.pnlPayments.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlPayments.Size = New System.Drawing.Size(240, 42)
        Me.pnlPayments.TabIndex = 34
        '
        'btnPaymentOthers
        '
        Me.btnPaymentOthers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPaymentOthers.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnPaymentOthers.IsComboButton = False
        Me.btnPaymentOthers.Location = New System.Drawing.Point(183, 3)
        Me.btnPaymentOthers.Name = "btnPaymentOthers"
        Me.btnPaymentOthers.Size = New System.Drawing.Size(54, 36)
        Me.btnPaymentOthers.TabIndex = 13
        Me.btnPaymentOthers.Text = "NOT TRANSLATED"
        Me.btnPaymentOthers.UseVisualStyleBackColor = True
        '
        'btnPaymentCash
        '
        Me.btnPaymentCash.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPaymentCash.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnPaymentCash.IsComboButton = False
        Me.btnPaymentCash.Location = New System.Drawing.Point(3, 3)
        Me.btnPaymentCash.Name = "btnPaymentCash"
        Me.btnPaymentCash.Size = New System.Drawing.Size(54, 36)
        Me.btnPaymentCash.TabIndex = 17
        Me.btnPaymentCash.Text = "NOT TRANSLATED"
        Me.btnPaymentCash.UseVisualStyleBackColor = True
        '
        'btnPaymentCard
        '
        Me.btnPaymentCard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPaymentCard.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnPaymentCard.IsComboButton = False
        Me.btnPaymentCard.Location = New System.Drawing.Point(63, 3)
        Me.btnPaymentCard.Name = "btnPaymentCard"
        Me.btnPaymentCard.Size = New System.Drawing.Size(54, 36)
        Me.btnPaymentCard.TabIndex = 18
        Me.btnPaymentCard.Text = "NOT TRANSLATED"
        Me.btnPaymentCard.UseVisualStyleBackColor = True
        '
        'btnPaymentCombined
        '
        Me.btnPaymentCombined.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPaymentCombined.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnPaymentCombined.IsComboButton = False
        Me.btnPaymentCombined.Location = New System.Drawing.Point(123, 3)
        Me.btnPaymentCombined.Name = "btnPaymentCombined"
        Me.btnPaymentCombined.Size = New System.Drawing.Size(54, 36)
        Me.btnPaymentCombined.TabIndex = 16
        Me.btnPaymentCombined.Text = "NOT TRANSLATED"
        Me.btnPaymentCombined.UseVisualStyleBackColor = True
        '
        'pnlCommon
        '
        Me.pnlCommon.AutoSize = True
        Me.pnlCommon.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlCommon.BackColor = System.Drawing.SystemColors.Control
        Me.pnlCommon.ColumnCount = 1
        Me.pnlCommon.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnlCommon.Controls.Add(Me.lblTSTotal, 0, 0)
        Me.pnlCommon.Controls.Add(Me.lblPasswordChange, 0, 3)
        Me.pnlCommon.Controls.Add(Me.tbPassword, 0, 4)
        Me.pnlCommon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCommon.Location = New System.Drawing.Point(0, 106)
        Me.pnlCommon.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlCommon.Name = "pnlCommon"
        Me.pnlCommon.RowCount = 5
        Me.pnlCommon.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlCommon.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlCommon.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlCommon.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlCommon.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlCommon.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.pnlCommon.Size = New System.Drawing.Size(240, 158)
        Me.pnlCommon.TabIndex = 36
        '
        'lblTSTotal
        '
        Me.lblTSTotal.AutoSize = True
        Me.lblTSTotal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTSTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblTSTotal.Location = New System.Drawing.Point(3, 0)
        Me.lblTSTotal.Name = "lblTSTotal"
        Me.lblTSTotal.Size = New System.Drawing.Size(234, 66)
        Me.lblTSTotal.TabIndex = 32
        Me.lblTSTotal.Text = "NOT TRANSLATED"
        Me.lblTSTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPasswordChange
        '
        Me.lblPasswordChange.AutoSize = True
        Me.lblPasswordChange.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPasswordChange.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblPasswordChange.Location = New System.Drawing.Point(3, 66)
        Me.lblPasswordChange.Name = "lblPasswordChange"
        Me.lblPasswordChange.Size = New System.Drawing.Size(234, 66)
        Me.lblPasswordChange.TabIndex = 33
        Me.lblPasswordChange.Text = "NOT TRANSLATED"
        Me.lblPasswordChange.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblPasswordChange.Visible = False
        '
        'pnlNumPad
        '
        Me.pnlNumPad.AutoSize = True
        Me.pnlNumPad.BackColor = System.Drawing.SystemColors.Control
        Me.pnlNumPad.ColumnCount = 5
        Me.pnlNumPad.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlNumPad.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlNumPad.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlNumPad.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlNumPad.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlNumPad.Controls.Add(Me.btnCollapse, 4, 0)
        Me.pnlNumPad.Controls.Add(Me.btnClear, 4, 1)
        Me.pnlNumPad.Controls.Add(Me.btnDigit9, 2, 0)
        Me.pnlNumPad.Controls.Add(Me.btnDigit8, 1, 0)
        Me.pnlNumPad.Controls.Add(Me.btnDigit7, 0, 0)
        Me.pnlNumPad.Controls.Add(Me.btnDigit6, 2, 1)
        Me.pnlNumPad.Controls.Add(Me.btnDigit5, 1, 1)
        Me.pnlNumPad.Controls.Add(Me.btnDigit4, 0, 1)
        Me.pnlNumPad.Controls.Add(Me.btnDigit3, 2, 2)
        Me.pnlNumPad.Controls.Add(Me.btnDigit2, 1, 2)
        Me.pnlNumPad.Controls.Add(Me.btnDigit1, 0, 2)
        Me.pnlNumPad.Controls.Add(Me.btnEnter, 4, 2)
        Me.pnlNumPad.Controls.Add(Me.btnDigitDot, 3, 2)
        Me.pnlNumPad.Controls.Add(Me.btnDigit0, 3, 1)
        Me.pnlNumPad.Controls.Add(Me.btnBackspace, 3, 0)
        Me.pnlNumPad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlNumPad.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.pnlNumPad.Location = New System.Drawing.Point(0, 462)
        Me.pnlNumPad.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlNumPad.Name = "pnlNumPad"
        Me.pnlNumPad.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlNumPad.RowCount = 3
        Me.pnlNumPad.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.pnlNumPad.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.pnlNumPad.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.pnlNumPad.Size = New System.Drawing.Size(240, 132)
        Me.pnlNumPad.TabIndex = 31
        '
        'btnCollapse
        '
        Me.btnCollapse.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnCollapse.IsComboButton = False
        Me.btnCollapse.Location = New System.Drawing.Point(190, 6)
        Me.btnCollapse.Name = "btnCollapse"
        Me.btnCollapse.Size = New System.Drawing.Size(36, 35)
        Me.btnCollapse.TabIndex = 10
        Me.btnCollapse.Text = "NOT TRANSLATED"
        Me.btnCollapse.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnClear.IsComboButton = False
        Me.btnClear.Location = New System.Drawing.Point(190, 48)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(36, 35)
        Me.btnClear.TabIndex = 16
        Me.btnClear.Text = "NOT TRANSLATED"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnDigit9
        '
        Me.btnDigit9.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnDigit9.IsComboButton = False
        Me.btnDigit9.Location = New System.Drawing.Point(98, 6)
        Me.btnDigit9.Name = "btnDigit9"
        Me.btnDigit9.Size = New System.Drawing.Size(36, 35)
        Me.btnDigit9.TabIndex = 2
        Me.btnDigit9.Text = "NOT TRANSLATED"
        Me.btnDigit9.UseVisualStyleBackColor = True
        '
        'btnDigit8
        '
        Me.btnDigit8.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnDigit8.IsComboButton = False
        Me.btnDigit8.Location = New System.Drawing.Point(52, 6)
        Me.btnDigit8.Name = "btnDigit8"
        Me.btnDigit8.Size = New System.Drawing.Size(36, 35)
        Me.btnDigit8.TabIndex = 1
        Me.btnDigit8.Text = "NOT TRANSLATED"
        Me.btnDigit8.UseVisualStyleBackColor = True
        '
        'btnDigit7
        '
        Me.btnDigit7.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnDigit7.IsComboButton = False
        Me.btnDigit7.Location = New System.Drawing.Point(6, 6)
        Me.btnDigit7.Name = "btnDigit7"
        Me.btnDigit7.Size = New System.Drawing.Size(36, 35)
        Me.btnDigit7.TabIndex = 0
        Me.btnDigit7.Text = "NOT TRANSLATED"
        Me.btnDigit7.UseVisualStyleBackColor = True
        '
        'btnDigit6
        '
        Me.btnDigit6.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnDigit6.IsComboButton = False
        Me.btnDigit6.Location = New System.Drawing.Point(98, 48)
        Me.btnDigit6.Name = "btnDigit6"
        Me.btnDigit6.Size = New System.Drawing.Size(36, 35)
        Me.btnDigit6.TabIndex = 3
        Me.btnDigit6.Text = "NOT TRANSLATED"
        Me.btnDigit6.UseVisualStyleBackColor = True
        '
        'btnDigit5
        '
        Me.btnDigit5.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnDigit5.IsComboButton = False
        Me.btnDigit5.Location = New System.Drawing.Point(52, 48)
        Me.btnDigit5.Name = "btnDigit5"
        Me.btnDigit5.Size = New System.Drawing.Size(36, 35)
        Me.btnDigit5.TabIndex = 4
        Me.btnDigit5.Text = "NOT TRANSLATED"
        Me.btnDigit5.UseVisualStyleBackColor = True
        '
        'btnDigit4
        '
        Me.btnDigit4.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnDigit4.IsComboButton = False
        Me.btnDigit4.Location = New System.Drawing.Point(6, 48)
        Me.btnDigit4.Name = "btnDigit4"
        Me.btnDigit4.Size = New System.Drawing.Size(36, 35)
        Me.btnDigit4.TabIndex = 5
        Me.btnDigit4.Text = "NOT TRANSLATED"
        Me.btnDigit4.UseVisualStyleBackColor = True
        '
        'btnDigit3
        '
        Me.btnDigit3.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnDigit3.IsComboButton = False
        Me.btnDigit3.Location = New System.Drawing.Point(98, 90)
        Me.btnDigit3.Name = "btnDigit3"
        Me.btnDigit3.Size = New System.Drawing.Size(36, 36)
        Me.btnDigit3.TabIndex = 6
        Me.btnDigit3.Text = "NOT TRANSLATED"
        Me.btnDigit3.UseVisualStyleBackColor = True
        '
        'btnDigit2
        '
        Me.btnDigit2.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnDigit2.IsComboButton = False
        Me.btnDigit2.Location = New System.Drawing.Point(52, 90)
        Me.btnDigit2.Name = "btnDigit2"
        Me.btnDigit2.Size = New System.Drawing.Size(36, 36)
        Me.btnDigit2.TabIndex = 7
        Me.btnDigit2.Text = "NOT TRANSLATED"
        Me.btnDigit2.UseVisualStyleBackColor = True
        '
        'btnDigit1
        '
        Me.btnDigit1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnDigit1.IsComboButton = False
        Me.btnDigit1.Location = New System.Drawing.Point(6, 90)
        Me.btnDigit1.Name = "btnDigit1"
        Me.btnDigit1.Size = New System.Drawing.Size(36, 36)
        Me.btnDigit1.TabIndex = 8
        Me.btnDigit1.Text = "NOT TRANSLATED"
        Me.btnDigit1.UseVisualStyleBackColor = True
        '
        'btnEnter
        '
        Me.btnEnter.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnEnter.IsComboButton = False
        Me.btnEnter.Location = New System.Drawing.Point(190, 90)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(36, 36)
        Me.btnEnter.TabIndex = 15
        Me.btnEnter.Text = "NOT TRANSLATED"
        Me.btnEnter.UseVisualStyleBackColor = True
        '
        'btnDigitDot
        '
        Me.btnDigitDot.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnDigitDot.IsComboButton = False
        Me.btnDigitDot.Location = New System.Drawing.Point(144, 90)
        Me.btnDigitDot.Name = "btnDigitDot"
        Me.btnDigitDot.Size = New System.Drawing.Size(36, 36)
        Me.btnDigitDot.TabIndex = 11
        Me.btnDigitDot.Text = "NOT TRANSLATED"
        Me.btnDigitDot.UseVisualStyleBackColor = True
        '
        'btnDigit0
        '
        Me.btnDigit0.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnDigit0.IsComboButton = False
        Me.btnDigit0.Location = New System.Drawing.Point(144, 48)
        Me.btnDigit0.Name = "btnDigit0"
        Me.btnDigit0.Size = New System.Drawing.Size(36, 35)
        Me.btnDigit0.TabIndex = 9
        Me.btnDigit0.Text = "NOT TRANSLATED"
        Me.btnDigit0.UseVisualStyleBackColor = True
        '
        'btnBackspace
        '
        Me.btnBackspace.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnBackspace.IsComboButton = False
        Me.btnBackspace.Location = New System.Drawing.Point(144, 6)
        Me.btnBackspace.Name = "btnBackspace"
        Me.btnBackspace.Size = New System.Drawing.Size(36, 35)
        Me.btnBackspace.TabIndex = 12
        Me.btnBackspace.Text = "NOT TRANSLATED"
        Me.btnBackspace.UseVisualStyleBackColor = True
        '
        'pnlCollapsed
        '
        Me.pnlCollapsed.AutoSize = True
        Me.pnlCollapsed.BackColor = System.Drawing.SystemColors.Control
        Me.pnlCollapsed.ColumnCount = 5
        Me.pnlCollapsed.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlCollapsed.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlCollapsed.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlCollapsed.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlCollapsed.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlCollapsed.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCollapsed.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.pnlCollapsed.Location = New System.Drawing.Point(0, 594)
        Me.pnlCollapsed.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlCollapsed.Name = "pnlCollapsed"
        Me.pnlCollapsed.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlCollapsed.RowCount = 1
        Me.pnlCollapsed.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlCollapsed.Size = New System.Drawing.Size(240, 6)
        Me.pnlCollapsed.TabIndex = 37
        Me.pnlCollapsed.Visible = False
        '
        'pnlNote
        '
        Me.pnlNote.BackColor = System.Drawing.SystemColors.Control
        Me.pnlNote.ColumnCount = 2
        Me.pnlNote.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlNote.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnlNote.Controls.Add(Me.lblNote, 0, 0)
        Me.pnlNote.Controls.Add(Me.tbNote, 0, 2)
        Me.pnlNote.Controls.Add(Me.lblEmail, 0, 3)
        Me.pnlNote.Controls.Add(Me.lblPhone, 0, 4)
        Me.pnlNote.Controls.Add(Me.tbEmail, 1, 3)
        Me.pnlNote.Controls.Add(Me.tbPhone, 1, 4)
        Me.pnlNote.Controls.Add(Me.pnlVATLabel, 0, 3)
        Me.pnlNote.Controls.Add(Me.tbVATNumber, 1, 3)
        Me.pnlNote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlNote.Location = New System.Drawing.Point(3, 267)
        Me.pnlNote.Name = "pnlNote"
        Me.pnlNote.RowCount = 7
        Me.pnlNote.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlNote.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlNote.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnlNote.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlNote.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlNote.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.pnlNote.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.pnlNote.Size = New System.Drawing.Size(234, 126)
        Me.pnlNote.TabIndex = 38
        Me.pnlNote.Visible = False
        '
        'lblNote
        '
        Me.lblNote.AutoSize = True
        Me.pnlNote.SetColumnSpan(Me.lblNote, 2)
        Me.lblNote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNote.Location = New System.Drawing.Point(3, 0)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(228, 13)
        Me.lblNote.TabIndex = 1
        Me.lblNote.Text = "NOT TRANSLATED"
        Me.lblNote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbNote
        '
        Me.tbNote.Browse_Button = Nothing
        Me.tbNote.BrowseButton = False
        Me.pnlNote.SetColumnSpan(Me.tbNote, 2)
        Me.tbNote.Cue = Nothing
        Me.tbNote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbNote.EnableEmpty = False
        Me.tbNote.IsOperational = False
        Me.tbNote.Location = New System.Drawing.Point(3, 16)
        Me.tbNote.MaxLength = 255
        Me.tbNote.Multiline = True
        Me.tbNote.Name = "tbNote"
        Me.tbNote.NumbersOnly = False
        Me.tbNote.Size = New System.Drawing.Size(228, 1)
        Me.tbNote.TabIndex = 0
        '
        'lblEmail
        '
        Me.lblEmail.AutoSize = True
        Me.lblEmail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblEmail.Location = New System.Drawing.Point(120, 18)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(111, 36)
        Me.lblEmail.TabIndex = 2
        Me.lblEmail.Text = "E-mail"
        Me.lblEmail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblEmail.Visible = False
        '
        'lblPhone
        '
        Me.lblPhone.AutoSize = True
        Me.lblPhone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPhone.Location = New System.Drawing.Point(3, 80)
        Me.lblPhone.Name = "lblPhone"
        Me.lblPhone.Size = New System.Drawing.Size(111, 26)
        Me.lblPhone.TabIndex = 3
        Me.lblPhone.Text = "Телефон"
        Me.lblPhone.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblPhone.Visible = False
        '
        'tbEmail
        '
        Me.tbEmail.Browse_Button = Nothing
        Me.tbEmail.BrowseButton = False
        Me.tbEmail.Cue = Nothing
        Me.tbEmail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbEmail.EnableEmpty = False
        Me.EmailErrorProvider.SetIconAlignment(Me.tbEmail, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
        Me.EmailErrorProvider.SetIconPadding(Me.tbEmail, 3)
        Me.tbEmail.IsOperational = False
        Me.tbEmail.Location = New System.Drawing.Point(19, 57)
        Me.tbEmail.Margin = New System.Windows.Forms.Padding(19, 3, 3, 3)
        Me.tbEmail.MaxLength = 255
        Me.tbEmail.Name = "tbEmail"
        Me.tbEmail.NumbersOnly = False
        Me.tbEmail.Size = New System.Drawing.Size(95, 20)
        Me.tbEmail.TabIndex = 5
        Me.tbEmail.Visible = False
        '
        'tbPhone
        '
        Me.tbPhone.Browse_Button = Nothing
        Me.tbPhone.BrowseButton = False
        Me.tbPhone.Cue = Nothing
        Me.tbPhone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbPhone.EnableEmpty = False
        Me.PhoneErrorProvider.SetIconAlignment(Me.tbPhone, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
        Me.PhoneErrorProvider.SetIconPadding(Me.tbPhone, 3)
        Me.tbPhone.IsOperational = False
        Me.tbPhone.Location = New System.Drawing.Point(136, 83)
        Me.tbPhone.Margin = New System.Windows.Forms.Padding(19, 3, 3, 3)
        Me.tbPhone.MaxLength = 255
        Me.tbPhone.Name = "tbPhone"
        Me.tbPhone.NumbersOnly = False
        Me.tbPhone.Size = New System.Drawing.Size(95, 20)
        Me.tbPhone.TabIndex = 6
        Me.tbPhone.Visible = False
        '
        'pnlVATLabel
        '
        Me.pnlVATLabel.AutoSize = True
        Me.pnlVATLabel.Controls.Add(Me.chbVATNumber)
        Me.pnlVATLabel.Controls.Add(Me.lblVATNumber)
        Me.pnlVATLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlVATLabel.Location = New System.Drawing.Point(3, 21)
        Me.pnlVATLabel.Name = "pnlVATLabel"
        Me.pnlVATLabel.Size = New System.Drawing.Size(111, 30)
        Me.pnlVATLabel.TabIndex = 40
        '
        'chbVATNumber
        '
        Me.chbVATNumber.AutoSize = True
        Me.chbVATNumber.Checked = True
        Me.chbVATNumber.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbVATNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chbVATNumber.Location = New System.Drawing.Point(0, 0)
        Me.chbVATNumber.Name = "chbVATNumber"
        Me.chbVATNumber.Size = New System.Drawing.Size(111, 30)
        Me.chbVATNumber.TabIndex = 41
        Me.chbVATNumber.Text = "ДДС №"
        Me.chbVATNumber.UseVisualStyleBackColor = True
        '
        'lblVATNumber
        '
        Me.lblVATNumber.AutoSize = True
        Me.lblVATNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblVATNumber.Location = New System.Drawing.Point(0, 0)
        Me.lblVATNumber.Name = "lblVATNumber"
        Me.lblVATNumber.Size = New System.Drawing.Size(46, 13)
        Me.lblVATNumber.TabIndex = 4
        Me.lblVATNumber.Text = "ДДС №"
        Me.lblVATNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblVATNumber.Visible = False
        '
        'tbVATNumber
        '
        Me.tbVATNumber.Browse_Button = Nothing
        Me.tbVATNumber.BrowseButton = False
        Me.tbVATNumber.Cue = Nothing
        Me.tbVATNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbVATNumber.EnableEmpty = False
        Me.PhoneErrorProvider.SetIconAlignment(Me.tbVATNumber, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
        Me.PhoneErrorProvider.SetIconPadding(Me.tbVATNumber, 3)
        Me.tbVATNumber.IsOperational = False
        Me.tbVATNumber.Location = New System.Drawing.Point(136, 57)
        Me.tbVATNumber.Margin = New System.Windows.Forms.Padding(19, 3, 3, 3)
        Me.tbVATNumber.MaxLength = 255
        Me.tbVATNumber.Name = "tbVATNumber"
        Me.tbVATNumber.NumbersOnly = False
        Me.tbVATNumber.Size = New System.Drawing.Size(95, 20)
        Me.tbVATNumber.TabIndex = 7
        Me.tbVATNumber.Visible = False
        '
        'mnuNomenclatureContext
        '
        Me.mnuNomenclatureContext.Name = "mnuNomenclatureContext"
        Me.mnuNomenclatureContext.Size = New System.Drawing.Size(61, 4)
        '
        'mnuNomenclatureGroupContext
        '
        Me.mnuNomenclatureGroupContext.Name = "mnuNomenclatureGroupContext"
        Me.mnuNomenclatureGroupContext.Size = New System.Drawing.Size(61, 4)
        '
        'EmailErrorProvider
        '
        Me.EmailErrorProvider.ContainerControl = Me
        Me.EmailErrorProvider.Icon = CType(resources.GetObject("EmailErrorProvider.Icon"), System.Drawing.Icon)
        '
        'PhoneErrorProvider
        '
        Me.PhoneErrorProvider.ContainerControl = Me
        Me.PhoneErrorProvider.Icon = CType(resources.GetObject("PhoneErrorProvider.Icon"), System.Drawing.Icon)
        '
        'TouchScreenNewForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(960, 600)
        Me.Controls.Add(Me.pnlTouchScreen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.Name = "TouchScreenNewForm"
        Me.Controls.SetChildIndex(Me.pnlTouchScreen, 0)
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.pnlOKCancel.ResumeLayout(False)
        Me.pnlOKCancel.PerformLayout()
        Me.pnlSettings.ResumeLayout(False)
        CType(Me.dgViewSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTouchScreen.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.pnlRight.PerformLayout()
        Me.pnlUp.ResumeLayout(False)
        Me.pnlNavigation.ResumeLayout(False)
        Me.pnlNavigationPages.ResumeLayout(False)
        Me.pnlNavigationPages.PerformLayout()
        Me.pnlDown.ResumeLayout(False)
        Me.pnlCaption.ResumeLayout(False)
        Me.pnlCaption.PerformLayout()
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlLeft.PerformLayout()
        Me.pnlTop.ResumeLayout(False)
        Me.pnlPayments.ResumeLayout(False)
        Me.pnlCommon.ResumeLayout(False)
        Me.pnlCommon.PerformLayout()
        Me.pnlNumPad.ResumeLayout(False)
        Me.pnlNote.ResumeLayout(False)
        Me.pnlNote.PerformLayout()
        Me.pnlVATLabel.ResumeLayout(False)
        Me.pnlVATLabel.PerformLayout()
        CType(Me.EmailErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PhoneErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
