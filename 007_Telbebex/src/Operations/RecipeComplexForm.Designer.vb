Namespace Operations
Partial Class RecipeComplexForm
    Inherits Telbebex.Controls.MIForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RecipeComplexForm))
        Me.lbRecipe = New Telbebex.Controls.MILabel()
        Me.lblRawMaterials = New Telbebex.Controls.MILabel()
        Me.btnApply = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.btnSave = New Telbebex.Controls.MIButton()
        Me.dgRawView = New Telbebex.Controls.MIDataGridViewOperations()
        Me.dgProductionView = New Telbebex.Controls.MIDataGridViewOperations()
        Me.lbProduction = New Telbebex.Controls.MILabel()
        Me.lblRecipesShortcuts = New Telbebex.Controls.MILabel()
        Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.tbRecipe = New Telbebex.Controls.MITextBox(Me.components)
        CType(Me.dgRawView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgProductionView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbRecipe
        '
        Me.lbRecipe.AutoSize = True
        Me.lbRecipe.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbRecipe.Location = New System.Drawing.Point(8, 16)
        Me.lbRecipe.Name = "lbRecipe"
        Me.lbRecipe.Size = New System.Drawing.Size(145, 16)
        Me.lbRecipe.TabIndex = 37
        Me.lbRecipe.Text = "Наименование на рецепта"
        '
        'lblRawMaterials
        '
        Me.lblRawMaterials.AutoSize = True
        Me.lblRawMaterials.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRawMaterials.Location = New System.Drawing.Point(8, 60)
        Me.lblRawMaterials.Name = "lblRawMaterials"
        Me.lblRawMaterials.Size = New System.Drawing.Size(122, 16)
        Me.lblRawMaterials.TabIndex = 36
        Me.lblRawMaterials.Text = "Суровини в рецептата"
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnApply.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnApply.IsComboButton = False
        Me.btnApply.Location = New System.Drawing.Point(900, 64)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 23)
        Me.btnApply.TabIndex = 5
        Me.btnApply.Text = "Приложи"
        Me.TelbebexToolTip.SetToolTip(Me.btnApply, "Записва данните за рецептата")
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(900, 36)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Отказ"
        Me.TelbebexToolTip.SetToolTip(Me.btnCancel, "Затваря прозореца за рецепти")
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSave.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSave.IsComboButton = False
        Me.btnSave.Location = New System.Drawing.Point(900, 8)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "Запис"
        Me.TelbebexToolTip.SetToolTip(Me.btnSave, "Записва данните за рецептата и затваря прозореца")
        '
        'dgRawView
        '
        Me.dgRawView.AllowNewRow = True
        Me.dgRawView.AllowUserToAddRows = False
        Me.dgRawView.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgRawView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgRawView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgRawView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgRawView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgRawView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgRawView.EnableHeadersVisualStyles = False
        Me.dgRawView.IsBackgroundImage = False
        Me.dgRawView.Location = New System.Drawing.Point(8, 80)
        Me.dgRawView.Name = "dgRawView"
        Me.dgRawView.RowHeadersWidth = 21
        Me.dgRawView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgRawView.RowTemplate.Height = 18
        Me.dgRawView.Size = New System.Drawing.Size(437, 458)
        Me.dgRawView.TabIndex = 1
        '
        'dgProductionView
        '
        Me.dgProductionView.AllowNewRow = True
        Me.dgProductionView.AllowUserToAddRows = False
        Me.dgProductionView.AllowUserToResizeRows = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgProductionView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgProductionView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgProductionView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgProductionView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgProductionView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgProductionView.EnableHeadersVisualStyles = False
        Me.dgProductionView.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgProductionView.IsBackgroundImage = True
        Me.dgProductionView.Location = New System.Drawing.Point(451, 80)
        Me.dgProductionView.Name = "dgProductionView"
        Me.dgProductionView.RowHeadersWidth = 21
        Me.dgProductionView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgProductionView.RowTemplate.Height = 18
        Me.dgProductionView.Size = New System.Drawing.Size(441, 458)
        Me.dgProductionView.TabIndex = 2
        '
        'lbProduction
        '
        Me.lbProduction.AutoSize = True
        Me.lbProduction.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbProduction.Location = New System.Drawing.Point(448, 60)
        Me.lbProduction.Name = "lbProduction"
        Me.lbProduction.Size = New System.Drawing.Size(62, 13)
        Me.lbProduction.TabIndex = 39
        Me.lbProduction.Text = "Продукция"
        '
        'lblRecipesShortcuts
        '
        Me.lblRecipesShortcuts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRecipesShortcuts.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRecipesShortcuts.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRecipesShortcuts.Location = New System.Drawing.Point(8, 539)
        Me.lblRecipesShortcuts.Name = "lblRecipesShortcuts"
        Me.lblRecipesShortcuts.Size = New System.Drawing.Size(884, 16)
        Me.lblRecipesShortcuts.TabIndex = 40
        Me.lblRecipesShortcuts.Text = "Приложи - F9 / Отказ - Esc"
        Me.lblRecipesShortcuts.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbRecipe
        '
        Me.tbRecipe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbRecipe.BrowseButton = True
        Me.tbRecipe.EnableEmpty = False
        Me.tbRecipe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbRecipe.IsOperational = False
        Me.tbRecipe.Location = New System.Drawing.Point(8, 32)
        Me.tbRecipe.Name = "tbRecipe"
        Me.tbRecipe.NumbersOnly = False
        Me.tbRecipe.Size = New System.Drawing.Size(884, 20)
        Me.tbRecipe.TabIndex = 0
        '
        'RecipeComplexForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(984, 561)
        Me.Controls.Add(Me.tbRecipe)
        Me.Controls.Add(Me.lbProduction)
        Me.Controls.Add(Me.lbRecipe)
        Me.Controls.Add(Me.lblRawMaterials)
        Me.Controls.Add(Me.lblRecipesShortcuts)
        Me.Controls.Add(Me.dgProductionView)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.dgRawView)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(977, 543)
        Me.Name = "RecipeComplexForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Сложни рецепти"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        CType(Me.dgRawView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgProductionView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnApply As Telbebex.Controls.MIButton
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents btnSave As Telbebex.Controls.MIButton
    Protected WithEvents lblRecipesShortcuts As Telbebex.Controls.MILabel
    Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents lbRecipe As Telbebex.Controls.MILabel
    Friend WithEvents lblRawMaterials As Telbebex.Controls.MILabel
    Friend WithEvents dgRawView As Telbebex.Controls.MIDataGridViewOperations
    Friend WithEvents dgProductionView As Telbebex.Controls.MIDataGridViewOperations
    Friend WithEvents lbProduction As Telbebex.Controls.MILabel
    Protected WithEvents tbRecipe As Telbebex.Controls.MITextBox
End Class
End Namespace
