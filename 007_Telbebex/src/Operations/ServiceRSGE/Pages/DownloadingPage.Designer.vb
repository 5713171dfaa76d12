Namespace Operations.ServiceRSGE.Pages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DownloadingPage
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DownloadingPage))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tableLayoutPanel = New Telbebex.Controls.MITableLayoutPanel()
        Me.dgvWaybills = New Telbebex.Controls.MIDataGridView()
        Me.btnDownload = New Telbebex.Controls.MIButton()
        Me.tbDateFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblDateFrom = New Telbebex.Controls.MILabel()
        Me.btnRefresh = New Telbebex.Controls.MIButton()
        Me.tbSellerTIN = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblSellerTIN = New Telbebex.Controls.MILabel()
        Me.tbWaybillNumber = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblWaybillNumber = New Telbebex.Controls.MILabel()
        Me.lblDateTo = New Telbebex.Controls.MILabel()
        Me.tbDateTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.goodsControl = New Telbebex.Operations.ServiceRSGE.Controls.GoodsControl()
        Me.tableLayoutPanel.SuspendLayout()
        CType(Me.dgvWaybills, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tableLayoutPanel
        '
        Me.tableLayoutPanel.BackColor = System.Drawing.SystemColors.Control
        Me.tableLayoutPanel.ColumnCount = 10
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutPanel.Controls.Add(Me.dgvWaybills, 0, 1)
        Me.tableLayoutPanel.Controls.Add(Me.goodsControl, 0, 3)
        Me.tableLayoutPanel.Controls.Add(Me.btnDownload, 9, 0)
        Me.tableLayoutPanel.Controls.Add(Me.tbDateFrom, 1, 0)
        Me.tableLayoutPanel.Controls.Add(Me.lblDateFrom, 0, 0)
        Me.tableLayoutPanel.Controls.Add(Me.btnRefresh, 8, 0)
        Me.tableLayoutPanel.Controls.Add(Me.tbSellerTIN, 7, 0)
        Me.tableLayoutPanel.Controls.Add(Me.lblSellerTIN, 6, 0)
        Me.tableLayoutPanel.Controls.Add(Me.tbWaybillNumber, 5, 0)
        Me.tableLayoutPanel.Controls.Add(Me.lblWaybillNumber, 4, 0)
        Me.tableLayoutPanel.Controls.Add(Me.lblDateTo, 2, 0)
        Me.tableLayoutPanel.Controls.Add(Me.tbDateTo, 3, 0)
        Me.tableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.tableLayoutPanel.Name = "tableLayoutPanel"
        Me.tableLayoutPanel.RowCount = 4
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tableLayoutPanel.Size = New System.Drawing.Size(774, 469)
        Me.tableLayoutPanel.TabIndex = 0
        '
        'dgvWaybills
        '
        Me.dgvWaybills.AllowUserToAddRows = False
        Me.dgvWaybills.AllowUserToDeleteRows = False
        Me.dgvWaybills.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgvWaybills.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvWaybills.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvWaybills.ColumnHeadersHeight = 20
        Me.dgvWaybills.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.tableLayoutPanel.SetColumnSpan(Me.dgvWaybills, 10)
        Me.dgvWaybills.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvWaybills.EnableHeadersVisualStyles = False
        Me.dgvWaybills.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgvWaybills.IsActiveLinkColumns = False
        Me.dgvWaybills.LinkColumnsName = CType(resources.GetObject("dgvWaybills.LinkColumnsName"), System.Collections.Generic.Dictionary(Of String, String))
        Me.dgvWaybills.Location = New System.Drawing.Point(3, 29)
        Me.dgvWaybills.MultiSelect = False
        Me.dgvWaybills.Name = "dgvWaybills"
        Me.dgvWaybills.ReadOnly = True
        Me.dgvWaybills.RowHeadersWidth = 16
        Me.dgvWaybills.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.dgvWaybills.RowsDefaultCellStyle = DataGridViewCellStyle2
        ' Mono draws no text in rows lower than 20.
        Me.dgvWaybills.RowTemplate.Height = 20
        Me.dgvWaybills.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvWaybills.ShowCellToolTips = False
        Me.dgvWaybills.Size = New System.Drawing.Size(768, 253)
        Me.dgvWaybills.StandardTab = True
        Me.dgvWaybills.TabIndex = 17
        Me.dgvWaybills.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.ReportsListTable
        '
        'btnDownload
        '
        Me.btnDownload.AutoSize = True
        Me.btnDownload.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnDownload.IsComboButton = False
        Me.btnDownload.Location = New System.Drawing.Point(624, 0)
        Me.btnDownload.Margin = New System.Windows.Forms.Padding(0)
        Me.btnDownload.Name = "btnDownload"
        Me.btnDownload.Size = New System.Drawing.Size(150, 26)
        Me.btnDownload.TabIndex = 27
        Me.btnDownload.Text = "Downlaod"
        Me.btnDownload.UseVisualStyleBackColor = True
        '
        'tbDateFrom
        '
        Me.tbDateFrom.BrowseButton = True
        Me.tbDateFrom.Cue = Nothing
        Me.tbDateFrom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tbDateFrom.EnableEmpty = False
        Me.tbDateFrom.IsOperational = False
        Me.tbDateFrom.Location = New System.Drawing.Point(30, 6)
        Me.tbDateFrom.Margin = New System.Windows.Forms.Padding(0)
        Me.tbDateFrom.Name = "tbDateFrom"
        Me.tbDateFrom.NumbersOnly = False
        Me.tbDateFrom.Size = New System.Drawing.Size(72, 20)
        Me.tbDateFrom.TabIndex = 14
        Me.tbDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblDateFrom
        '
        Me.lblDateFrom.AutoSize = True
        Me.lblDateFrom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDateFrom.Location = New System.Drawing.Point(0, 3)
        Me.lblDateFrom.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.lblDateFrom.Name = "lblDateFrom"
        Me.lblDateFrom.Size = New System.Drawing.Size(30, 23)
        Me.lblDateFrom.TabIndex = 28
        Me.lblDateFrom.Text = "Date"
        Me.lblDateFrom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnRefresh
        '
        Me.btnRefresh.AutoSize = True
        Me.btnRefresh.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnRefresh.IsComboButton = False
        Me.btnRefresh.Location = New System.Drawing.Point(501, 3)
        Me.btnRefresh.Margin = New System.Windows.Forms.Padding(0)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(120, 23)
        Me.btnRefresh.TabIndex = 31
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'tbSellerTIN
        '
        Me.tbSellerTIN.Browse_Button = Nothing
        Me.tbSellerTIN.BrowseButton = False
        Me.tbSellerTIN.Cue = Nothing
        Me.tbSellerTIN.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tbSellerTIN.EnableEmpty = False
        Me.tbSellerTIN.IsOperational = False
        Me.tbSellerTIN.Location = New System.Drawing.Point(429, 6)
        Me.tbSellerTIN.Margin = New System.Windows.Forms.Padding(0)
        Me.tbSellerTIN.Name = "tbSellerTIN"
        Me.tbSellerTIN.NumbersOnly = False
        Me.tbSellerTIN.Size = New System.Drawing.Size(72, 20)
        Me.tbSellerTIN.TabIndex = 26
        '
        'lblSellerTIN
        '
        Me.lblSellerTIN.AutoSize = True
        Me.lblSellerTIN.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSellerTIN.Location = New System.Drawing.Point(357, 3)
        Me.lblSellerTIN.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.lblSellerTIN.Name = "lblSellerTIN"
        Me.lblSellerTIN.Size = New System.Drawing.Size(72, 23)
        Me.lblSellerTIN.TabIndex = 30
        Me.lblSellerTIN.Text = "Company TIN"
        Me.lblSellerTIN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbWaybillNumber
        '
        Me.tbWaybillNumber.Browse_Button = Nothing
        Me.tbWaybillNumber.BrowseButton = False
        Me.tbWaybillNumber.Cue = Nothing
        Me.tbWaybillNumber.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tbWaybillNumber.EnableEmpty = False
        Me.tbWaybillNumber.IsOperational = False
        Me.tbWaybillNumber.Location = New System.Drawing.Point(285, 6)
        Me.tbWaybillNumber.Margin = New System.Windows.Forms.Padding(0)
        Me.tbWaybillNumber.Name = "tbWaybillNumber"
        Me.tbWaybillNumber.NumbersOnly = False
        Me.tbWaybillNumber.Size = New System.Drawing.Size(72, 20)
        Me.tbWaybillNumber.TabIndex = 25
        '
        'lblWaybillNumber
        '
        Me.lblWaybillNumber.AutoSize = True
        Me.lblWaybillNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblWaybillNumber.Location = New System.Drawing.Point(204, 3)
        Me.lblWaybillNumber.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.lblWaybillNumber.Name = "lblWaybillNumber"
        Me.lblWaybillNumber.Size = New System.Drawing.Size(81, 23)
        Me.lblWaybillNumber.TabIndex = 29
        Me.lblWaybillNumber.Text = "Waybill Number"
        Me.lblWaybillNumber.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDateTo
        '
        Me.lblDateTo.AutoSize = True
        Me.lblDateTo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDateTo.Location = New System.Drawing.Point(102, 3)
        Me.lblDateTo.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.lblDateTo.Name = "lblDateTo"
        Me.lblDateTo.Size = New System.Drawing.Size(30, 23)
        Me.lblDateTo.TabIndex = 28
        Me.lblDateTo.Text = "Date"
        Me.lblDateTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbDateTo
        '
        Me.tbDateTo.Browse_Button = Nothing
        Me.tbDateTo.BrowseButton = True
        Me.tbDateTo.Cue = Nothing
        Me.tbDateTo.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tbDateTo.EnableEmpty = False
        Me.tbDateTo.IsOperational = False
        Me.tbDateTo.Location = New System.Drawing.Point(132, 6)
        Me.tbDateTo.Margin = New System.Windows.Forms.Padding(0)
        Me.tbDateTo.Name = "tbDateTo"
        Me.tbDateTo.NumbersOnly = False
        Me.tbDateTo.Size = New System.Drawing.Size(72, 20)
        Me.tbDateTo.TabIndex = 14
        Me.tbDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'goodsControl
        '
        Me.tableLayoutPanel.SetColumnSpan(Me.goodsControl, 10)
        Me.goodsControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.goodsControl.Location = New System.Drawing.Point(3, 298)
        Me.goodsControl.Name = "goodsControl"
        Me.goodsControl.Size = New System.Drawing.Size(768, 168)
        Me.goodsControl.TabIndex = 24
        '
        'DownloadingPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tableLayoutPanel)
        Me.Name = "DownloadingPage"
        Me.Size = New System.Drawing.Size(774, 469)
        Me.tableLayoutPanel.ResumeLayout(False)
        Me.tableLayoutPanel.PerformLayout()
        CType(Me.dgvWaybills, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tableLayoutPanel As Telbebex.Controls.MITableLayoutPanel
    Friend WithEvents dgvWaybills As Telbebex.Controls.MIDataGridView
    Friend WithEvents tbWaybillNumber As Telbebex.Controls.MITextBox
    Friend WithEvents tbSellerTIN As Telbebex.Controls.MITextBox
    Friend WithEvents btnDownload As Telbebex.Controls.MIButton
    Friend WithEvents tbDateFrom As Telbebex.Controls.MITextBox
    Friend WithEvents lblDateFrom As Telbebex.Controls.MILabel
    Friend WithEvents lblWaybillNumber As Telbebex.Controls.MILabel
    Friend WithEvents lblSellerTIN As Telbebex.Controls.MILabel
    Friend WithEvents goodsControl As Telbebex.Operations.ServiceRSGE.Controls.GoodsControl
    Friend WithEvents btnRefresh As Telbebex.Controls.MIButton
    Friend WithEvents lblDateTo As Telbebex.Controls.MILabel
    Friend WithEvents tbDateTo As Telbebex.Controls.MITextBox

End Class
End Namespace
