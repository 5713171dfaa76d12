Namespace Operations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LotForm
    Inherits Controls.MIForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            If dvgoodLots IsNot Nothing Then
                dvgoodLots.Dispose()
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgView = New Controls.MIDataGridView()
        Me.btnOK = New Controls.MIButton()
        Me.btnCancel = New Controls.MIButton()
        Me.lblGoodName = New Controls.MILabel()
        Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.lbSearch = New Controls.MILabel()
        Me.lblTotal = New Controls.MILabel()
        Me.tlpQuantities = New Controls.MITableLayoutPanel()
        Me.lblDifference = New Controls.MILabel()
        Me.lblBase = New Controls.MILabel()
        Me.chbSearchText = New Controls.MICheckBox()
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpQuantities.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgView
        '
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(235, 235, 235)
        Me.dgView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgView.GridColor = System.Drawing.Color.FromArgb(212, 208, 200)
        Me.dgView.Location = New System.Drawing.Point(4, 32)
        Me.dgView.Name = "dgView"
        Me.dgView.Size = New System.Drawing.Size(600, 227)
        Me.dgView.TabIndex = 0
        Me.dgView.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.Documents
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(610, 32)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(103, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(610, 60)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(103, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Отказ"
        '
        'lblGoodName
        '
        Me.lblGoodName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblGoodName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblGoodName.Location = New System.Drawing.Point(4, 4)
        Me.lblGoodName.Name = "lblGoodName"
        Me.lblGoodName.Size = New System.Drawing.Size(600, 22)
        Me.lblGoodName.TabIndex = 3
        Me.lblGoodName.Text = "Име на стока"
        Me.lblGoodName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbSearch
        '
        Me.lbSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbSearch.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbSearch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbSearch.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbSearch.Location = New System.Drawing.Point(610, 243)
        Me.lbSearch.Name = "lbSearch"
        Me.lbSearch.Size = New System.Drawing.Size(103, 16)
        Me.lbSearch.TabIndex = 43
        '
        'lblTotal
        '
        Me.lblTotal.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblTotal.AutoSize = True
        Me.lblTotal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblTotal.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblTotal.Location = New System.Drawing.Point(548, 1)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(49, 19)
        Me.lblTotal.TabIndex = 44
        Me.lblTotal.Text = "Общо"
        Me.lblTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tlpQuantities
        '
        Me.tlpQuantities.BackColor = System.Drawing.SystemColors.Control
        Me.tlpQuantities.ColumnCount = 3
        Me.tlpQuantities.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpQuantities.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpQuantities.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpQuantities.Controls.Add(Me.lblTotal, 2, 0)
        Me.tlpQuantities.Controls.Add(Me.lblDifference, 1, 0)
        Me.tlpQuantities.Controls.Add(Me.lblBase, 0, 0)
        Me.tlpQuantities.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.tlpQuantities.Location = New System.Drawing.Point(4, 262)
        Me.tlpQuantities.Name = "tlpQuantities"
        Me.tlpQuantities.RowCount = 1
        Me.tlpQuantities.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpQuantities.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.tlpQuantities.Size = New System.Drawing.Size(600, 22)
        Me.tlpQuantities.TabIndex = 45
        '
        'lblDifference
        '
        Me.lblDifference.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblDifference.AutoSize = True
        Me.lblDifference.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDifference.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblDifference.Location = New System.Drawing.Point(266, 1)
        Me.lblDifference.Name = "lblDifference"
        Me.lblDifference.Size = New System.Drawing.Size(67, 19)
        Me.lblDifference.TabIndex = 45
        Me.lblDifference.Text = "Разлика"
        Me.lblDifference.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBase
        '
        Me.lblBase.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblBase.AutoSize = True
        Me.lblBase.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblBase.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblBase.Location = New System.Drawing.Point(3, 1)
        Me.lblBase.Name = "lblBase"
        Me.lblBase.Size = New System.Drawing.Size(59, 19)
        Me.lblBase.TabIndex = 46
        Me.lblBase.Text = "Базово"
        Me.lblBase.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chbSearchText
        '
        Me.chbSearchText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chbSearchText.AutoEllipsis = True
        Me.chbSearchText.AutoSize = True
        Me.chbSearchText.Checked = True
        Me.chbSearchText.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbSearchText.Location = New System.Drawing.Point(610, 223)
        Me.chbSearchText.Name = "chbSearchText"
        Me.chbSearchText.Size = New System.Drawing.Size(103, 17)
        Me.chbSearchText.TabIndex = 46
        Me.chbSearchText.Text = "Бързо търсене"
        Me.chbSearchText.UseVisualStyleBackColor = True
        '
        'LotForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(718, 284)
        Me.Controls.Add(Me.chbSearchText)
        Me.Controls.Add(Me.tlpQuantities)
        Me.Controls.Add(Me.lbSearch)
        Me.Controls.Add(Me.lblGoodName)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.dgView)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LotForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Избор на партида"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpQuantities.ResumeLayout(False)
        Me.tlpQuantities.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgView As Controls.MIDataGridView
    Friend WithEvents btnOK As Controls.MIButton
    Friend WithEvents lblGoodName As Controls.MILabel
    Friend WithEvents btnCancel As Controls.MIButton
    Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents lbSearch As Controls.MILabel
    Friend WithEvents lblTotal As Controls.MILabel
    Friend WithEvents tlpQuantities As Controls.MITableLayoutPanel
    Friend WithEvents lblDifference As Controls.MILabel
    Friend WithEvents lblBase As Controls.MILabel
    Friend WithEvents chbSearchText As Controls.MICheckBox
End Class
End Namespace
