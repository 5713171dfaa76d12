Namespace WarehousePro
Partial Class ImportFromExcelForm
    Inherits Telbebex.Controls.MIForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportFromExcelForm))
        Me.pnlImportFile = New Telbebex.Controls.WizardPage
        Me.lblObjectFrom = New Telbebex.Controls.MILabel
        Me.lblTopSeparator = New Telbebex.Controls.MILabel
        Me.lblLine = New Telbebex.Controls.MILabel
        Me.cmbOperation = New Telbebex.Controls.MIComboBox
        Me.lblOperation = New Telbebex.Controls.MILabel
        Me.cmbUser = New Telbebex.Controls.MIComboBox
        Me.cmbObject = New Telbebex.Controls.MIComboBox
        Me.tbPartners = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblOperator = New Telbebex.Controls.MILabel
        Me.lblObject = New Telbebex.Controls.MILabel
        Me.lblPartner = New Telbebex.Controls.MILabel
        Me.btnBrowse = New Telbebex.Controls.MIButton
        Me.btnOpen = New Telbebex.Controls.MIButton
        Me.lblTitleImport = New Telbebex.Controls.MILabel
        Me.tbImportFile = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblImportFile = New Telbebex.Controls.MILabel
        Me.pnlParams = New Telbebex.Controls.WizardPage
        Me.dgParams = New Telbebex.Controls.MIDataGridViewOperations
        Me.chbPreview = New Telbebex.Controls.MICheckBox
        Me.chbAddNewItems = New Telbebex.Controls.MICheckBox
        Me.lblParamsInfo = New Telbebex.Controls.MILabel
        Me.btnFinish = New Telbebex.Controls.MIButton
        Me.btnBack = New Telbebex.Controls.MIButton
        Me.btnNext = New Telbebex.Controls.MIButton
        Me.btnCancel = New Telbebex.Controls.MIButton
        Me.pnlPreview = New Telbebex.Controls.WizardPage
        Me.lblTotalVAT = New Telbebex.Controls.MILabel
        Me.lblVATShort = New Telbebex.Controls.MILabel
        Me.lblTotal = New Telbebex.Controls.MILabel
        Me.lblUserPreview = New Telbebex.Controls.MILabel
        Me.lblObjectPreview = New Telbebex.Controls.MILabel
        Me.lblPartnerPreview = New Telbebex.Controls.MILabel
        Me.lblUserCaption = New Telbebex.Controls.MILabel
        Me.lblObjectCaption = New Telbebex.Controls.MILabel
        Me.lblPartnerCaption = New Telbebex.Controls.MILabel
        Me.dgPreview = New Telbebex.Controls.MIDataGridView
        Me.pnlFinish = New Telbebex.Controls.WizardPage
        Me.lblFinishInfo = New Telbebex.Controls.MILabel
        Me.ImportWizard = New Telbebex.Controls.WizardControl
        Me.cmbObjectFrom = New Telbebex.Controls.MIComboBox
        Me.pnlImportFile.SuspendLayout()
        Me.pnlParams.SuspendLayout()
        CType(Me.dgParams, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPreview.SuspendLayout()
        CType(Me.dgPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFinish.SuspendLayout()
        Me.ImportWizard.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlImportFile
        '
        Me.pnlImportFile.Caption = "Избор на файл"
        Me.pnlImportFile.Controls.Add(Me.lblObjectFrom)
        Me.pnlImportFile.Controls.Add(Me.lblTopSeparator)
        Me.pnlImportFile.Controls.Add(Me.lblLine)
        Me.pnlImportFile.Controls.Add(Me.cmbOperation)
        Me.pnlImportFile.Controls.Add(Me.lblOperation)
        Me.pnlImportFile.Controls.Add(Me.cmbUser)
        Me.pnlImportFile.Controls.Add(Me.cmbObjectFrom)
        Me.pnlImportFile.Controls.Add(Me.cmbObject)
        Me.pnlImportFile.Controls.Add(Me.tbPartners)
        Me.pnlImportFile.Controls.Add(Me.lblOperator)
        Me.pnlImportFile.Controls.Add(Me.lblObject)
        Me.pnlImportFile.Controls.Add(Me.lblPartner)
        Me.pnlImportFile.Controls.Add(Me.btnBrowse)
        Me.pnlImportFile.Controls.Add(Me.btnOpen)
        Me.pnlImportFile.Controls.Add(Me.lblTitleImport)
        Me.pnlImportFile.Controls.Add(Me.tbImportFile)
        Me.pnlImportFile.Controls.Add(Me.lblImportFile)
        Me.pnlImportFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlImportFile.Location = New System.Drawing.Point(181, 61)
        Me.pnlImportFile.Name = "pnlImportFile"
        Me.pnlImportFile.Size = New System.Drawing.Size(458, 418)
        Me.pnlImportFile.TabIndex = 2
        '
        'lblObjectFrom
        '
        Me.lblObjectFrom.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblObjectFrom.Location = New System.Drawing.Point(12, 254)
        Me.lblObjectFrom.Name = "lblObjectFrom"
        Me.lblObjectFrom.Size = New System.Drawing.Size(75, 16)
        Me.lblObjectFrom.TabIndex = 17
        Me.lblObjectFrom.Text = "От обект"
        Me.lblObjectFrom.Visible = False
        '
        'lblTopSeparator
        '
        Me.lblTopSeparator.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTopSeparator.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTopSeparator.Location = New System.Drawing.Point(0, 124)
        Me.lblTopSeparator.Name = "lblTopSeparator"
        Me.lblTopSeparator.Size = New System.Drawing.Size(450, 2)
        Me.lblTopSeparator.TabIndex = 15
        Me.lblTopSeparator.Text = "--"
        '
        'lblLine
        '
        Me.lblLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLine.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLine.Location = New System.Drawing.Point(0, 160)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(450, 2)
        Me.lblLine.TabIndex = 14
        Me.lblLine.Text = "NOT TRANSLATED"
        '
        'cmbOperation
        '
        Me.cmbOperation.BackColor = System.Drawing.Color.White
        Me.cmbOperation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOperation.ForeColor = System.Drawing.Color.Black
        Me.cmbOperation.ItemHeight = 13
        Me.cmbOperation.Location = New System.Drawing.Point(100, 134)
        Me.cmbOperation.Name = "cmbOperation"
        Me.cmbOperation.Size = New System.Drawing.Size(226, 21)
        Me.cmbOperation.TabIndex = 3
        '
        'lblOperation
        '
        Me.lblOperation.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOperation.Location = New System.Drawing.Point(9, 135)
        Me.lblOperation.Name = "lblOperation"
        Me.lblOperation.Size = New System.Drawing.Size(84, 16)
        Me.lblOperation.TabIndex = 12
        Me.lblOperation.Text = "Операция"
        '
        'cmbUser
        '
        Me.cmbUser.BackColor = System.Drawing.Color.White
        Me.cmbUser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUser.ForeColor = System.Drawing.Color.Black
        Me.cmbUser.ItemHeight = 13
        Me.cmbUser.Location = New System.Drawing.Point(100, 224)
        Me.cmbUser.Name = "cmbUser"
        Me.cmbUser.Size = New System.Drawing.Size(226, 21)
        Me.cmbUser.TabIndex = 6
        '
        'cmbObject
        '
        Me.cmbObject.BackColor = System.Drawing.Color.White
        Me.cmbObject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbObject.ForeColor = System.Drawing.Color.Black
        Me.cmbObject.ItemHeight = 13
        Me.cmbObject.Location = New System.Drawing.Point(100, 198)
        Me.cmbObject.Name = "cmbObject"
        Me.cmbObject.Size = New System.Drawing.Size(226, 21)
        Me.cmbObject.TabIndex = 5
        '
        'tbPartners
        '
        Me.tbPartners.BrowseButton = True
        Me.tbPartners.Cue = Nothing
        Me.tbPartners.EnableEmpty = False
        Me.tbPartners.IsOperational = False
        Me.tbPartners.Location = New System.Drawing.Point(100, 172)
        Me.tbPartners.MaxLength = 0
        Me.tbPartners.Name = "tbPartners"
        Me.tbPartners.NumbersOnly = False
        Me.tbPartners.Size = New System.Drawing.Size(226, 20)
        Me.tbPartners.TabIndex = 4
        '
        'lblOperator
        '
        Me.lblOperator.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOperator.Location = New System.Drawing.Point(9, 226)
        Me.lblOperator.Name = "lblOperator"
        Me.lblOperator.Size = New System.Drawing.Size(84, 16)
        Me.lblOperator.TabIndex = 8
        Me.lblOperator.Text = "Потребител"
        '
        'lblObject
        '
        Me.lblObject.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblObject.Location = New System.Drawing.Point(9, 200)
        Me.lblObject.Name = "lblObject"
        Me.lblObject.Size = New System.Drawing.Size(84, 16)
        Me.lblObject.TabIndex = 7
        Me.lblObject.Text = "Обект"
        '
        'lblPartner
        '
        Me.lblPartner.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPartner.Location = New System.Drawing.Point(9, 174)
        Me.lblPartner.Name = "lblPartner"
        Me.lblPartner.Size = New System.Drawing.Size(84, 16)
        Me.lblPartner.TabIndex = 6
        Me.lblPartner.Text = "Партньор"
        '
        'btnBrowse
        '
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowse.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnBrowse.IsComboButton = False
        Me.btnBrowse.Location = New System.Drawing.Point(12, 91)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Избор..."
        '
        'btnOpen
        '
        Me.btnOpen.Enabled = False
        Me.btnOpen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOpen.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOpen.IsComboButton = False
        Me.btnOpen.Location = New System.Drawing.Point(332, 64)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(75, 23)
        Me.btnOpen.TabIndex = 1
        Me.btnOpen.Text = "Отваряне"
        '
        'lblTitleImport
        '
        Me.lblTitleImport.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTitleImport.Location = New System.Drawing.Point(8, 8)
        Me.lblTitleImport.Name = "lblTitleImport"
        Me.lblTitleImport.Size = New System.Drawing.Size(430, 16)
        Me.lblTitleImport.TabIndex = 0
        Me.lblTitleImport.Text = "Изберете файл на Excel, който съдържа данните за операцията"
        '
        'tbImportFile
        '
        Me.tbImportFile.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.tbImportFile.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.tbImportFile.Browse_Button = Nothing
        Me.tbImportFile.BrowseButton = False
        Me.tbImportFile.Cue = Nothing
        Me.tbImportFile.EnableEmpty = False
        Me.tbImportFile.IsOperational = False
        Me.tbImportFile.Location = New System.Drawing.Point(12, 67)
        Me.tbImportFile.Name = "tbImportFile"
        Me.tbImportFile.NumbersOnly = False
        Me.tbImportFile.Size = New System.Drawing.Size(314, 20)
        Me.tbImportFile.TabIndex = 0
        '
        'lblImportFile
        '
        Me.lblImportFile.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblImportFile.Location = New System.Drawing.Point(12, 47)
        Me.lblImportFile.Name = "lblImportFile"
        Me.lblImportFile.Size = New System.Drawing.Size(150, 16)
        Me.lblImportFile.TabIndex = 1
        Me.lblImportFile.Text = "Импортен файл"
        '
        'pnlParams
        '
        Me.pnlParams.Caption = "Параметри"
        Me.pnlParams.Controls.Add(Me.dgParams)
        Me.pnlParams.Controls.Add(Me.chbPreview)
        Me.pnlParams.Controls.Add(Me.chbAddNewItems)
        Me.pnlParams.Controls.Add(Me.lblParamsInfo)
        Me.pnlParams.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlParams.Location = New System.Drawing.Point(181, 61)
        Me.pnlParams.Name = "pnlParams"
        Me.pnlParams.Size = New System.Drawing.Size(458, 418)
        Me.pnlParams.TabIndex = 3
        '
        'dgParams
        '
        Me.dgParams.AllowNewRow = False
        Me.dgParams.AllowUserToAddRows = False
        Me.dgParams.AllowUserToResizeRows = False
        Me.dgParams.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgParams.BackgroundImageOpacity = 0.0!
        Me.dgParams.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgParams.EnableHeadersVisualStyles = False
        Me.dgParams.HeaderContextMenu = Nothing
        Me.dgParams.IsBackgroundImage = True
        Me.dgParams.Location = New System.Drawing.Point(4, expandY)
        Me.dgParams.Name = "dgParams"
        Me.dgParams.RowHeadersWidth = 21
        Me.dgParams.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgParams.RowTemplate.Height = 18
        Me.dgParams.Size = New System.Drawing.Size(442, 320)
        Me.dgParams.TabIndex = 1
        '
        'chbPreview
        '
        Me.chbPreview.AutoSize = True
        Me.chbPreview.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbPreview.Location = New System.Drawing.Point(12, 375)
        Me.chbPreview.Name = "chbPreview"
        Me.chbPreview.Size = New System.Drawing.Size(134, 18)
        Me.chbPreview.TabIndex = 2
        Me.chbPreview.Text = "Преглед на данните"
        Me.chbPreview.UseVisualStyleBackColor = True
        '
        'chbAddNewItems
        '
        Me.chbAddNewItems.AutoSize = True
        Me.chbAddNewItems.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbAddNewItems.Location = New System.Drawing.Point(12, 395)
        Me.chbAddNewItems.Name = "chbAddNewItems"
        Me.chbAddNewItems.Size = New System.Drawing.Size(233, 18)
        Me.chbAddNewItems.TabIndex = 3
        Me.chbAddNewItems.Text = "Добавяне на несъществуващите стоки"
        Me.chbAddNewItems.UseVisualStyleBackColor = True
        '
        'lblParamsInfo
        '
        Me.lblParamsInfo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblParamsInfo.Location = New System.Drawing.Point(8, 8)
        Me.lblParamsInfo.Name = "lblParamsInfo"
        Me.lblParamsInfo.Size = New System.Drawing.Size(420, 44)
        Me.lblParamsInfo.TabIndex = 0
        Me.lblParamsInfo.Text = "Изберете параметрите за импорт. Всяка колона от файла на Excel съдържа отделни" & _
            " данни. Ако определена колона се остави празна, програмата не обработва съответ" & _
            "ните данни."
        '
        'btnFinish
        '
        Me.btnFinish.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFinish.Enabled = False
        Me.btnFinish.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFinish.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnFinish.IsComboButton = False
        Me.btnFinish.Location = New System.Drawing.Point(558, 493)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(75, 23)
        Me.btnFinish.TabIndex = 9
        Me.btnFinish.Text = "NOT TRANSLATED"
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBack.Enabled = False
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnBack.IsComboButton = False
        Me.btnBack.Location = New System.Drawing.Point(239, 493)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(75, 23)
        Me.btnBack.TabIndex = 7
        Me.btnBack.Text = "NOT TRANSLATED"
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnNext.IsComboButton = False
        Me.btnNext.Location = New System.Drawing.Point(323, 493)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 8
        Me.btnNext.Text = "NOT TRANSLATED"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(8, 493)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "NOT TRANSLATED"
        '
        'pnlPreview
        '
        Me.pnlPreview.Caption = "Преглед на данните"
        Me.pnlPreview.Controls.Add(Me.lblTotalVAT)
        Me.pnlPreview.Controls.Add(Me.lblVATShort)
        Me.pnlPreview.Controls.Add(Me.lblTotal)
        Me.pnlPreview.Controls.Add(Me.lblUserPreview)
        Me.pnlPreview.Controls.Add(Me.lblObjectPreview)
        Me.pnlPreview.Controls.Add(Me.lblPartnerPreview)
        Me.pnlPreview.Controls.Add(Me.lblUserCaption)
        Me.pnlPreview.Controls.Add(Me.lblObjectCaption)
        Me.pnlPreview.Controls.Add(Me.lblPartnerCaption)
        Me.pnlPreview.Controls.Add(Me.dgPreview)
        Me.pnlPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPreview.Location = New System.Drawing.Point(181, 61)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(458, 418)
        Me.pnlPreview.TabIndex = 10
        '
        'lblTotalVAT
        '
        Me.lblTotalVAT.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotalVAT.AutoSize = True
        Me.lblTotalVAT.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTotalVAT.Location = New System.Drawing.Point(394, 56)
        Me.lblTotalVAT.Name = "lblTotalVAT"
        Me.lblTotalVAT.Size = New System.Drawing.Size(52, 13)
        Me.lblTotalVAT.TabIndex = 17
        Me.lblTotalVAT.Text = "TotalVAT"
        Me.lblTotalVAT.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVATShort
        '
        Me.lblVATShort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVATShort.AutoSize = True
        Me.lblVATShort.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblVATShort.Location = New System.Drawing.Point(418, 32)
        Me.lblVATShort.Name = "lblVATShort"
        Me.lblVATShort.Size = New System.Drawing.Size(28, 13)
        Me.lblVATShort.TabIndex = 16
        Me.lblVATShort.Text = "VAT"
        Me.lblVATShort.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotal
        '
        Me.lblTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotal.AutoSize = True
        Me.lblTotal.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTotal.Location = New System.Drawing.Point(415, 8)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(36, 13)
        Me.lblTotal.TabIndex = 15
        Me.lblTotal.Text = "Общо"
        Me.lblTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUserPreview
        '
        Me.lblUserPreview.AutoSize = True
        Me.lblUserPreview.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblUserPreview.Location = New System.Drawing.Point(108, 56)
        Me.lblUserPreview.Name = "lblUserPreview"
        Me.lblUserPreview.Size = New System.Drawing.Size(67, 13)
        Me.lblUserPreview.TabIndex = 14
        Me.lblUserPreview.Text = "Потребител"
        '
        'lblObjectPreview
        '
        Me.lblObjectPreview.AutoSize = True
        Me.lblObjectPreview.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblObjectPreview.Location = New System.Drawing.Point(108, 32)
        Me.lblObjectPreview.Name = "lblObjectPreview"
        Me.lblObjectPreview.Size = New System.Drawing.Size(38, 13)
        Me.lblObjectPreview.TabIndex = 13
        Me.lblObjectPreview.Text = "Обект"
        '
        'lblPartnerPreview
        '
        Me.lblPartnerPreview.AutoSize = True
        Me.lblPartnerPreview.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPartnerPreview.Location = New System.Drawing.Point(108, 8)
        Me.lblPartnerPreview.Name = "lblPartnerPreview"
        Me.lblPartnerPreview.Size = New System.Drawing.Size(56, 13)
        Me.lblPartnerPreview.TabIndex = 12
        Me.lblPartnerPreview.Text = "Партньор"
        '
        'lblUserCaption
        '
        Me.lblUserCaption.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblUserCaption.Location = New System.Drawing.Point(12, 56)
        Me.lblUserCaption.Name = "lblUserCaption"
        Me.lblUserCaption.Size = New System.Drawing.Size(75, 16)
        Me.lblUserCaption.TabIndex = 11
        Me.lblUserCaption.Text = "Потребител"
        '
        'lblObjectCaption
        '
        Me.lblObjectCaption.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblObjectCaption.Location = New System.Drawing.Point(12, 32)
        Me.lblObjectCaption.Name = "lblObjectCaption"
        Me.lblObjectCaption.Size = New System.Drawing.Size(75, 16)
        Me.lblObjectCaption.TabIndex = 10
        Me.lblObjectCaption.Text = "Обект"
        '
        'lblPartnerCaption
        '
        Me.lblPartnerCaption.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPartnerCaption.Location = New System.Drawing.Point(12, 8)
        Me.lblPartnerCaption.Name = "lblPartnerCaption"
        Me.lblPartnerCaption.Size = New System.Drawing.Size(75, 16)
        Me.lblPartnerCaption.TabIndex = 9
        Me.lblPartnerCaption.Text = "Партньор"
        '
        'dgPreview
        '
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgPreview.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgPreview.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgPreview.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgPreview.IsActiveLinkColumns = False
        Me.dgPreview.LinkColumnsName = CType(resources.GetObject("dgPreview.LinkColumnsName"), System.Collections.Generic.Dictionary(Of String, String))
        Me.dgPreview.Location = New System.Drawing.Point(11, 74)
        Me.dgPreview.Name = "dgPreview"
        Me.dgPreview.Size = New System.Drawing.Size(435, 341)
        Me.dgPreview.TabIndex = 1
        Me.dgPreview.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.None
        '
        'pnlFinish
        '
        Me.pnlFinish.Caption = "Край"
        Me.pnlFinish.Controls.Add(Me.lblFinishInfo)
        Me.pnlFinish.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFinish.Location = New System.Drawing.Point(181, 61)
        Me.pnlFinish.Name = "pnlFinish"
        Me.pnlFinish.Size = New System.Drawing.Size(458, 418)
        Me.pnlFinish.TabIndex = 11
        '
        'lblFinishInfo
        '
        Me.lblFinishInfo.Location = New System.Drawing.Point(7, 9)
        Me.lblFinishInfo.Name = "lblFinishInfo"
        Me.lblFinishInfo.Size = New System.Drawing.Size(420, 32)
        Me.lblFinishInfo.TabIndex = 0
        Me.lblFinishInfo.Text = "Съветникът е готов да импортира данните за избраната операция. Натиснете бутон """ & _
            "Край"" за завършване на импорта."
        '
        'ImportWizard
        '
        Me.ImportWizard.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImportWizard.BackColor = System.Drawing.Color.White
        Me.ImportWizard.CompletedPageIcon = Global.Telbebex.My.Resources.Resources.BlueCheck
        Me.ImportWizard.Controls.Add(Me.pnlImportFile)
        Me.ImportWizard.Controls.Add(Me.pnlParams)
        Me.ImportWizard.Controls.Add(Me.pnlPreview)
        Me.ImportWizard.Controls.Add(Me.pnlFinish)
        Me.ImportWizard.HeaderImage = CType(resources.GetObject("ImportWizard.HeaderImage"), System.Drawing.Image)
        Me.ImportWizard.Location = New System.Drawing.Point(0, 0)
        Me.ImportWizard.Name = "ImportWizard"
        Me.ImportWizard.Padding = New System.Windows.Forms.Padding(1)
        Me.ImportWizard.Pages = New Telbebex.Controls.WizardPage() {Me.pnlImportFile, Me.pnlParams, Me.pnlPreview, Me.pnlFinish}
        Me.ImportWizard.SelectedPage = Me.pnlImportFile
        Me.ImportWizard.SelectedPageIcon = Global.Telbebex.My.Resources.Resources.ArrowRight
        Me.ImportWizard.ShowHeader = True
        Me.ImportWizard.ShowPane = True
        Me.ImportWizard.ShowPaneSplitter = True
        Me.ImportWizard.Size = New System.Drawing.Size(640, 480)
        Me.ImportWizard.TabIndex = 0
        '
        'cmbObjectFrom
        '
        Me.cmbObjectFrom.BackColor = System.Drawing.Color.White
        Me.cmbObjectFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbObjectFrom.ForeColor = System.Drawing.Color.Black
        Me.cmbObjectFrom.ItemHeight = 13
        Me.cmbObjectFrom.Location = New System.Drawing.Point(100, 251)
        Me.cmbObjectFrom.Name = "cmbObjectFrom"
        Me.cmbObjectFrom.Size = New System.Drawing.Size(226, 21)
        Me.cmbObjectFrom.TabIndex = 5
        '
        'ImportFromExcelForm
        '
        Me.AcceptButton = Me.btnFinish
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(640, 523)
        Me.Controls.Add(Me.ImportWizard)
        Me.Controls.Add(Me.btnFinish)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnCancel)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportFromExcelForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NOT TRANSLATED"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.pnlImportFile.ResumeLayout(False)
        Me.pnlImportFile.PerformLayout()
        Me.pnlParams.ResumeLayout(False)
        Me.pnlParams.PerformLayout()
        CType(Me.dgParams, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPreview.ResumeLayout(False)
        Me.pnlPreview.PerformLayout()
        CType(Me.dgPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFinish.ResumeLayout(False)
        Me.ImportWizard.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
