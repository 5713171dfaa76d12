Namespace Operations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProductionBaseForm
    Inherits Telbebex.Operations.OperationsForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            If Not (m_production Is Nothing) Then
                m_production.Dispose(disposing)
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
        Me.dgViewRaw = New Telbebex.Controls.MIDataGridViewOperations()
        Me.btnGenerateLot = New Telbebex.Controls.MIButton()
        CType(Me.dgViewRaw, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgViewRaw
        '
        Me.dgViewRaw.AllowNewRow = True
        Me.dgViewRaw.AllowUserToAddRows = False
        Me.dgViewRaw.AllowUserToResizeRows = False
        Me.dgViewRaw.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgViewRaw.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgViewRaw.IsBackgroundImage = False
        Me.dgViewRaw.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgViewRaw.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgViewRaw.EnableHeadersVisualStyles = False
        Me.dgViewRaw.Location = New System.Drawing.Point(12, 130)
        Me.dgViewRaw.Name = "dgViewRaw"
        Me.dgViewRaw.RowHeadersWidth = 21
        Me.dgViewRaw.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgViewRaw.RowTemplate.Height = 18
        Me.dgViewRaw.Size = New System.Drawing.Size(864, 190)
        Me.dgViewRaw.TabIndex = 24
        '
        'btnGenerateLot
        '
        Me.btnGenerateLot.IsComboButton = False
        Me.btnGenerateLot.Location = New System.Drawing.Point(189, 3)
        Me.btnGenerateLot.Name = "btnGenerateLot"
        Me.btnGenerateLot.Size = New System.Drawing.Size(75, 23)
        Me.btnGenerateLot.AutoSize = True
        Me.btnGenerateLot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnGenerateLot.TabIndex = 23
        Me.btnGenerateLot.Enabled = False
        Me.btnGenerateLot.Text = "Генериране"
        '
        'ButtonsLayoutPanel
        '
        Me.ButtonsLayoutPanel.Controls.Add(Me.btnGenerateLot, 2, 0)
        '
        'lblPartner
        '
        Me.lblPartner.Visible = False
        '
        'tbPartner
        '
        Me.tbPartner.Visible = False
        '
        'ProductionBaseForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.dgViewRaw)
        Me.Name = "ProductionBaseForm"
        Me.Controls.SetChildIndex(Me.dgViewRaw, 0)
        CType(Me.dgViewRaw, System.ComponentModel.ISupportInitialize).EndInit()
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents dgViewRaw As Telbebex.Controls.MIDataGridViewOperations
    Friend WithEvents btnGenerateLot As Telbebex.Controls.MIButton
End Class
End Namespace
