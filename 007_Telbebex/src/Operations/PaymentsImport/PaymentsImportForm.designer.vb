Namespace Operations.PaymentsImport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PaymentsImportForm
    Inherits Telbebex.Controls.MIForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PaymentsImportForm))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ImportWizard = New Telbebex.Controls.WizardControl()
        Me.pnlImportFile = New Telbebex.Controls.WizardPage()
        Me.tabControl = New Telbebex.Controls.MITabControl()
        Me.tbpImportFile = New System.Windows.Forms.TabPage()
        Me.lblChooseImportFile = New Telbebex.Controls.MILabel()
        Me.cmbObject = New Telbebex.Controls.MIComboBox()
        Me.btnBrowse = New Telbebex.Controls.MIButton()
        Me.lblObject = New Telbebex.Controls.MILabel()
        Me.tbImportFile = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblTopSeparator = New Telbebex.Controls.MILabel()
        Me.btnOpen = New Telbebex.Controls.MIButton()
        Me.cmbOperation = New Telbebex.Controls.MIComboBox()
        Me.lblImportFile = New Telbebex.Controls.MILabel()
        Me.lblOperation = New Telbebex.Controls.MILabel()
        Me.lblBankName = New Telbebex.Controls.MILabel()
        Me.cmbBankName = New Telbebex.Controls.MIComboBox()
        Me.tbpImportMelsatix = New System.Windows.Forms.TabPage()
        Me.btnMelsatixLoadBanks = New Telbebex.Controls.MIButton()
        Me.ccbBanks = New Telbebex.Controls.MICheckedComboBox()
        Me.lblUserHash = New Telbebex.Controls.MILabel()
        Me.btnMelsatixURL = New Telbebex.Controls.MIButton()
        Me.tbUserHash = New Telbebex.Controls.MITextBox(Me.components)
        Me.MiLabel2 = New Telbebex.Controls.MILabel()
        Me.MiLabel1 = New Telbebex.Controls.MILabel()
        Me.pnlPayments = New Telbebex.Controls.WizardPage()
        Me.lblLoadedPaymentsFromImportFile = New Telbebex.Controls.MILabel()
        Me.dgvPaymentsPreview = New Telbebex.Controls.MIDataGridViewOperations()
        Me.dgvImportPreview = New Telbebex.Controls.MIDataGridViewOperations()
        Me.lblSelectedPaymentsToImport = New Telbebex.Controls.MILabel()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.btnBack = New Telbebex.Controls.MIButton()
        Me.btnNext = New Telbebex.Controls.MIButton()
        Me.btnFinish = New Telbebex.Controls.MIButton()
        Me.ImportWizard.SuspendLayout()
        Me.pnlImportFile.SuspendLayout()
        Me.tabControl.SuspendLayout()
        Me.tbpImportFile.SuspendLayout()
        Me.tbpImportMelsatix.SuspendLayout()
        Me.pnlPayments.SuspendLayout()
        CType(Me.dgvPaymentsPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvImportPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImportWizard
        '
        Me.ImportWizard.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImportWizard.BackColor = System.Drawing.Color.White
        Me.ImportWizard.CompletedPageIcon = Global.Telbebex.My.Resources.Resources.BlueCheck
        Me.ImportWizard.Controls.Add(Me.pnlImportFile)
        Me.ImportWizard.Controls.Add(Me.pnlPayments)
        Me.ImportWizard.HeaderImage = CType(resources.GetObject("ImportWizard.HeaderImage"), System.Drawing.Image)
        Me.ImportWizard.Location = New System.Drawing.Point(0, 0)
        Me.ImportWizard.Name = "ImportWizard"
        Me.ImportWizard.Padding = New System.Windows.Forms.Padding(1)
        Me.ImportWizard.Pages = Nothing
        Me.ImportWizard.SelectedPage = Me.pnlImportFile
        Me.ImportWizard.SelectedPageIcon = Global.Telbebex.My.Resources.Resources.ArrowRight
        Me.ImportWizard.ShowHeader = True
        Me.ImportWizard.ShowPane = False
        Me.ImportWizard.ShowPaneSplitter = True
        Me.ImportWizard.Size = New System.Drawing.Size(454, 298)
        Me.ImportWizard.TabIndex = 12
        '
        'pnlImportFile
        '
        Me.pnlImportFile.Caption = "Избор на файл"
        Me.pnlImportFile.Controls.Add(Me.tabControl)
        Me.pnlImportFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlImportFile.Location = New System.Drawing.Point(1, 61)
        Me.pnlImportFile.Name = "pnlImportFile"
        Me.pnlImportFile.Size = New System.Drawing.Size(452, 236)
        Me.pnlImportFile.TabIndex = 0
        '
        'tabControl
        '
        Me.tabControl.Controls.Add(Me.tbpImportFile)
        Me.tabControl.Controls.Add(Me.tbpImportMelsatix)
        Me.tabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabControl.Location = New System.Drawing.Point(0, 0)
        Me.tabControl.Name = "tabControl"
        Me.tabControl.SelectedIndex = 0
        Me.tabControl.Size = New System.Drawing.Size(452, 236)
        Me.tabControl.TabIndex = 19
        '
        'tbpImportFile
        '
        Me.tbpImportFile.Controls.Add(Me.lblChooseImportFile)
        Me.tbpImportFile.Controls.Add(Me.cmbObject)
        Me.tbpImportFile.Controls.Add(Me.btnBrowse)
        Me.tbpImportFile.Controls.Add(Me.lblObject)
        Me.tbpImportFile.Controls.Add(Me.tbImportFile)
        Me.tbpImportFile.Controls.Add(Me.lblTopSeparator)
        Me.tbpImportFile.Controls.Add(Me.btnOpen)
        Me.tbpImportFile.Controls.Add(Me.cmbOperation)
        Me.tbpImportFile.Controls.Add(Me.lblImportFile)
        Me.tbpImportFile.Controls.Add(Me.lblOperation)
        Me.tbpImportFile.Controls.Add(Me.lblBankName)
        Me.tbpImportFile.Controls.Add(Me.cmbBankName)
        Me.tbpImportFile.Location = New System.Drawing.Point(4, 25)
        Me.tbpImportFile.Name = "tbpImportFile"
        Me.tbpImportFile.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpImportFile.Size = New System.Drawing.Size(444, 207)
        Me.tbpImportFile.TabIndex = 0
        Me.tbpImportFile.Text = "Импорт от файла"
        Me.tbpImportFile.UseVisualStyleBackColor = True
        '
        'lblChooseImportFile
        '
        Me.lblChooseImportFile.Location = New System.Drawing.Point(6, 3)
        Me.lblChooseImportFile.Name = "lblChooseImportFile"
        Me.lblChooseImportFile.Size = New System.Drawing.Size(433, 30)
        Me.lblChooseImportFile.TabIndex = 1
        Me.lblChooseImportFile.Text = "Изберете файл, който съдържа необходимите данни за импорт на банковите плащания"
        '
        'cmbObject
        '
        Me.cmbObject.BackColor = System.Drawing.SystemColors.Window
        Me.cmbObject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbObject.ItemHeight = 13
        Me.cmbObject.Location = New System.Drawing.Point(178, 146)
        Me.cmbObject.Name = "cmbObject"
        Me.cmbObject.Size = New System.Drawing.Size(228, 21)
        Me.cmbObject.TabIndex = 17
        '
        'btnBrowse
        '
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowse.IsComboButton = False
        Me.btnBrowse.Location = New System.Drawing.Point(35, 78)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowse.TabIndex = 4
        Me.btnBrowse.Text = "Избор..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'lblObject
        '
        Me.lblObject.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblObject.Location = New System.Drawing.Point(61, 148)
        Me.lblObject.Name = "lblObject"
        Me.lblObject.Size = New System.Drawing.Size(111, 16)
        Me.lblObject.TabIndex = 18
        Me.lblObject.Text = "Обект"
        '
        'tbImportFile
        '
        Me.tbImportFile.Browse_Button = Nothing
        Me.tbImportFile.BrowseButton = False
        Me.tbImportFile.Cue = Nothing
        Me.tbImportFile.EnableEmpty = False
        Me.tbImportFile.IsOperational = False
        Me.tbImportFile.Location = New System.Drawing.Point(35, 52)
        Me.tbImportFile.Name = "tbImportFile"
        Me.tbImportFile.NumbersOnly = False
        Me.tbImportFile.Size = New System.Drawing.Size(290, 20)
        Me.tbImportFile.TabIndex = 1
        '
        'lblTopSeparator
        '
        Me.lblTopSeparator.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTopSeparator.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTopSeparator.Location = New System.Drawing.Point(36, 109)
        Me.lblTopSeparator.Name = "lblTopSeparator"
        Me.lblTopSeparator.Size = New System.Drawing.Size(372, 2)
        Me.lblTopSeparator.TabIndex = 16
        Me.lblTopSeparator.Text = "--"
        '
        'btnOpen
        '
        Me.btnOpen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOpen.IsComboButton = False
        Me.btnOpen.Location = New System.Drawing.Point(331, 51)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(75, 23)
        Me.btnOpen.TabIndex = 2
        Me.btnOpen.Text = "Отваряне"
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'cmbOperation
        '
        Me.cmbOperation.BackColor = System.Drawing.SystemColors.Window
        Me.cmbOperation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOperation.ItemHeight = 13
        Me.cmbOperation.Location = New System.Drawing.Point(178, 173)
        Me.cmbOperation.Name = "cmbOperation"
        Me.cmbOperation.Size = New System.Drawing.Size(228, 21)
        Me.cmbOperation.TabIndex = 13
        '
        'lblImportFile
        '
        Me.lblImportFile.Location = New System.Drawing.Point(35, 33)
        Me.lblImportFile.Name = "lblImportFile"
        Me.lblImportFile.Size = New System.Drawing.Size(140, 16)
        Me.lblImportFile.TabIndex = 3
        Me.lblImportFile.Text = "Импортен файл"
        '
        'lblOperation
        '
        Me.lblOperation.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOperation.Location = New System.Drawing.Point(61, 176)
        Me.lblOperation.Name = "lblOperation"
        Me.lblOperation.Size = New System.Drawing.Size(111, 16)
        Me.lblOperation.TabIndex = 14
        Me.lblOperation.Text = "Операция"
        '
        'lblBankName
        '
        Me.lblBankName.Location = New System.Drawing.Point(61, 122)
        Me.lblBankName.Name = "lblBankName"
        Me.lblBankName.Size = New System.Drawing.Size(114, 16)
        Me.lblBankName.TabIndex = 3
        Me.lblBankName.Text = "Име на банка"
        '
        'cmbBankName
        '
        Me.cmbBankName.BackColor = System.Drawing.SystemColors.Window
        Me.cmbBankName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBankName.ItemHeight = 13
        Me.cmbBankName.Location = New System.Drawing.Point(178, 119)
        Me.cmbBankName.Name = "cmbBankName"
        Me.cmbBankName.Size = New System.Drawing.Size(228, 21)
        Me.cmbBankName.TabIndex = 6
        '
        'tbpImportMelsatix
        '
        Me.tbpImportMelsatix.Controls.Add(Me.btnMelsatixLoadBanks)
        Me.tbpImportMelsatix.Controls.Add(Me.ccbBanks)
        Me.tbpImportMelsatix.Controls.Add(Me.lblUserHash)
        Me.tbpImportMelsatix.Controls.Add(Me.btnMelsatixURL)
        Me.tbpImportMelsatix.Controls.Add(Me.tbUserHash)
        Me.tbpImportMelsatix.Controls.Add(Me.MiLabel2)
        Me.tbpImportMelsatix.Controls.Add(Me.MiLabel1)
        Me.tbpImportMelsatix.Location = New System.Drawing.Point(4, 25)
        Me.tbpImportMelsatix.Name = "tbpImportMelsatix"
        Me.tbpImportMelsatix.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpImportMelsatix.Size = New System.Drawing.Size(444, 267)
        Me.tbpImportMelsatix.TabIndex = 1
        Me.tbpImportMelsatix.Text = "Импорт от Melsatix"
        Me.tbpImportMelsatix.UseVisualStyleBackColor = True
        '
        'btnMelsatixLoadBanks
        '
        Me.btnMelsatixLoadBanks.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMelsatixLoadBanks.IsComboButton = False
        Me.btnMelsatixLoadBanks.Location = New System.Drawing.Point(362, 93)
        Me.btnMelsatixLoadBanks.Name = "btnMelsatixLoadBanks"
        Me.btnMelsatixLoadBanks.Size = New System.Drawing.Size(75, 23)
        Me.btnMelsatixLoadBanks.TabIndex = 12
        Me.btnMelsatixLoadBanks.Text = "Зареждане"
        '
        'ccbBanks
        '
        Me.ccbBanks.BackColor = System.Drawing.SystemColors.Window
        Me.ccbBanks.CheckOnClick = True
        Me.ccbBanks.DropDownHeight = 1
        Me.ccbBanks.Enabled = False
        Me.ccbBanks.FormattingEnabled = True
        Me.ccbBanks.IntegralHeight = False
        Me.ccbBanks.ItemHeight = 13
        Me.ccbBanks.Location = New System.Drawing.Point(10, 94)
        Me.ccbBanks.MaxDropDownItems = 5
        Me.ccbBanks.Name = "ccbBanks"
        Me.ccbBanks.Size = New System.Drawing.Size(346, 21)
        Me.ccbBanks.TabIndex = 11
        Me.ccbBanks.ValueSeparator = ", "
        '
        'lblUserHash
        '
        Me.lblUserHash.Location = New System.Drawing.Point(10, 75)
        Me.lblUserHash.Name = "lblUserHash"
        Me.lblUserHash.Size = New System.Drawing.Size(427, 16)
        Me.lblUserHash.TabIndex = 7
        Me.lblUserHash.Text = "Изберете IBAN за импорта на движения"
        '
        'btnMelsatixURL
        '
        Me.btnMelsatixURL.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMelsatixURL.IsComboButton = False
        Me.btnMelsatixURL.Location = New System.Drawing.Point(362, 48)
        Me.btnMelsatixURL.Name = "btnMelsatixURL"
        Me.btnMelsatixURL.Size = New System.Drawing.Size(75, 23)
        Me.btnMelsatixURL.TabIndex = 10
        Me.btnMelsatixURL.Text = "Регистрация"
        '
        'tbUserHash
        '
        Me.tbUserHash.Browse_Button = Nothing
        Me.tbUserHash.BrowseButton = False
        Me.tbUserHash.Cue = Nothing
        Me.tbUserHash.EnableEmpty = False
        Me.tbUserHash.IsOperational = False
        Me.tbUserHash.Location = New System.Drawing.Point(10, 50)
        Me.tbUserHash.Name = "tbUserHash"
        Me.tbUserHash.NumbersOnly = False
        Me.tbUserHash.Size = New System.Drawing.Size(346, 20)
        Me.tbUserHash.TabIndex = 4
        '
        'MiLabel2
        '
        Me.MiLabel2.Location = New System.Drawing.Point(10, 31)
        Me.MiLabel2.Name = "MiLabel2"
        Me.MiLabel2.Size = New System.Drawing.Size(427, 16)
        Me.MiLabel2.TabIndex = 5
        Me.MiLabel2.Text = "Индивидуален идентификатор"
        '
        'MiLabel1
        '
        Me.MiLabel1.Location = New System.Drawing.Point(6, 3)
        Me.MiLabel1.Name = "MiLabel1"
        Me.MiLabel1.Size = New System.Drawing.Size(433, 25)
        Me.MiLabel1.TabIndex = 2
        Me.MiLabel1.Text = "Попълнете данни за импорт на банковите плащания директно от банка"
        '
        'pnlPayments
        '
        Me.pnlPayments.Caption = "Плащания"
        Me.pnlPayments.Controls.Add(Me.lblLoadedPaymentsFromImportFile)
        Me.pnlPayments.Controls.Add(Me.dgvPaymentsPreview)
        Me.pnlPayments.Controls.Add(Me.dgvImportPreview)
        Me.pnlPayments.Controls.Add(Me.lblSelectedPaymentsToImport)
        Me.pnlPayments.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPayments.Location = New System.Drawing.Point(1, 61)
        Me.pnlPayments.Name = "pnlPayments"
        Me.pnlPayments.Size = New System.Drawing.Size(452, 236)
        Me.pnlPayments.TabIndex = 5
        '
        'lblLoadedPaymentsFromImportFile
        '
        Me.lblLoadedPaymentsFromImportFile.AutoSize = True
        Me.lblLoadedPaymentsFromImportFile.Location = New System.Drawing.Point(8, 6)
        Me.lblLoadedPaymentsFromImportFile.Name = "lblLoadedPaymentsFromImportFile"
        Me.lblLoadedPaymentsFromImportFile.Size = New System.Drawing.Size(211, 13)
        Me.lblLoadedPaymentsFromImportFile.TabIndex = 4
        Me.lblLoadedPaymentsFromImportFile.Text = "Заредени плащания от импортния файл"
        Me.lblLoadedPaymentsFromImportFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgvPaymentsPreview
        '
        Me.dgvPaymentsPreview.AllowNewRow = True
        Me.dgvPaymentsPreview.AllowUserToAddRows = False
        Me.dgvPaymentsPreview.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgvPaymentsPreview.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvPaymentsPreview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvPaymentsPreview.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvPaymentsPreview.BackgroundImageOpacity = 0.0!
        Me.dgvPaymentsPreview.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvPaymentsPreview.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvPaymentsPreview.EnableHeadersVisualStyles = False
        Me.dgvPaymentsPreview.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgvPaymentsPreview.HeaderContextMenu = Nothing
        Me.dgvPaymentsPreview.IsBackgroundImage = True
        Me.dgvPaymentsPreview.Location = New System.Drawing.Point(7, 25)
        Me.dgvPaymentsPreview.Name = "dgvPaymentsPreview"
        Me.dgvPaymentsPreview.RowHeadersWidth = 21
        Me.dgvPaymentsPreview.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvPaymentsPreview.RowTemplate.Height = 18
        Me.dgvPaymentsPreview.Size = New System.Drawing.Size(436, 109)
        Me.dgvPaymentsPreview.TabIndex = 3
        '
        'dgvImportPreview
        '
        Me.dgvImportPreview.AllowNewRow = True
        Me.dgvImportPreview.AllowUserToAddRows = False
        Me.dgvImportPreview.AllowUserToResizeRows = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgvImportPreview.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvImportPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvImportPreview.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvImportPreview.BackgroundImageOpacity = 0.0!
        Me.dgvImportPreview.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvImportPreview.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvImportPreview.EnableHeadersVisualStyles = False
        Me.dgvImportPreview.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgvImportPreview.HeaderContextMenu = Nothing
        Me.dgvImportPreview.IsBackgroundImage = True
        Me.dgvImportPreview.Location = New System.Drawing.Point(7, 157)
        Me.dgvImportPreview.Name = "dgvImportPreview"
        Me.dgvImportPreview.RowHeadersWidth = 21
        Me.dgvImportPreview.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvImportPreview.RowTemplate.Height = 18
        Me.dgvImportPreview.Size = New System.Drawing.Size(436, 76)
        Me.dgvImportPreview.TabIndex = 2
        '
        'lblSelectedPaymentsToImport
        '
        Me.lblSelectedPaymentsToImport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSelectedPaymentsToImport.AutoSize = True
        Me.lblSelectedPaymentsToImport.Location = New System.Drawing.Point(8, 138)
        Me.lblSelectedPaymentsToImport.Name = "lblSelectedPaymentsToImport"
        Me.lblSelectedPaymentsToImport.Size = New System.Drawing.Size(115, 13)
        Me.lblSelectedPaymentsToImport.TabIndex = 0
        Me.lblSelectedPaymentsToImport.Text = "Плащания за импорт"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(8, 311)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "NOT TRANSLATED"
        '
        'btnBack
        '
        Me.btnBack.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.IsComboButton = False
        Me.btnBack.Location = New System.Drawing.Point(146, 311)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(75, 23)
        Me.btnBack.TabIndex = 10
        Me.btnBack.Text = "NOT TRANSLATED"
        '
        'btnNext
        '
        Me.btnNext.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.IsComboButton = False
        Me.btnNext.Location = New System.Drawing.Point(230, 311)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 9
        Me.btnNext.Text = "NOT TRANSLATED"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnFinish
        '
        Me.btnFinish.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFinish.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFinish.IsComboButton = False
        Me.btnFinish.Location = New System.Drawing.Point(372, 311)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(75, 23)
        Me.btnFinish.TabIndex = 8
        Me.btnFinish.Text = "NOT TRANSLATED"
        Me.btnFinish.UseVisualStyleBackColor = True
        '
        'PaymentsImportForm
        '
        Me.AcceptButton = Me.btnFinish
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(454, 341)
        Me.Controls.Add(Me.ImportWizard)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnFinish)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PaymentsImportForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PaymentsImportForm"
        Me.ImportWizard.ResumeLayout(False)
        Me.pnlImportFile.ResumeLayout(False)
        Me.tabControl.ResumeLayout(False)
        Me.tbpImportFile.ResumeLayout(False)
        Me.tbpImportFile.PerformLayout()
        Me.tbpImportMelsatix.ResumeLayout(False)
        Me.tbpImportMelsatix.PerformLayout()
        Me.pnlPayments.ResumeLayout(False)
        Me.pnlPayments.PerformLayout()
        CType(Me.dgvPaymentsPreview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvImportPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImportWizard As Telbebex.Controls.WizardControl
    Friend WithEvents pnlPayments As Telbebex.Controls.WizardPage
    Friend WithEvents dgvImportPreview As Telbebex.Controls.MIDataGridViewOperations
    Friend WithEvents lblSelectedPaymentsToImport As Telbebex.Controls.MILabel
    Friend WithEvents pnlImportFile As Telbebex.Controls.WizardPage
    Friend WithEvents btnBrowse As Telbebex.Controls.MIButton
    Friend WithEvents lblImportFile As Telbebex.Controls.MILabel
    Friend WithEvents btnOpen As Telbebex.Controls.MIButton
    Friend WithEvents tbImportFile As Telbebex.Controls.MITextBox
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents btnBack As Telbebex.Controls.MIButton
    Friend WithEvents btnNext As Telbebex.Controls.MIButton
    Friend WithEvents btnFinish As Telbebex.Controls.MIButton
    Friend WithEvents cmbBankName As Telbebex.Controls.MIComboBox
    Friend WithEvents lblBankName As Telbebex.Controls.MILabel
    Friend WithEvents cmbOperation As Telbebex.Controls.MIComboBox
    Friend WithEvents lblOperation As Telbebex.Controls.MILabel
    Friend WithEvents dgvPaymentsPreview As Telbebex.Controls.MIDataGridViewOperations
    Friend WithEvents lblLoadedPaymentsFromImportFile As Telbebex.Controls.MILabel
    Friend WithEvents lblTopSeparator As Telbebex.Controls.MILabel
    Friend WithEvents cmbObject As Telbebex.Controls.MIComboBox
    Friend WithEvents lblObject As Telbebex.Controls.MILabel
    Friend WithEvents tabControl As Telbebex.Controls.MITabControl
    Friend WithEvents tbpImportFile As System.Windows.Forms.TabPage
    Friend WithEvents lblChooseImportFile As Telbebex.Controls.MILabel
    Friend WithEvents tbpImportMelsatix As System.Windows.Forms.TabPage
    Friend WithEvents lblUserHash As Telbebex.Controls.MILabel
    Friend WithEvents tbUserHash As Telbebex.Controls.MITextBox
    Friend WithEvents MiLabel2 As Telbebex.Controls.MILabel
    Friend WithEvents MiLabel1 As Telbebex.Controls.MILabel
    Friend WithEvents ccbBanks As Telbebex.Controls.MICheckedComboBox
    Friend WithEvents btnMelsatixURL As Telbebex.Controls.MIButton
    Friend WithEvents btnMelsatixLoadBanks As Telbebex.Controls.MIButton
End Class
End Namespace
