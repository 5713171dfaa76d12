Namespace Operations
Partial Class RecipeChooseForm
    Inherits Telbebex.Controls.MIForm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
                If Not m_dataView Is Nothing Then
                    m_dataView.Dispose()
                End If
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RecipeChooseForm))
        Me.btnOK = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.chbFilter = New Telbebex.Controls.MICheckBox()
        Me.rdbByName = New Telbebex.Controls.MIRadioButton()
        Me.rdbByAcct = New Telbebex.Controls.MIRadioButton()
        Me.lblRecipeChooseShortcuts = New Telbebex.Controls.MILabel()
        Me.grpSortOrder = New Telbebex.Controls.MIGroupBox()
        Me.lbSearch = New Telbebex.Controls.MILabel()
        Me.lbSearchText = New Telbebex.Controls.MILabel()
        Me.dgView = New Telbebex.Controls.MIDataGridView()
        Me.grpSortOrder.SuspendLayout()
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(362, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "ОК"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(362, 36)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Отказ"
        Me.TelbebexToolTip.SetToolTip(Me.btnCancel, "Затваря прозореца без избор на рецепта")
        '
        'chbFilter
        '
        Me.chbFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbFilter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbFilter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbFilter.Location = New System.Drawing.Point(356, 388)
        Me.chbFilter.Name = "chbFilter"
        Me.chbFilter.Size = New System.Drawing.Size(72, 16)
        Me.chbFilter.TabIndex = 43
        Me.chbFilter.Text = "филтър"
        Me.TelbebexToolTip.SetToolTip(Me.chbFilter, "Бързо търсене с филтър")
        '
        'rdbByName
        '
        Me.rdbByName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByName.Location = New System.Drawing.Point(4, 32)
        Me.rdbByName.Name = "rdbByName"
        Me.rdbByName.Size = New System.Drawing.Size(80, 16)
        Me.rdbByName.TabIndex = 8
        Me.rdbByName.Text = "Име"
        Me.TelbebexToolTip.SetToolTip(Me.rdbByName, "Сортиране по име на рецепта")
        '
        'rdbByAcct
        '
        Me.rdbByAcct.Checked = True
        Me.rdbByAcct.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByAcct.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByAcct.Location = New System.Drawing.Point(4, 16)
        Me.rdbByAcct.Name = "rdbByAcct"
        Me.rdbByAcct.Size = New System.Drawing.Size(80, 16)
        Me.rdbByAcct.TabIndex = 7
        Me.rdbByAcct.TabStop = True
        Me.rdbByAcct.Text = "Номер"
        Me.TelbebexToolTip.SetToolTip(Me.rdbByAcct, "Сортиране по номер на документ")
        '
        'lblRecipeChooseShortcuts
        '
        Me.lblRecipeChooseShortcuts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRecipeChooseShortcuts.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRecipeChooseShortcuts.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRecipeChooseShortcuts.Location = New System.Drawing.Point(4, 408)
        Me.lblRecipeChooseShortcuts.Name = "lblRecipeChooseShortcuts"
        Me.lblRecipeChooseShortcuts.Size = New System.Drawing.Size(348, 16)
        Me.lblRecipeChooseShortcuts.TabIndex = 41
        Me.lblRecipeChooseShortcuts.Text = "ОК - Enter / Отказ - Esc"
        Me.lblRecipeChooseShortcuts.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpSortOrder
        '
        Me.grpSortOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSortOrder.Controls.Add(Me.rdbByName)
        Me.grpSortOrder.Controls.Add(Me.rdbByAcct)
        Me.grpSortOrder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSortOrder.Location = New System.Drawing.Point(354, 296)
        Me.grpSortOrder.Name = "grpSortOrder"
        Me.grpSortOrder.Size = New System.Drawing.Size(88, 50)
        Me.grpSortOrder.TabIndex = 42
        Me.grpSortOrder.TabStop = False
        Me.grpSortOrder.Text = "Сортиране"
        '
        'lbSearch
        '
        Me.lbSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbSearch.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbSearch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbSearch.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbSearch.Location = New System.Drawing.Point(354, 368)
        Me.lbSearch.Name = "lbSearch"
        Me.lbSearch.Size = New System.Drawing.Size(86, 16)
        Me.lbSearch.TabIndex = 45
        '
        'lbSearchText
        '
        Me.lbSearchText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbSearchText.AutoSize = True
        Me.lbSearchText.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbSearchText.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbSearchText.Location = New System.Drawing.Point(354, 352)
        Me.lbSearchText.Name = "lbSearchText"
        Me.lbSearchText.Size = New System.Drawing.Size(83, 16)
        Me.lbSearchText.TabIndex = 44
        Me.lbSearchText.Text = "Бързо търсене"
        '
        'dgView
        '
        Me.dgView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgView.Location = New System.Drawing.Point(4, 8)
        Me.dgView.Name = "dgView"
        Me.dgView.Size = New System.Drawing.Size(348, 396)
        Me.dgView.TabIndex = 46
        Me.dgView.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.Standard
        '
        'RecipeChooseForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(444, 427)
        Me.Controls.Add(Me.dgView)
        Me.Controls.Add(Me.lbSearch)
        Me.Controls.Add(Me.lbSearchText)
        Me.Controls.Add(Me.chbFilter)
        Me.Controls.Add(Me.grpSortOrder)
        Me.Controls.Add(Me.lblRecipeChooseShortcuts)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.KeyPreview = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(452, 454)
        Me.Name = "RecipeChooseForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Избор на рецепта"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.grpSortOrder.ResumeLayout(False)
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As Telbebex.Controls.MIButton
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
    Protected WithEvents lblRecipeChooseShortcuts As Telbebex.Controls.MILabel
    Friend WithEvents grpSortOrder As Telbebex.Controls.MIGroupBox
    Friend WithEvents rdbByName As Telbebex.Controls.MIRadioButton
    Friend WithEvents rdbByAcct As Telbebex.Controls.MIRadioButton
    Friend WithEvents lbSearch As Telbebex.Controls.MILabel
    Friend WithEvents lbSearchText As Telbebex.Controls.MILabel
    Friend WithEvents chbFilter As Telbebex.Controls.MICheckBox
    Friend WithEvents dgView As Telbebex.Controls.MIDataGridView

End Class
End Namespace
