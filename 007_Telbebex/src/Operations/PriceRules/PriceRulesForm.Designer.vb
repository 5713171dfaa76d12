Namespace Operations.PriceRules
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PriceRulesForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PriceRulesForm))
        Me.clbRulesNames = New System.Windows.Forms.CheckedListBox()
        Me.rtbRulePreview = New System.Windows.Forms.RichTextBox()
        Me.btnOK = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.tsRules = New Telbebex.Controls.MISkinnedToolBar()
        Me.btnAdd = New Telbebex.Controls.MIToolBarButton()
        Me.btnEdit = New Telbebex.Controls.MIToolBarButton()
        Me.btnCopy = New Telbebex.Controls.MIToolBarButton()
        Me.btnDelete = New Telbebex.Controls.MIToolBarButton()
        Me.ilToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.btnAdvanced = New System.Windows.Forms.ToolStripButton()
        Me.btnApply = New Telbebex.Controls.MIButton()
        Me.btnUp = New Telbebex.Controls.MIButton()
        Me.btnDown = New Telbebex.Controls.MIButton()
        Me.lblRulePreview = New Telbebex.Controls.MILabel()
        Me.btnLocator = New Telbebex.Controls.MIButton()
        Me.btnPrint = New Telbebex.Controls.MIButton()
        Me.cbFilterType = New Telbebex.Controls.MIComboBox()
        Me.btnRefresh = New Telbebex.Controls.MIButton()
        Me.SuspendLayout()
        '
        'clbRulesNames
        '
        Me.clbRulesNames.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbRulesNames.FormattingEnabled = True
        Me.clbRulesNames.Location = New System.Drawing.Point(12, 39)
        Me.clbRulesNames.Name = "clbRulesNames"
        Me.clbRulesNames.Size = New System.Drawing.Size(599, 124)
        Me.clbRulesNames.TabIndex = 0
        '
        'rtbRulePreview
        '
        Me.rtbRulePreview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbRulePreview.Location = New System.Drawing.Point(12, 195)
        Me.rtbRulePreview.Name = "rtbRulePreview"
        Me.rtbRulePreview.Size = New System.Drawing.Size(627, 135)
        Me.rtbRulePreview.TabIndex = 1
        Me.rtbRulePreview.TabStop = False
        Me.rtbRulePreview.Text = ""
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(402, 336)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(483, 336)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Отказ"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'tsRules
        '
        Me.tsRules.AllowDrop = True
        Me.tsRules.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tsRules.BackColor = System.Drawing.SystemColors.Control
        Me.tsRules.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnAdd, Me.btnEdit, Me.btnCopy, Me.btnDelete})
        Me.tsRules.CustomizeModeEnabled = True
        Me.tsRules.DefaultButtonArrangement = Nothing
        Me.tsRules.Divider = False
        Me.tsRules.DropDownArrows = True
        Me.tsRules.GradientBorderFromColor = System.Drawing.SystemColors.ControlLight
        Me.tsRules.GradientBorderToColor = System.Drawing.SystemColors.ControlLightLight
        Me.tsRules.HighlightBorderColor = System.Drawing.SystemColors.ControlDark
        Me.tsRules.ImageList = Me.ilToolBar
        Me.tsRules.Location = New System.Drawing.Point(0, 0)
        Me.tsRules.Name = "tsRules"
        Me.tsRules.ParentControlDock = System.Windows.Forms.DockStyle.Top
        Me.tsRules.SeparatorColor = System.Drawing.SystemColors.ControlDark
        Me.tsRules.ShowToolTips = True
        Me.tsRules.Size = New System.Drawing.Size(651, 26)
        Me.tsRules.TabIndex = 5
        Me.tsRules.TabStop = True
        Me.tsRules.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'btnAdd
        '
        Me.btnAdd.CategoryName = Nothing
        Me.btnAdd.DisplayText = Nothing
        Me.btnAdd.Identifier = Nothing
        Me.btnAdd.ImageIndex = 0
        Me.btnAdd.IsDefault = False
        Me.btnAdd.MITag = Nothing
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.StatusText = Nothing
        Me.btnAdd.Text = "Добавяне на правило..."
        '
        'btnEdit
        '
        Me.btnEdit.CategoryName = Nothing
        Me.btnEdit.DisplayText = Nothing
        Me.btnEdit.Identifier = Nothing
        Me.btnEdit.ImageIndex = 1
        Me.btnEdit.IsDefault = False
        Me.btnEdit.MITag = Nothing
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.StatusText = Nothing
        Me.btnEdit.Text = "Редакция на правило..."
        '
        'btnCopy
        '
        Me.btnCopy.CategoryName = Nothing
        Me.btnCopy.DisplayText = Nothing
        Me.btnCopy.Identifier = Nothing
        Me.btnCopy.ImageIndex = 2
        Me.btnCopy.IsDefault = False
        Me.btnCopy.MITag = Nothing
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.StatusText = Nothing
        Me.btnCopy.Text = "Копиране на правило"
        '
        'btnDelete
        '
        Me.btnDelete.CategoryName = Nothing
        Me.btnDelete.DisplayText = Nothing
        Me.btnDelete.Identifier = Nothing
        Me.btnDelete.ImageIndex = 3
        Me.btnDelete.IsDefault = False
        Me.btnDelete.MITag = Nothing
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.StatusText = Nothing
        Me.btnDelete.Text = "Изтриване на правило"
        '
        'ilToolBar
        '
        Me.ilToolBar.ImageStream = CType(resources.GetObject("ilToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilToolBar.TransparentColor = System.Drawing.Color.Transparent
        Me.ilToolBar.Images.SetKeyName(0, "btnadd.png")
        Me.ilToolBar.Images.SetKeyName(1, "btnedit.png")
        Me.ilToolBar.Images.SetKeyName(2, "btncopy.png")
        Me.ilToolBar.Images.SetKeyName(3, "btndelete.png")
        '
        'btnAdvanced
        '
        Me.btnAdvanced.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnAdvanced.Image = CType(resources.GetObject("btnAdvanced.Image"), System.Drawing.Image)
        Me.btnAdvanced.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAdvanced.Name = "btnAdvanced"
        Me.btnAdvanced.Size = New System.Drawing.Size(23, 22)
        Me.btnAdvanced.Text = "Разширени настройки"
        Me.btnAdvanced.Visible = False
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnApply.IsComboButton = False
        Me.btnApply.Location = New System.Drawing.Point(564, 336)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 23)
        Me.btnApply.TabIndex = 8
        Me.btnApply.Text = "Приложи"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnUp
        '
        Me.btnUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnUp.Font = New System.Drawing.Font("Times New Roman", 8.25!)
        Me.btnUp.IsComboButton = False
        Me.btnUp.Location = New System.Drawing.Point(617, 78)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(22, 22)
        Me.btnUp.TabIndex = 1
        Me.btnUp.Text = "▲"
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'btnDown
        '
        Me.btnDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDown.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDown.Font = New System.Drawing.Font("Times New Roman", 8.25!)
        Me.btnDown.IsComboButton = False
        Me.btnDown.Location = New System.Drawing.Point(617, 106)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(22, 22)
        Me.btnDown.TabIndex = 2
        Me.btnDown.Text = "▼"
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'lblRulePreview
        '
        Me.lblRulePreview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRulePreview.Location = New System.Drawing.Point(12, 173)
        Me.lblRulePreview.Name = "lblRulePreview"
        Me.lblRulePreview.Size = New System.Drawing.Size(455, 20)
        Me.lblRulePreview.TabIndex = 12
        Me.lblRulePreview.Text = "Преглед на правилото"
        '
        'btnLocator
        '
        Me.btnLocator.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLocator.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnLocator.IsComboButton = False
        Me.btnLocator.Location = New System.Drawing.Point(12, 336)
        Me.btnLocator.Name = "btnLocator"
        Me.btnLocator.Size = New System.Drawing.Size(75, 23)
        Me.btnLocator.TabIndex = 9
        Me.btnLocator.Text = "Локатор"
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPrint.IsComboButton = False
        Me.btnPrint.Location = New System.Drawing.Point(93, 336)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 23)
        Me.btnPrint.TabIndex = 10
        Me.btnPrint.Text = "Печат"
        '
        'cbFilterType
        '
        Me.cbFilterType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbFilterType.BackColor = System.Drawing.SystemColors.Window
        Me.cbFilterType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilterType.FormattingEnabled = True
        Me.cbFilterType.ItemHeight = 13
        Me.cbFilterType.Location = New System.Drawing.Point(473, 168)
        Me.cbFilterType.Name = "cbFilterType"
        Me.cbFilterType.Size = New System.Drawing.Size(138, 21)
        Me.cbFilterType.TabIndex = 3
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnRefresh.Image = Global.Telbebex.My.Resources.Resources.Refresh
        Me.btnRefresh.IsComboButton = False
        Me.btnRefresh.Location = New System.Drawing.Point(617, 167)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(23, 23)
        Me.btnRefresh.TabIndex = 4
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'PriceRulesForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(651, 370)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.cbFilterType)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.lblRulePreview)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.tsRules)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.rtbRulePreview)
        Me.Controls.Add(Me.clbRulesNames)
        Me.Controls.Add(Me.btnLocator)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(667, 408)
        Me.Name = "PriceRulesForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ценови правила"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents clbRulesNames As System.Windows.Forms.CheckedListBox
    Friend WithEvents rtbRulePreview As System.Windows.Forms.RichTextBox
    Friend WithEvents tsRules As Telbebex.Controls.MISkinnedToolBar
    Friend WithEvents btnAdd As Telbebex.Controls.MIToolBarButton
    Friend WithEvents btnEditRule As Telbebex.Controls.MIToolBarButton
    Friend WithEvents btnCopy As Telbebex.Controls.MIToolBarButton
    Friend WithEvents btnDeleteRule As Telbebex.Controls.MIToolBarButton
    Friend WithEvents btnAdvanced As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnOK As Telbebex.Controls.MIButton
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents btnApply As Telbebex.Controls.MIButton
    Friend WithEvents btnUp As Telbebex.Controls.MIButton
    Friend WithEvents btnDown As Telbebex.Controls.MIButton
    Friend WithEvents lblRulePreview As Telbebex.Controls.MILabel
    Friend WithEvents ilToolBar As System.Windows.Forms.ImageList
    Friend WithEvents btnEdit As Telbebex.Controls.MIToolBarButton
    Friend WithEvents btnDelete As Telbebex.Controls.MIToolBarButton
    Friend WithEvents btnLocator As Telbebex.Controls.MIButton
    Friend WithEvents btnPrint As Telbebex.Controls.MIButton
    Friend WithEvents cbFilterType As Telbebex.Controls.MIComboBox
    Friend WithEvents btnRefresh As Telbebex.Controls.MIButton

End Class
End Namespace
