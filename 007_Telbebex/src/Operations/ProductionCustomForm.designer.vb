Namespace Operations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProductionCustomForm
	Inherits Controls.MIForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If

            Dim child As Control
            For Each child In Me.dgProductsLots.Controls
                If TypeOf child Is HScrollBar Then
                    RemoveHandler child.VisibleChanged, AddressOf HScrollBar1_VisibleChanged
                End If
            Next child

            For Each child In Me.dgMaterialsLots.Controls
                If TypeOf child Is HScrollBar Then
                    RemoveHandler child.VisibleChanged, AddressOf HScrollBar1_VisibleChanged
                End If
            Next child
            RemoveHandler m_productionCustom.ProductsDataSet.CustomProduction.TotalAmountChanged, AddressOf dgProducts_TotalAmountChanged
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProductionCustomForm))
		Me.lblCustomProductionCaption = New Telbebex.Controls.MICaptionLabel()
		Me.lblObject = New Telbebex.Controls.MILabel()
		Me.tbLocation = New Telbebex.Controls.MITextBox(Me.components)
		Me.lblOperator = New Telbebex.Controls.MILabel()
		Me.tbOperator = New Telbebex.Controls.MITextBox(Me.components)
		Me.dgMaterials = New Telbebex.Controls.MIDataGridViewOperations()
		Me.btnCancel = New Telbebex.Controls.MIButton()
		Me.btnSave = New Telbebex.Controls.MIButton()
		Me.dgProducts = New Telbebex.Controls.MIDataGridViewOperations()
		Me.dgMaterialsLots = New Telbebex.Controls.MIDataGridViewOperations()
		Me.dgProductsLots = New Telbebex.Controls.MIDataGridViewOperations()
		Me.btnNote = New Telbebex.Controls.MIButton()
		Me.btnRefresh = New Telbebex.Controls.MIButton()
		Me.btnRecipe = New Telbebex.Controls.MIButton()
		Me.lblTotalAmount = New Telbebex.Controls.MILabel()
		Me.ButtonsLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
		Me.lblMaterialsCount = New Telbebex.Controls.MILabel()
		Me.lblProductsCount = New Telbebex.Controls.MILabel()
		Me.lblDifference = New Telbebex.Controls.MILabel()
		CType(Me.dgMaterials, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dgProducts, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dgMaterialsLots, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dgProductsLots, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.ButtonsLayoutPanel.SuspendLayout()
		Me.SuspendLayout()
		'
		'lblCustomProductionCaption
		'
		Me.lblCustomProductionCaption.Font = New System.Drawing.Font("Times New Roman", 20.25!, System.Drawing.FontStyle.Bold)
		Me.lblCustomProductionCaption.Location = New System.Drawing.Point(6, 6)
		Me.lblCustomProductionCaption.Name = "lblCustomProductionCaption"
		Me.lblCustomProductionCaption.Size = New System.Drawing.Size(499, 42)
		Me.lblCustomProductionCaption.TabIndex = 0
		Me.lblCustomProductionCaption.Text = "Директно производство"
		'
		'lblObject
		'
		Me.lblObject.Location = New System.Drawing.Point(9, 55)
		Me.lblObject.Name = "lblObject"
		Me.lblObject.Size = New System.Drawing.Size(86, 13)
		Me.lblObject.TabIndex = 1
		Me.lblObject.Text = "Обект"
		'
		'tbLocation
		'
		Me.tbLocation.BrowseButton = True
		Me.tbLocation.EnableEmpty = False
		Me.tbLocation.IsOperational = False
		Me.tbLocation.Location = New System.Drawing.Point(96, 51)
		Me.tbLocation.Name = "tbLocation"
		Me.tbLocation.NumbersOnly = False
		Me.tbLocation.Size = New System.Drawing.Size(216, 20)
		Me.tbLocation.TabIndex = 0
		'
		'lblOperator
		'
		Me.lblOperator.Location = New System.Drawing.Point(9, 79)
		Me.lblOperator.Name = "lblOperator"
		Me.lblOperator.Size = New System.Drawing.Size(86, 13)
		Me.lblOperator.TabIndex = 3
		Me.lblOperator.Text = "Потребител"
		'
		'tbOperator
		'
		Me.tbOperator.BrowseButton = True
		Me.tbOperator.EnableEmpty = False
		Me.tbOperator.IsOperational = False
		Me.tbOperator.Location = New System.Drawing.Point(96, 76)
		Me.tbOperator.Name = "tbOperator"
		Me.tbOperator.NumbersOnly = False
		Me.tbOperator.Size = New System.Drawing.Size(216, 20)
		Me.tbOperator.TabIndex = 1
		'
		'dgMaterials
		'
		Me.dgMaterials.AllowNewRow = True
		Me.dgMaterials.AllowUserToAddRows = False
		Me.dgMaterials.AllowUserToResizeRows = False
		Me.dgMaterials.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.dgMaterials.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
		Me.dgMaterials.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
		Me.dgMaterials.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
		Me.dgMaterials.EnableHeadersVisualStyles = False
		Me.dgMaterials.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
		Me.dgMaterials.IsBackgroundImage = False
		Me.dgMaterials.Location = New System.Drawing.Point(12, 106)
		Me.dgMaterials.Name = "dgMaterials"
		Me.dgMaterials.RowHeadersWidth = 21
		Me.dgMaterials.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
		Me.dgMaterials.RowTemplate.Height = 18
		Me.dgMaterials.Size = New System.Drawing.Size(868, 170)
		Me.dgMaterials.TabIndex = 2
		'
		'btnCancel
		'
		Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnCancel.AutoSize = True
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnCancel.IsComboButton = False
		Me.btnCancel.Location = New System.Drawing.Point(338, 4)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(75, 23)
		Me.btnCancel.TabIndex = 5
		Me.btnCancel.Text = "Отказ"
		'
		'btnSave
		'
		Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnSave.AutoSize = True
		Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnSave.IsComboButton = False
		Me.btnSave.Location = New System.Drawing.Point(257, 4)
		Me.btnSave.Name = "btnSave"
		Me.btnSave.Size = New System.Drawing.Size(75, 23)
		Me.btnSave.TabIndex = 4
		Me.btnSave.Text = "Запис"
		'
		'dgProducts
		'
		Me.dgProducts.AllowNewRow = True
		Me.dgProducts.AllowUserToAddRows = False
		Me.dgProducts.AllowUserToResizeRows = False
		Me.dgProducts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.dgProducts.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
		Me.dgProducts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
		Me.dgProducts.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
		Me.dgProducts.EnableHeadersVisualStyles = False
		Me.dgProducts.IsBackgroundImage = True
		Me.dgProducts.Location = New System.Drawing.Point(12, 282)
		Me.dgProducts.Name = "dgProducts"
		Me.dgProducts.RowHeadersWidth = 21
		Me.dgProducts.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
		Me.dgProducts.RowTemplate.Height = 18
		Me.dgProducts.Size = New System.Drawing.Size(868, 170)
		Me.dgProducts.TabIndex = 3
		'
		'dgMaterialsLots
		'
		Me.dgMaterialsLots.AllowNewRow = True
		Me.dgMaterialsLots.AllowUserToAddRows = False
		Me.dgMaterialsLots.AllowUserToResizeRows = False
		Me.dgMaterialsLots.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.dgMaterialsLots.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
		Me.dgMaterialsLots.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
		Me.dgMaterialsLots.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
		Me.dgMaterialsLots.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
		Me.dgMaterialsLots.EnableHeadersVisualStyles = False
		Me.dgMaterialsLots.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
		Me.dgMaterialsLots.IsBackgroundImage = False
		Me.dgMaterialsLots.Location = New System.Drawing.Point(316, 56)
		Me.dgMaterialsLots.Name = "dgMaterialsLots"
		Me.dgMaterialsLots.RowHeadersWidth = 21
		Me.dgMaterialsLots.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
		Me.dgMaterialsLots.RowTemplate.Height = 18
		Me.dgMaterialsLots.Size = New System.Drawing.Size(420, 40)
		Me.dgMaterialsLots.TabIndex = 18
		Me.dgMaterialsLots.Visible = False
		'
		'dgProductsLots
		'
		Me.dgProductsLots.AllowNewRow = True
		Me.dgProductsLots.AllowUserToAddRows = False
		Me.dgProductsLots.AllowUserToResizeRows = False
		Me.dgProductsLots.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.dgProductsLots.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
		Me.dgProductsLots.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
		Me.dgProductsLots.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
		Me.dgProductsLots.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
		Me.dgProductsLots.EnableHeadersVisualStyles = False
		Me.dgProductsLots.IsBackgroundImage = False
		Me.dgProductsLots.Location = New System.Drawing.Point(316, 56)
		Me.dgProductsLots.Name = "dgProductsLots"
		Me.dgProductsLots.RowHeadersWidth = 21
		Me.dgProductsLots.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
		Me.dgProductsLots.RowTemplate.Height = 18
		Me.dgProductsLots.Size = New System.Drawing.Size(420, 40)
		Me.dgProductsLots.TabIndex = 19
		Me.dgProductsLots.Visible = False
		'
		'btnNote
		'
		Me.btnNote.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnNote.AutoSize = True
		Me.btnNote.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnNote.IsComboButton = False
		Me.btnNote.Location = New System.Drawing.Point(173, 4)
		Me.btnNote.Name = "btnNote"
		Me.btnNote.Size = New System.Drawing.Size(78, 23)
		Me.btnNote.TabIndex = 8
		Me.btnNote.Text = "Забележка"
		Me.btnNote.UseVisualStyleBackColor = True
		'
		'btnRefresh
		'
		Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnRefresh.AutoSize = True
		Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnRefresh.IsComboButton = False
		Me.btnRefresh.Location = New System.Drawing.Point(84, 4)
		Me.btnRefresh.Name = "btnRefresh"
		Me.btnRefresh.Size = New System.Drawing.Size(83, 23)
		Me.btnRefresh.TabIndex = 7
		Me.btnRefresh.Text = "Обновяване"
		Me.btnRefresh.UseVisualStyleBackColor = True
		'
		'btnRecipe
		'
		Me.btnRecipe.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnRecipe.AutoSize = True
		Me.btnRecipe.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnRecipe.IsComboButton = False
		Me.btnRecipe.Location = New System.Drawing.Point(3, 4)
		Me.btnRecipe.Name = "btnRecipe"
		Me.btnRecipe.Size = New System.Drawing.Size(75, 23)
		Me.btnRecipe.TabIndex = 6
		Me.btnRecipe.Text = "Рецепти"
		'
		'lblTotalAmount
		'
		Me.lblTotalAmount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblTotalAmount.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold)
		Me.lblTotalAmount.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.lblTotalAmount.Location = New System.Drawing.Point(700, 76)
		Me.lblTotalAmount.Name = "lblTotalAmount"
		Me.lblTotalAmount.Size = New System.Drawing.Size(180, 16)
		Me.lblTotalAmount.TabIndex = 20
		Me.lblTotalAmount.Text = "TotalAmount"
		Me.lblTotalAmount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.lblTotalAmount.Visible = False
		'
		'ButtonsLayoutPanel
		'
		Me.ButtonsLayoutPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ButtonsLayoutPanel.AutoSize = True
		Me.ButtonsLayoutPanel.BackColor = System.Drawing.Color.Transparent
		Me.ButtonsLayoutPanel.ColumnCount = 6
		Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
		Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
		Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
		Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
		Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
		Me.ButtonsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 84.0!))
		Me.ButtonsLayoutPanel.Controls.Add(Me.btnRecipe, 0, 0)
		Me.ButtonsLayoutPanel.Controls.Add(Me.btnRefresh, 1, 0)
		Me.ButtonsLayoutPanel.Controls.Add(Me.btnNote, 2, 0)
		Me.ButtonsLayoutPanel.Controls.Add(Me.btnSave, 3, 0)
		Me.ButtonsLayoutPanel.Controls.Add(Me.btnCancel, 4, 0)
		Me.ButtonsLayoutPanel.Location = New System.Drawing.Point(458, 466)
		Me.ButtonsLayoutPanel.Name = "ButtonsLayoutPanel"
		Me.ButtonsLayoutPanel.RowCount = 1
		Me.ButtonsLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.ButtonsLayoutPanel.Size = New System.Drawing.Size(500, 30)
		Me.ButtonsLayoutPanel.TabIndex = 22
		'
		'lblMaterialsCount
		'
		Me.lblMaterialsCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.lblMaterialsCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.lblMaterialsCount.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.lblMaterialsCount.Location = New System.Drawing.Point(12, 455)
		Me.lblMaterialsCount.Name = "lblMaterialsCount"
		Me.lblMaterialsCount.Size = New System.Drawing.Size(140, 16)
		Me.lblMaterialsCount.TabIndex = 23
		Me.lblMaterialsCount.Text = "Суровини:"
		Me.lblMaterialsCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblProductsCount
		'
		Me.lblProductsCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.lblProductsCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.lblProductsCount.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.lblProductsCount.Location = New System.Drawing.Point(12, 473)
		Me.lblProductsCount.Name = "lblProductsCount"
		Me.lblProductsCount.Size = New System.Drawing.Size(140, 16)
		Me.lblProductsCount.TabIndex = 24
		Me.lblProductsCount.Text = "Продукти:"
		Me.lblProductsCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblDifference
		'
		Me.lblDifference.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.lblDifference.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.lblDifference.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.lblDifference.Location = New System.Drawing.Point(158, 466)
		Me.lblDifference.Name = "lblDifference"
		Me.lblDifference.Size = New System.Drawing.Size(140, 16)
		Me.lblDifference.TabIndex = 25
		Me.lblDifference.Text = "Разлика"
		Me.lblDifference.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'ProductionCustomForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(892, 501)
		Me.Controls.Add(Me.lblDifference)
		Me.Controls.Add(Me.lblProductsCount)
		Me.Controls.Add(Me.lblMaterialsCount)
		Me.Controls.Add(Me.lblTotalAmount)
		Me.Controls.Add(Me.dgProductsLots)
		Me.Controls.Add(Me.dgMaterialsLots)
		Me.Controls.Add(Me.dgProducts)
		Me.Controls.Add(Me.dgMaterials)
		Me.Controls.Add(Me.tbOperator)
		Me.Controls.Add(Me.lblOperator)
		Me.Controls.Add(Me.tbLocation)
		Me.Controls.Add(Me.lblObject)
		Me.Controls.Add(Me.ButtonsLayoutPanel)
		Me.Controls.Add(Me.lblCustomProductionCaption)
		Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.MinimumSize = New System.Drawing.Size(760, 500)
		Me.Name = "ProductionCustomForm"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Производство"
		Telbebex.Resources.Dictionary.ApplyResources(Me)
		CType(Me.dgMaterials, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dgProducts, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dgMaterialsLots, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dgProductsLots, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ButtonsLayoutPanel.ResumeLayout(False)
		Me.ButtonsLayoutPanel.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents lblCustomProductionCaption As Controls.MICaptionLabel
	Friend WithEvents lblObject As Controls.MILabel
	Friend WithEvents tbLocation As Controls.MITextBox
	Friend WithEvents lblOperator As Controls.MILabel
	Friend WithEvents tbOperator As Controls.MITextBox
	Friend WithEvents btnCancel As Controls.MIButton
	Friend WithEvents btnSave As Controls.MIButton
	Friend WithEvents dgMaterials As Controls.MIDataGridViewOperations
	Friend WithEvents dgProducts As Controls.MIDataGridViewOperations
	Friend WithEvents dgMaterialsLots As Controls.MIDataGridViewOperations
	Friend WithEvents dgProductsLots As Controls.MIDataGridViewOperations
    Friend WithEvents btnNote As Controls.MIButton
    Friend WithEvents btnRefresh As Controls.MIButton
    Friend WithEvents btnRecipe As Controls.MIButton
    Friend WithEvents lblTotalAmount As Controls.MILabel
    Friend WithEvents ButtonsLayoutPanel As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents lblMaterialsCount As Controls.MILabel
	Friend WithEvents lblProductsCount As Controls.MILabel
	Friend WithEvents lblDifference As Controls.MILabel
End Class
End Namespace
