Imports Telbebex.Controls
Namespace Operations
Partial Class RecipeForm
    Inherits Telbebex.Controls.MIForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Protected WithEvents lblRecipesShortcuts As MILabel
    Friend WithEvents dgView As Telbebex.Controls.MIDataGridViewOperations
    Friend WithEvents btnSave As Telbebex.Controls.MIButton
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents btnApply As Telbebex.Controls.MIButton
    Friend WithEvents lblRawMaterials As Telbebex.Controls.MILabel
    Friend WithEvents tbGood As Telbebex.Controls.MITextBox
    Friend WithEvents lblRecipeProduct As Telbebex.Controls.MILabel
    Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents lblTotal As Telbebex.Controls.MILabel
    Friend WithEvents lblCurrentCostTotal As Telbebex.Controls.MILabel

    ''' <summary>
    '''  Destructor
    ''' </summary>
    ''' <param name="disposing">  Must be always "True" because destructor is fired by the user</param>
    ''' <remarks></remarks>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If

            If dgView.Rows.Count > 0 Then
                For Each row As DataGridViewRow In dgView.Rows
                    For Each column As DataGridViewColumn In dgView.Columns
                        If TypeOf dgView.Item(column.Index, row.Index) Is ComboBoxCell Then
                            RemoveHandler CType(dgView.Item(column.Index, row.Index), ComboBoxCell).SelectedIndexChanged, AddressOf MeasureChanged
                        End If
                        If TypeOf dgView.Rows(row.Index).Cells(column.Index) Is TextBoxCell Then
                            RemoveHandler CType(dgView.Item(column.Index, row.Index), TextBoxCell).OwnKeyDown, AddressOf dgView_OwnKeyDown
                        End If
                    Next
                Next
            End If

            dgView.EndEdit()
            dgView.ClearSelection()

        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified without using the Code Editor.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RecipeForm))
        Me.dgView = New Telbebex.Controls.MIDataGridViewOperations()
        Me.btnSave = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.btnApply = New Telbebex.Controls.MIButton()
        Me.lblRecipesShortcuts = New Telbebex.Controls.MILabel()
        Me.lblRawMaterials = New Telbebex.Controls.MILabel()
        Me.tbGood = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblRecipeProduct = New Telbebex.Controls.MILabel()
        Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblTotal = New Telbebex.Controls.MILabel()
        Me.lblCurrentCostTotal = New Telbebex.Controls.MILabel()
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgView
        '
        Me.dgView.AllowNewRow = True
        Me.dgView.AllowUserToAddRows = False
        Me.dgView.AllowUserToResizeRows = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgView.EnableHeadersVisualStyles = False
        Me.dgView.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgView.Location = New System.Drawing.Point(3, 88)
        Me.dgView.Name = "dgView"
        Me.dgView.RowHeadersWidth = 21
        Me.dgView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgView.RowTemplate.Height = 18
        Me.dgView.Size = New System.Drawing.Size(494, 272)
        Me.dgView.TabIndex = 1
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSave.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSave.IsComboButton = False
        Me.btnSave.Location = New System.Drawing.Point(506, 6)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "Запис"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(506, 33)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Отказ"
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnApply.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnApply.IsComboButton = False
        Me.btnApply.Location = New System.Drawing.Point(506, 60)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 23)
        Me.btnApply.TabIndex = 4
        Me.btnApply.Text = "Приложи"
        '
        'lblRecipesShortcuts
        '
        Me.lblRecipesShortcuts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRecipesShortcuts.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRecipesShortcuts.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRecipesShortcuts.Location = New System.Drawing.Point(3, 363)
        Me.lblRecipesShortcuts.Name = "lblRecipesShortcuts"
        Me.lblRecipesShortcuts.Size = New System.Drawing.Size(415, 16)
        Me.lblRecipesShortcuts.TabIndex = 27
        Me.lblRecipesShortcuts.Text = "Приложи - F9 / Отказ - Esc"
        Me.lblRecipesShortcuts.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRawMaterials
        '
        Me.lblRawMaterials.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRawMaterials.Location = New System.Drawing.Point(6, 70)
        Me.lblRawMaterials.Name = "lblRawMaterials"
        Me.lblRawMaterials.Size = New System.Drawing.Size(240, 16)
        Me.lblRawMaterials.TabIndex = 28
        Me.lblRawMaterials.Text = "Суровини в рецептата"
        '
        'tbGood
        '
        Me.tbGood.AcceptsReturn = True
        Me.tbGood.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbGood.BrowseButton = True
        Me.tbGood.EnableEmpty = False
        Me.tbGood.IsOperational = False
        Me.tbGood.Location = New System.Drawing.Point(3, 24)
        Me.tbGood.Name = "tbGood"
        Me.tbGood.NumbersOnly = False
        Me.tbGood.Size = New System.Drawing.Size(494, 20)
        Me.tbGood.TabIndex = 0
        '
        'lblRecipeProduct
        '
        Me.lblRecipeProduct.AutoSize = True
        Me.lblRecipeProduct.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRecipeProduct.Location = New System.Drawing.Point(6, 6)
        Me.lblRecipeProduct.Name = "lblRecipeProduct"
        Me.lblRecipeProduct.Size = New System.Drawing.Size(180, 16)
        Me.lblRecipeProduct.TabIndex = 30
        Me.lblRecipeProduct.Text = "Стока по рецепта (продукт)"
        '
        'lblTotal
        '
        Me.lblTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotal.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblTotal.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTotal.Location = New System.Drawing.Point(267, 50)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(230, 16)
        Me.lblTotal.Text = "Общо"
        Me.lblTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCurrentCostTotal
        '
        Me.lblCurrentCostTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCurrentCostTotal.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblCurrentCostTotal.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCurrentCostTotal.Location = New System.Drawing.Point(207, 68)
        Me.lblCurrentCostTotal.Name = "lblCurrentCostTotal"
        Me.lblCurrentCostTotal.Size = New System.Drawing.Size(290, 16)
        Me.lblCurrentCostTotal.TabIndex = 31
        Me.lblCurrentCostTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RecipeForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(590, 383)
        Me.Controls.Add(Me.lblTotal)
        Me.Controls.Add(Me.lblCurrentCostTotal)
        Me.Controls.Add(Me.lblRecipeProduct)
        Me.Controls.Add(Me.tbGood)
        Me.Controls.Add(Me.lblRawMaterials)
        Me.Controls.Add(Me.lblRecipesShortcuts)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.dgView)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(590, 410)
        Me.Name = "RecipeForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Рецепти"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
