Namespace WarehousePro
Partial Class ImportListsForm
    Inherits Telbebex.Controls.MIForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportListsForm))
        Me.pnlImportFile = New Telbebex.Controls.WizardPage()
        Me.grpFileContent = New Telbebex.Controls.MIGroupBox()
        Me.rdbItems = New Telbebex.Controls.MIRadioButton()
        Me.rdbPartners = New Telbebex.Controls.MIRadioButton()
        Me.btnBrowse = New Telbebex.Controls.MIButton()
        Me.lblImportFile = New Telbebex.Controls.MILabel()
        Me.btnOpen = New Telbebex.Controls.MIButton()
        Me.tbImportFile = New Telbebex.Controls.MITextBox()
        Me.lblChooseExcelFile = New Telbebex.Controls.MILabel()
        Me.btnFinish = New Telbebex.Controls.MIButton()
        Me.btnNext = New Telbebex.Controls.MIButton()
        Me.btnBack = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.pnlParams = New Telbebex.Controls.WizardPage()
        Me.lblImportModeDescription = New Telbebex.Controls.MILabel()
        Me.chbKeyField3 = New Telbebex.Controls.MICheckBox()
        Me.chbKeyField2 = New Telbebex.Controls.MICheckBox()
        Me.chbKeyField1 = New Telbebex.Controls.MICheckBox()
        Me.cmbImportMode = New Telbebex.Controls.MIComboBox()
        Me.dgParams = New Telbebex.Controls.MIDataGridViewOperations()
        Me.lblImportMode = New Telbebex.Controls.MILabel()
        Me.lblTitleParams = New Telbebex.Controls.MILabel()
        Me.pnlFinish = New Telbebex.Controls.WizardPage()
        Me.lblPreviewCount = New Telbebex.Controls.MILabel()
        Me.dgPreview = New Telbebex.Controls.MIDataGridView()
        Me.lblTitleFinish = New Telbebex.Controls.MILabel()
        Me.ImportWizard = New Telbebex.Controls.WizardControl()
        Me.MiFlowLayoutPanel1 = New Telbebex.Controls.MIFlowLayoutPanel()
        Me.pnlImportFile.SuspendLayout()
        Me.grpFileContent.SuspendLayout()
        Me.pnlParams.SuspendLayout()
        CType(Me.dgParams, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFinish.SuspendLayout()
        CType(Me.dgPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ImportWizard.SuspendLayout()
        Me.MiFlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlImportFile
        '
        Me.pnlImportFile.Caption = "Избор на файл"
        Me.pnlImportFile.Controls.Add(Me.grpFileContent)
        Me.pnlImportFile.Controls.Add(Me.btnBrowse)
        Me.pnlImportFile.Controls.Add(Me.lblImportFile)
        Me.pnlImportFile.Controls.Add(Me.btnOpen)
        Me.pnlImportFile.Controls.Add(Me.tbImportFile)
        Me.pnlImportFile.Controls.Add(Me.lblChooseExcelFile)
        Me.pnlImportFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlImportFile.Location = New System.Drawing.Point(181, 61)
        Me.pnlImportFile.Name = "pnlImportFile"
        Me.pnlImportFile.Size = New System.Drawing.Size(458, 418)
        Me.pnlImportFile.TabIndex = 0
        '
        'grpFileContent
        '
        Me.grpFileContent.BackColor = System.Drawing.Color.White
        Me.grpFileContent.Controls.Add(Me.rdbItems)
        Me.grpFileContent.Controls.Add(Me.rdbPartners)
        Me.grpFileContent.Location = New System.Drawing.Point(40, 154)
        Me.grpFileContent.Name = "grpFileContent"
        Me.grpFileContent.Size = New System.Drawing.Size(250, 72)
        Me.grpFileContent.TabIndex = 5
        Me.grpFileContent.TabStop = False
        Me.grpFileContent.Text = "Съдържание на файла"
        '
        'rdbItems
        '
        Me.rdbItems.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbItems.Location = New System.Drawing.Point(12, 44)
        Me.rdbItems.Name = "rdbItems"
        Me.rdbItems.Size = New System.Drawing.Size(100, 16)
        Me.rdbItems.TabIndex = 1
        Me.rdbItems.TabStop = True
        Me.rdbItems.Text = "Стоки"
        Me.rdbItems.UseVisualStyleBackColor = True
        '
        'rdbPartners
        '
        Me.rdbPartners.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbPartners.Location = New System.Drawing.Point(12, 20)
        Me.rdbPartners.Name = "rdbPartners"
        Me.rdbPartners.Size = New System.Drawing.Size(100, 16)
        Me.rdbPartners.TabIndex = 0
        Me.rdbPartners.TabStop = True
        Me.rdbPartners.Text = "Партньори"
        Me.rdbPartners.UseVisualStyleBackColor = True
        '
        'btnBrowse
        '
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowse.IsComboButton = False
        Me.btnBrowse.Location = New System.Drawing.Point(40, 122)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowse.TabIndex = 4
        Me.btnBrowse.Text = "Избор..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'lblImportFile
        '
        Me.lblImportFile.Location = New System.Drawing.Point(40, 77)
        Me.lblImportFile.Name = "lblImportFile"
        Me.lblImportFile.Size = New System.Drawing.Size(140, 16)
        Me.lblImportFile.TabIndex = 3
        Me.lblImportFile.Text = "Импортен файл"
        '
        'btnOpen
        '
        Me.btnOpen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOpen.IsComboButton = False
        Me.btnOpen.Location = New System.Drawing.Point(336, 95)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(75, 23)
        Me.btnOpen.TabIndex = 2
        Me.btnOpen.Text = "Отваряне"
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'tbImportFile
        '
        Me.tbImportFile.Browse_Button = Nothing
        Me.tbImportFile.BrowseButton = False
        Me.tbImportFile.Cue = Nothing
        Me.tbImportFile.EnableEmpty = False
        Me.tbImportFile.IsOperational = False
        Me.tbImportFile.Location = New System.Drawing.Point(40, 96)
        Me.tbImportFile.Name = "tbImportFile"
        Me.tbImportFile.NumbersOnly = False
        Me.tbImportFile.Size = New System.Drawing.Size(290, 20)
        Me.tbImportFile.TabIndex = 1
        '
        'lblChooseExcelFile
        '
        Me.lblChooseExcelFile.Location = New System.Drawing.Point(21, 18)
        Me.lblChooseExcelFile.Name = "lblChooseExcelFile"
        Me.lblChooseExcelFile.Size = New System.Drawing.Size(224, 32)
        Me.lblChooseExcelFile.TabIndex = 0
        Me.lblChooseExcelFile.Text = "Изберете файл на Excel, който съдържа необходимите данни за импорт"
        '
        'btnFinish
        '
        Me.btnFinish.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFinish.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFinish.IsComboButton = False
        Me.btnFinish.Location = New System.Drawing.Point(558, 493)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(75, 23)
        Me.btnFinish.TabIndex = 1
        Me.btnFinish.Text = "NOT TRANSLATED"
        Me.btnFinish.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.IsComboButton = False
        Me.btnNext.Location = New System.Drawing.Point(323, 493)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 2
        Me.btnNext.Text = "NOT TRANSLATED"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnBack
        '
        Me.btnBack.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.IsComboButton = False
        Me.btnBack.Location = New System.Drawing.Point(239, 493)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(75, 23)
        Me.btnBack.TabIndex = 3
        Me.btnBack.Text = "NOT TRANSLATED"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(8, 493)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "NOT TRANSLATED"
        '
        'pnlParams
        '
        Me.pnlParams.Caption = "Параметри"
        Me.pnlParams.Controls.Add(Me.MiFlowLayoutPanel1)
        Me.pnlParams.Controls.Add(Me.lblImportModeDescription)
        Me.pnlParams.Controls.Add(Me.cmbImportMode)
        Me.pnlParams.Controls.Add(Me.dgParams)
        Me.pnlParams.Controls.Add(Me.lblImportMode)
        Me.pnlParams.Controls.Add(Me.lblTitleParams)
        Me.pnlParams.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlParams.Location = New System.Drawing.Point(181, 61)
        Me.pnlParams.Name = "pnlParams"
        Me.pnlParams.Size = New System.Drawing.Size(458, 418)
        Me.pnlParams.TabIndex = 5
        '
        'lblImportModeDescription
        '
        Me.lblImportModeDescription.Location = New System.Drawing.Point(161, 345)
        Me.lblImportModeDescription.Name = "lblImportModeDescription"
        Me.lblImportModeDescription.Size = New System.Drawing.Size(282, 50)
        Me.lblImportModeDescription.TabIndex = 7
        Me.lblImportModeDescription.Text = "Изберете ключовите параметри, по които се търси елемента. Ако няма избран парамет" & _
    "ър, то той се заменя в базата данни."
        '
        'chbKeyField3
        '
        Me.chbKeyField3.AutoSize = True
        Me.chbKeyField3.Checked = True
        Me.chbKeyField3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbKeyField3.Location = New System.Drawing.Point(248, 3)
        Me.chbKeyField3.Name = "chbKeyField3"
        Me.chbKeyField3.Size = New System.Drawing.Size(54, 17)
        Me.chbKeyField3.TabIndex = 6
        Me.chbKeyField3.Text = "Name"
        Me.chbKeyField3.Visible = False
        '
        'chbKeyField2
        '
        Me.chbKeyField2.AutoSize = True
        Me.chbKeyField2.Checked = True
        Me.chbKeyField2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbKeyField2.Location = New System.Drawing.Point(191, 3)
        Me.chbKeyField2.Name = "chbKeyField2"
        Me.chbKeyField2.Size = New System.Drawing.Size(51, 17)
        Me.chbKeyField2.TabIndex = 5
        Me.chbKeyField2.Text = "Code"
        Me.chbKeyField2.Visible = False
        '
        'chbKeyField1
        '
        Me.chbKeyField1.AutoSize = True
        Me.chbKeyField1.Checked = True
        Me.chbKeyField1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbKeyField1.Location = New System.Drawing.Point(82, 3)
        Me.chbKeyField1.Name = "chbKeyField1"
        Me.chbKeyField1.Size = New System.Drawing.Size(103, 17)
        Me.chbKeyField1.TabIndex = 4
        Me.chbKeyField1.Text = "Bulstat/Barcode"
        Me.chbKeyField1.Visible = False
        '
        'cmbImportMode
        '
        Me.cmbImportMode.BackColor = System.Drawing.SystemColors.Window
        Me.cmbImportMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbImportMode.ItemHeight = 13
        Me.cmbImportMode.Location = New System.Drawing.Point(7, 376)
        Me.cmbImportMode.Name = "cmbImportMode"
        Me.cmbImportMode.Size = New System.Drawing.Size(130, 21)
        Me.cmbImportMode.TabIndex = 3
        '
        'dgParams
        '
        Me.dgParams.AllowNewRow = True
        Me.dgParams.AllowUserToAddRows = False
        Me.dgParams.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgParams.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgParams.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgParams.BackgroundImageOpacity = 0.0!
        Me.dgParams.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgParams.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgParams.EnableHeadersVisualStyles = False
        Me.dgParams.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgParams.HeaderContextMenu = Nothing
        Me.dgParams.IsBackgroundImage = True
        Me.dgParams.Location = New System.Drawing.Point(4, 30)
        Me.dgParams.Name = "dgParams"
        Me.dgParams.RowHeadersWidth = 21
        Me.dgParams.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgParams.RowTemplate.Height = 18
        Me.dgParams.Size = New System.Drawing.Size(442, 312)
        Me.dgParams.TabIndex = 2
        '
        'lblImportMode
        '
        Me.lblImportMode.Location = New System.Drawing.Point(4, 357)
        Me.lblImportMode.Name = "lblImportMode"
        Me.lblImportMode.Size = New System.Drawing.Size(155, 16)
        Me.lblImportMode.TabIndex = 1
        Me.lblImportMode.Text = "Режим на импортиране"
        '
        'lblTitleParams
        '
        Me.lblTitleParams.Location = New System.Drawing.Point(4, 8)
        Me.lblTitleParams.Name = "lblTitleParams"
        Me.lblTitleParams.Size = New System.Drawing.Size(300, 26)
        Me.lblTitleParams.TabIndex = 0
        Me.lblTitleParams.Text = "Изберете параметрите за импорт"
        '
        'pnlFinish
        '
        Me.pnlFinish.Caption = "Край"
        Me.pnlFinish.Controls.Add(Me.lblPreviewCount)
        Me.pnlFinish.Controls.Add(Me.dgPreview)
        Me.pnlFinish.Controls.Add(Me.lblTitleFinish)
        Me.pnlFinish.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFinish.Location = New System.Drawing.Point(181, 61)
        Me.pnlFinish.Name = "pnlFinish"
        Me.pnlFinish.Size = New System.Drawing.Size(458, 418)
        Me.pnlFinish.TabIndex = 6
        '
        'lblPreviewCount
        '
        Me.lblPreviewCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPreviewCount.Location = New System.Drawing.Point(243, 21)
        Me.lblPreviewCount.Name = "lblPreviewCount"
        Me.lblPreviewCount.Size = New System.Drawing.Size(200, 13)
        Me.lblPreviewCount.TabIndex = 2
        Me.lblPreviewCount.Text = "Брой редове:"
        Me.lblPreviewCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dgPreview
        '
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgPreview.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgPreview.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgPreview.IsActiveLinkColumns = False
        Me.dgPreview.LinkColumnsName = CType(resources.GetObject("dgPreview.LinkColumnsName"), System.Collections.Generic.Dictionary(Of String, String))
        Me.dgPreview.Location = New System.Drawing.Point(4, 40)
        Me.dgPreview.Name = "dgPreview"
        Me.dgPreview.Size = New System.Drawing.Size(442, 364)
        Me.dgPreview.TabIndex = 3
        Me.dgPreview.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.ReadOnly
        '
        'lblTitleFinish
        '
        Me.lblTitleFinish.Location = New System.Drawing.Point(8, 8)
        Me.lblTitleFinish.Name = "lblTitleFinish"
        Me.lblTitleFinish.Size = New System.Drawing.Size(192, 28)
        Me.lblTitleFinish.TabIndex = 0
        Me.lblTitleFinish.Text = "Съветникът е готов да импортира вашите данни от Excel"
        '
        'ImportWizard
        '
        Me.ImportWizard.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImportWizard.BackColor = System.Drawing.Color.White
        Me.ImportWizard.CompletedPageIcon = My.Resources.Resources.BlueCheck
        Me.ImportWizard.Controls.Add(Me.pnlParams)
        Me.ImportWizard.Controls.Add(Me.pnlFinish)
        Me.ImportWizard.Controls.Add(Me.pnlImportFile)
        Me.ImportWizard.HeaderImage = CType(resources.GetObject("ImportWizard.HeaderImage"), System.Drawing.Image)
        Me.ImportWizard.Location = New System.Drawing.Point(0, 0)
        Me.ImportWizard.Name = "ImportWizard"
        Me.ImportWizard.Padding = New System.Windows.Forms.Padding(1)
        Me.ImportWizard.Pages = New Telbebex.Controls.WizardPage() {Me.pnlImportFile, Me.pnlParams, Me.pnlFinish}
        Me.ImportWizard.SelectedPage = Me.pnlImportFile
        Me.ImportWizard.SelectedPageIcon = My.Resources.Resources.ArrowRight
        Me.ImportWizard.ShowHeader = True
        Me.ImportWizard.ShowPane = True
        Me.ImportWizard.ShowPaneSplitter = True
        Me.ImportWizard.Size = New System.Drawing.Size(640, 480)
        Me.ImportWizard.TabIndex = 7
        '
        'MiFlowLayoutPanel1
        '
        Me.MiFlowLayoutPanel1.BackColor = System.Drawing.SystemColors.Control
        Me.MiFlowLayoutPanel1.Brush = Nothing
        Me.MiFlowLayoutPanel1.Controls.Add(Me.chbKeyField3)
        Me.MiFlowLayoutPanel1.Controls.Add(Me.chbKeyField2)
        Me.MiFlowLayoutPanel1.Controls.Add(Me.chbKeyField1)
        Me.MiFlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.MiFlowLayoutPanel1.Location = New System.Drawing.Point(143, 387)
        Me.MiFlowLayoutPanel1.Name = "MiFlowLayoutPanel1"
        Me.MiFlowLayoutPanel1.SelectedRectangle = Nothing
        Me.MiFlowLayoutPanel1.Size = New System.Drawing.Size(305, 28)
        Me.MiFlowLayoutPanel1.TabIndex = 8
        '
        'ImportListsForm
        '
        Me.AcceptButton = Me.btnFinish
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(640, 523)
        Me.Controls.Add(Me.ImportWizard)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnFinish)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportListsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NOT TRANSLATED"
        Global.Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.pnlImportFile.ResumeLayout(False)
        Me.pnlImportFile.PerformLayout()
        Me.grpFileContent.ResumeLayout(False)
        Me.pnlParams.ResumeLayout(False)
        CType(Me.dgParams, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFinish.ResumeLayout(False)
        CType(Me.dgPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ImportWizard.ResumeLayout(False)
        Me.MiFlowLayoutPanel1.ResumeLayout(False)
        Me.MiFlowLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlImportFile As Telbebex.Controls.WizardPage
End Class
End Namespace
