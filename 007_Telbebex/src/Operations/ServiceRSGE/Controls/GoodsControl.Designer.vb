Imports Telbebex.Controls

Namespace Operations.ServiceRSGE.Controls

	<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
	Partial Class GoodsControl
		Inherits System.Windows.Forms.UserControl

		'UserControl override dispose to clean up component list.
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
            Dim dataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim resourceManager As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GoodsControl))
            Me.dataGridView = New Telbebex.Controls.MIDataGridView()
            CType(Me.dataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'dataGridView
            '
            Me.dataGridView.AllowUserToAddRows = False
            Me.dataGridView.AllowUserToDeleteRows = False
            Me.dataGridView.AllowUserToOrderColumns = True
            Me.dataGridView.AllowUserToResizeRows = False
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
            Me.dataGridView.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1
            Me.dataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
            Me.dataGridView.ColumnHeadersHeight = 20
            Me.dataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            Me.dataGridView.Dock = System.Windows.Forms.DockStyle.Fill
            Me.dataGridView.EnableHeadersVisualStyles = False
            Me.dataGridView.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
            Me.dataGridView.IsActiveLinkColumns = False
            Me.dataGridView.LinkColumnsName = CType(resourceManager.GetObject("dataGridView.LinkColumnsName"), System.Collections.Generic.Dictionary(Of String, String))
            Me.dataGridView.Location = New System.Drawing.Point(0, 0)
            Me.dataGridView.Name = "dataGridView"
            Me.dataGridView.ReadOnly = True
            Me.dataGridView.RowHeadersWidth = 16
            Me.dataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
            ' Mono draws no text in rows lower than 20.
            Me.dataGridView.RowTemplate.Height = 20
            Me.dataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.dataGridView.ShowCellToolTips = False
            Me.dataGridView.Size = New System.Drawing.Size(715, 328)
            Me.dataGridView.StandardTab = True
            Me.dataGridView.TabIndex = 19
            Me.dataGridView.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.PartnerControl
            '
            'GoodsControl
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.dataGridView)
            Me.Name = "GoodsControl"
            Me.Size = New System.Drawing.Size(715, 328)
            CType(Me.dataGridView, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents dataGridView As Telbebex.Controls.MIDataGridView
    End Class

End Namespace
