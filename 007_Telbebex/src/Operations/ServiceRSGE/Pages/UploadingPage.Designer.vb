Namespace Operations.ServiceRSGE.Pages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UploadingPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UploadingPage))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lblFilters = New Telbebex.Controls.MILabel()
        Me.tbDateTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.btnUpload = New Telbebex.Controls.MIButton()
        Me.lblDateTo = New Telbebex.Controls.MILabel()
        Me.lblStatus = New Telbebex.Controls.MILabel()
        Me.tbDateFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbTransportEnd = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblDateFrom = New Telbebex.Controls.MILabel()
        Me.lblTransportEnd = New Telbebex.Controls.MILabel()
        Me.tbBuyerTIN = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblBuyerTIN = New Telbebex.Controls.MILabel()
        Me.tbBuyerName = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblBuyerName = New Telbebex.Controls.MILabel()
        Me.lblSellerName = New Telbebex.Controls.MILabel()
        Me.tbSellerTIN = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblSellerTIN = New Telbebex.Controls.MILabel()
        Me.cmbStatus = New Telbebex.Controls.MIComboBox()
        Me.tbTransportStart = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblTransportStart = New Telbebex.Controls.MILabel()
        Me.tbVehicle = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblVehicle = New Telbebex.Controls.MILabel()
        Me.lblDriverName = New Telbebex.Controls.MILabel()
        Me.lblWaybillType = New Telbebex.Controls.MILabel()
        Me.tbDriverTIN = New Telbebex.Controls.MITextBox(Me.components)
        Me.cmbType = New Telbebex.Controls.MIComboBox()
        Me.cmbTransportType = New Telbebex.Controls.MIComboBox()
        Me.lblTransportType = New Telbebex.Controls.MILabel()
        Me.tbSellerName = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblDriverTIN = New Telbebex.Controls.MILabel()
        Me.tbDriverName = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbNote = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblNote = New Telbebex.Controls.MILabel()
        Me.tableLayoutPanel = New Telbebex.Controls.MITableLayoutPanel()
        Me.dataGridView = New Telbebex.Controls.MIDataGridView()
        Me.tableLayoutPanel.SuspendLayout()
        CType(Me.dataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblFilters
        '
        Me.lblFilters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFilters.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblFilters.Location = New System.Drawing.Point(675, 71)
        Me.lblFilters.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblFilters.Name = "lblFilters"
        Me.lblFilters.Size = New System.Drawing.Size(214, 23)
        Me.lblFilters.TabIndex = 31
        Me.lblFilters.Text = "Filters"
        Me.lblFilters.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbDateTo
        '
        Me.tbDateTo.BrowseButton = True
        Me.tbDateTo.Cue = Nothing
        Me.tbDateTo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbDateTo.EnableEmpty = False
        Me.tbDateTo.IsOperational = False
        Me.tbDateTo.Location = New System.Drawing.Point(675, 163)
        Me.tbDateTo.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tbDateTo.Name = "tbDateTo"
        Me.tbDateTo.NumbersOnly = False
        Me.tbDateTo.Size = New System.Drawing.Size(214, 20)
        Me.tbDateTo.TabIndex = 15
        Me.tbDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnUpload
        '
        Me.btnUpload.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnUpload.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnUpload.IsComboButton = False
        Me.btnUpload.Location = New System.Drawing.Point(675, 192)
        Me.btnUpload.Margin = New System.Windows.Forms.Padding(6)
        Me.btnUpload.Name = "btnUpload"
        Me.tableLayoutPanel.SetRowSpan(Me.btnUpload, 2)
        Me.btnUpload.Size = New System.Drawing.Size(214, 36)
        Me.btnUpload.TabIndex = 16
        Me.btnUpload.Text = "Upload"
        Me.btnUpload.UseVisualStyleBackColor = True
        '
        'lblDateTo
        '
        Me.lblDateTo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDateTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblDateTo.Location = New System.Drawing.Point(675, 140)
        Me.lblDateTo.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblDateTo.Name = "lblDateTo"
        Me.lblDateTo.Size = New System.Drawing.Size(214, 23)
        Me.lblDateTo.TabIndex = 26
        Me.lblDateTo.Text = "Period to"
        Me.lblDateTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStatus
        '
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(223, 0)
        Me.lblStatus.Margin = New System.Windows.Forms.Padding(0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(223, 23)
        Me.lblStatus.TabIndex = 7
        Me.lblStatus.Text = "Status"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbDateFrom
        '
        Me.tbDateFrom.BrowseButton = True
        Me.tbDateFrom.Cue = Nothing
        Me.tbDateFrom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbDateFrom.EnableEmpty = False
        Me.tbDateFrom.IsOperational = False
        Me.tbDateFrom.Location = New System.Drawing.Point(675, 117)
        Me.tbDateFrom.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tbDateFrom.Name = "tbDateFrom"
        Me.tbDateFrom.NumbersOnly = False
        Me.tbDateFrom.Size = New System.Drawing.Size(214, 20)
        Me.tbDateFrom.TabIndex = 14
        Me.tbDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbTransportEnd
        '
        Me.tbTransportEnd.Browse_Button = Nothing
        Me.tbTransportEnd.BrowseButton = False
        Me.tableLayoutPanel.SetColumnSpan(Me.tbTransportEnd, 2)
        Me.tbTransportEnd.Cue = Nothing
        Me.tbTransportEnd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbTransportEnd.EnableEmpty = False
        Me.tbTransportEnd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbTransportEnd.IsOperational = False
        Me.tbTransportEnd.Location = New System.Drawing.Point(6, 209)
        Me.tbTransportEnd.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tbTransportEnd.Name = "tbTransportEnd"
        Me.tbTransportEnd.NumbersOnly = False
        Me.tbTransportEnd.Size = New System.Drawing.Size(434, 21)
        Me.tbTransportEnd.TabIndex = 12
        Me.tbTransportEnd.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblDateFrom
        '
        Me.lblDateFrom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDateFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblDateFrom.Location = New System.Drawing.Point(675, 94)
        Me.lblDateFrom.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblDateFrom.Name = "lblDateFrom"
        Me.lblDateFrom.Size = New System.Drawing.Size(214, 23)
        Me.lblDateFrom.TabIndex = 25
        Me.lblDateFrom.Text = "Period from"
        Me.lblDateFrom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTransportEnd
        '
        Me.tableLayoutPanel.SetColumnSpan(Me.lblTransportEnd, 2)
        Me.lblTransportEnd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTransportEnd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblTransportEnd.Location = New System.Drawing.Point(0, 186)
        Me.lblTransportEnd.Margin = New System.Windows.Forms.Padding(0)
        Me.lblTransportEnd.Name = "lblTransportEnd"
        Me.lblTransportEnd.Size = New System.Drawing.Size(446, 23)
        Me.lblTransportEnd.TabIndex = 26
        Me.lblTransportEnd.Text = "Buyer Address (Transportation End Place)"
        Me.lblTransportEnd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbBuyerTIN
        '
        Me.tbBuyerTIN.Browse_Button = Nothing
        Me.tbBuyerTIN.BrowseButton = False
        Me.tbBuyerTIN.Cue = Nothing
        Me.tbBuyerTIN.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbBuyerTIN.EnableEmpty = False
        Me.tbBuyerTIN.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbBuyerTIN.IsOperational = False
        Me.tbBuyerTIN.Location = New System.Drawing.Point(229, 163)
        Me.tbBuyerTIN.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tbBuyerTIN.Name = "tbBuyerTIN"
        Me.tbBuyerTIN.NumbersOnly = False
        Me.tbBuyerTIN.Size = New System.Drawing.Size(211, 21)
        Me.tbBuyerTIN.TabIndex = 10
        Me.tbBuyerTIN.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblBuyerTIN
        '
        Me.lblBuyerTIN.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblBuyerTIN.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblBuyerTIN.Location = New System.Drawing.Point(223, 140)
        Me.lblBuyerTIN.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBuyerTIN.Name = "lblBuyerTIN"
        Me.lblBuyerTIN.Size = New System.Drawing.Size(223, 23)
        Me.lblBuyerTIN.TabIndex = 17
        Me.lblBuyerTIN.Text = "Buyer TIN"
        Me.lblBuyerTIN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbBuyerName
        '
        Me.tbBuyerName.Browse_Button = Nothing
        Me.tbBuyerName.BrowseButton = False
        Me.tbBuyerName.Cue = Nothing
        Me.tbBuyerName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbBuyerName.EnableEmpty = False
        Me.tbBuyerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbBuyerName.IsOperational = False
        Me.tbBuyerName.Location = New System.Drawing.Point(6, 163)
        Me.tbBuyerName.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tbBuyerName.Name = "tbBuyerName"
        Me.tbBuyerName.NumbersOnly = False
        Me.tbBuyerName.Size = New System.Drawing.Size(211, 21)
        Me.tbBuyerName.TabIndex = 9
        Me.tbBuyerName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblBuyerName
        '
        Me.lblBuyerName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblBuyerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblBuyerName.Location = New System.Drawing.Point(0, 140)
        Me.lblBuyerName.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBuyerName.Name = "lblBuyerName"
        Me.lblBuyerName.Size = New System.Drawing.Size(223, 23)
        Me.lblBuyerName.TabIndex = 9
        Me.lblBuyerName.Text = "Buyer Name"
        Me.lblBuyerName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSellerName
        '
        Me.lblSellerName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSellerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblSellerName.Location = New System.Drawing.Point(0, 48)
        Me.lblSellerName.Margin = New System.Windows.Forms.Padding(0)
        Me.lblSellerName.Name = "lblSellerName"
        Me.lblSellerName.Size = New System.Drawing.Size(223, 23)
        Me.lblSellerName.TabIndex = 0
        Me.lblSellerName.Text = "Seller Name"
        Me.lblSellerName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbSellerTIN
        '
        Me.tbSellerTIN.Browse_Button = Nothing
        Me.tbSellerTIN.BrowseButton = False
        Me.tbSellerTIN.Cue = Nothing
        Me.tbSellerTIN.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbSellerTIN.EnableEmpty = False
        Me.tbSellerTIN.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbSellerTIN.IsOperational = False
        Me.tbSellerTIN.Location = New System.Drawing.Point(229, 71)
        Me.tbSellerTIN.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tbSellerTIN.Name = "tbSellerTIN"
        Me.tbSellerTIN.NumbersOnly = False
        Me.tbSellerTIN.Size = New System.Drawing.Size(211, 21)
        Me.tbSellerTIN.TabIndex = 5
        Me.tbSellerTIN.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblSellerTIN
        '
        Me.lblSellerTIN.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSellerTIN.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblSellerTIN.Location = New System.Drawing.Point(223, 48)
        Me.lblSellerTIN.Margin = New System.Windows.Forms.Padding(0)
        Me.lblSellerTIN.Name = "lblSellerTIN"
        Me.lblSellerTIN.Size = New System.Drawing.Size(223, 23)
        Me.lblSellerTIN.TabIndex = 5
        Me.lblSellerTIN.Text = "Seller TIN"
        Me.lblSellerTIN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbStatus
        '
        Me.cmbStatus.BackColor = System.Drawing.SystemColors.Window
        Me.cmbStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cmbStatus.FormattingEnabled = True
        Me.cmbStatus.ItemHeight = 15
        Me.cmbStatus.Location = New System.Drawing.Point(229, 23)
        Me.cmbStatus.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.cmbStatus.Name = "cmbStatus"
        Me.cmbStatus.Size = New System.Drawing.Size(211, 23)
        Me.cmbStatus.TabIndex = 2
        '
        'tbTransportStart
        '
        Me.tbTransportStart.Browse_Button = Nothing
        Me.tbTransportStart.BrowseButton = False
        Me.tableLayoutPanel.SetColumnSpan(Me.tbTransportStart, 2)
        Me.tbTransportStart.Cue = Nothing
        Me.tbTransportStart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbTransportStart.EnableEmpty = False
        Me.tbTransportStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbTransportStart.IsOperational = False
        Me.tbTransportStart.Location = New System.Drawing.Point(6, 117)
        Me.tbTransportStart.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tbTransportStart.Name = "tbTransportStart"
        Me.tbTransportStart.NumbersOnly = False
        Me.tbTransportStart.Size = New System.Drawing.Size(434, 21)
        Me.tbTransportStart.TabIndex = 7
        Me.tbTransportStart.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblTransportStart
        '
        Me.tableLayoutPanel.SetColumnSpan(Me.lblTransportStart, 2)
        Me.lblTransportStart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTransportStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblTransportStart.Location = New System.Drawing.Point(0, 94)
        Me.lblTransportStart.Margin = New System.Windows.Forms.Padding(0)
        Me.lblTransportStart.Name = "lblTransportStart"
        Me.lblTransportStart.Size = New System.Drawing.Size(446, 23)
        Me.lblTransportStart.TabIndex = 24
        Me.lblTransportStart.Text = "Seller Address (Transportation Start Place)"
        Me.lblTransportStart.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbVehicle
        '
        Me.tbVehicle.Browse_Button = Nothing
        Me.tbVehicle.BrowseButton = False
        Me.tbVehicle.Cue = Nothing
        Me.tbVehicle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbVehicle.EnableEmpty = False
        Me.tbVehicle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbVehicle.IsOperational = False
        Me.tbVehicle.Location = New System.Drawing.Point(452, 163)
        Me.tbVehicle.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tbVehicle.Name = "tbVehicle"
        Me.tbVehicle.NumbersOnly = False
        Me.tbVehicle.Size = New System.Drawing.Size(211, 21)
        Me.tbVehicle.TabIndex = 11
        Me.tbVehicle.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblVehicle
        '
        Me.lblVehicle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblVehicle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblVehicle.Location = New System.Drawing.Point(446, 140)
        Me.lblVehicle.Margin = New System.Windows.Forms.Padding(0)
        Me.lblVehicle.Name = "lblVehicle"
        Me.lblVehicle.Size = New System.Drawing.Size(223, 23)
        Me.lblVehicle.TabIndex = 22
        Me.lblVehicle.Text = "Vehicle ID"
        Me.lblVehicle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDriverName
        '
        Me.lblDriverName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDriverName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblDriverName.Location = New System.Drawing.Point(446, 94)
        Me.lblDriverName.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDriverName.Name = "lblDriverName"
        Me.lblDriverName.Size = New System.Drawing.Size(223, 23)
        Me.lblDriverName.TabIndex = 30
        Me.lblDriverName.Text = "Driver name"
        Me.lblDriverName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWaybillType
        '
        Me.lblWaybillType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblWaybillType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblWaybillType.Location = New System.Drawing.Point(0, 0)
        Me.lblWaybillType.Margin = New System.Windows.Forms.Padding(0)
        Me.lblWaybillType.Name = "lblWaybillType"
        Me.lblWaybillType.Size = New System.Drawing.Size(223, 23)
        Me.lblWaybillType.TabIndex = 1
        Me.lblWaybillType.Text = "Waybill type"
        Me.lblWaybillType.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbDriverTIN
        '
        Me.tbDriverTIN.Browse_Button = Nothing
        Me.tbDriverTIN.BrowseButton = False
        Me.tbDriverTIN.Cue = Nothing
        Me.tbDriverTIN.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbDriverTIN.EnableEmpty = False
        Me.tbDriverTIN.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbDriverTIN.IsOperational = False
        Me.tbDriverTIN.Location = New System.Drawing.Point(452, 71)
        Me.tbDriverTIN.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tbDriverTIN.Name = "tbDriverTIN"
        Me.tbDriverTIN.NumbersOnly = False
        Me.tbDriverTIN.Size = New System.Drawing.Size(211, 21)
        Me.tbDriverTIN.TabIndex = 6
        Me.tbDriverTIN.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmbType
        '
        Me.cmbType.BackColor = System.Drawing.SystemColors.Window
        Me.cmbType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.ItemHeight = 15
        Me.cmbType.Location = New System.Drawing.Point(6, 23)
        Me.cmbType.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(211, 23)
        Me.cmbType.TabIndex = 1
        '
        'cmbTransportType
        '
        Me.cmbTransportType.BackColor = System.Drawing.SystemColors.Window
        Me.cmbTransportType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbTransportType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTransportType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.cmbTransportType.FormattingEnabled = True
        Me.cmbTransportType.ItemHeight = 15
        Me.cmbTransportType.Location = New System.Drawing.Point(452, 23)
        Me.cmbTransportType.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.cmbTransportType.Name = "cmbTransportType"
        Me.cmbTransportType.Size = New System.Drawing.Size(211, 23)
        Me.cmbTransportType.TabIndex = 3
        '
        'lblTransportType
        '
        Me.lblTransportType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTransportType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblTransportType.Location = New System.Drawing.Point(446, 0)
        Me.lblTransportType.Margin = New System.Windows.Forms.Padding(0)
        Me.lblTransportType.Name = "lblTransportType"
        Me.lblTransportType.Size = New System.Drawing.Size(223, 23)
        Me.lblTransportType.TabIndex = 14
        Me.lblTransportType.Text = "Type of transportation"
        Me.lblTransportType.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbSellerName
        '
        Me.tbSellerName.Browse_Button = Nothing
        Me.tbSellerName.BrowseButton = False
        Me.tbSellerName.Cue = Nothing
        Me.tbSellerName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbSellerName.EnableEmpty = False
        Me.tbSellerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbSellerName.IsOperational = False
        Me.tbSellerName.Location = New System.Drawing.Point(6, 71)
        Me.tbSellerName.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tbSellerName.Name = "tbSellerName"
        Me.tbSellerName.NumbersOnly = False
        Me.tbSellerName.Size = New System.Drawing.Size(211, 21)
        Me.tbSellerName.TabIndex = 4
        Me.tbSellerName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblDriverTIN
        '
        Me.lblDriverTIN.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDriverTIN.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblDriverTIN.Location = New System.Drawing.Point(446, 48)
        Me.lblDriverTIN.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDriverTIN.Name = "lblDriverTIN"
        Me.lblDriverTIN.Size = New System.Drawing.Size(223, 23)
        Me.lblDriverTIN.TabIndex = 20
        Me.lblDriverTIN.Text = "Driver TIN"
        Me.lblDriverTIN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbDriverName
        '
        Me.tbDriverName.Browse_Button = Nothing
        Me.tbDriverName.BrowseButton = False
        Me.tbDriverName.Cue = Nothing
        Me.tbDriverName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbDriverName.EnableEmpty = False
        Me.tbDriverName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbDriverName.IsOperational = False
        Me.tbDriverName.Location = New System.Drawing.Point(452, 117)
        Me.tbDriverName.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tbDriverName.Name = "tbDriverName"
        Me.tbDriverName.NumbersOnly = False
        Me.tbDriverName.Size = New System.Drawing.Size(211, 21)
        Me.tbDriverName.TabIndex = 8
        Me.tbDriverName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbNote
        '
        Me.tbNote.Browse_Button = Nothing
        Me.tbNote.BrowseButton = False
        Me.tbNote.Cue = Nothing
        Me.tbNote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbNote.EnableEmpty = False
        Me.tbNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbNote.IsOperational = False
        Me.tbNote.Location = New System.Drawing.Point(452, 209)
        Me.tbNote.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.tbNote.Name = "tbNote"
        Me.tbNote.NumbersOnly = False
        Me.tbNote.Size = New System.Drawing.Size(211, 21)
        Me.tbNote.TabIndex = 13
        Me.tbNote.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblNote
        '
        Me.lblNote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblNote.Location = New System.Drawing.Point(446, 186)
        Me.lblNote.Margin = New System.Windows.Forms.Padding(0)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(223, 23)
        Me.lblNote.TabIndex = 28
        Me.lblNote.Text = "Note"
        Me.lblNote.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tableLayoutPanel
        '
        Me.tableLayoutPanel.BackColor = System.Drawing.SystemColors.Control
        Me.tableLayoutPanel.ColumnCount = 4
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tableLayoutPanel.Controls.Add(Me.lblFilters, 3, 3)
        Me.tableLayoutPanel.Controls.Add(Me.tbDateTo, 3, 7)
        Me.tableLayoutPanel.Controls.Add(Me.btnUpload, 3, 8)
        Me.tableLayoutPanel.Controls.Add(Me.lblDateTo, 3, 6)
        Me.tableLayoutPanel.Controls.Add(Me.lblStatus, 1, 0)
        Me.tableLayoutPanel.Controls.Add(Me.tbDateFrom, 3, 5)
        Me.tableLayoutPanel.Controls.Add(Me.tbTransportEnd, 0, 9)
        Me.tableLayoutPanel.Controls.Add(Me.lblDateFrom, 3, 4)
        Me.tableLayoutPanel.Controls.Add(Me.lblTransportEnd, 0, 8)
        Me.tableLayoutPanel.Controls.Add(Me.tbBuyerTIN, 1, 7)
        Me.tableLayoutPanel.Controls.Add(Me.lblBuyerTIN, 1, 6)
        Me.tableLayoutPanel.Controls.Add(Me.tbBuyerName, 0, 7)
        Me.tableLayoutPanel.Controls.Add(Me.lblBuyerName, 0, 6)
        Me.tableLayoutPanel.Controls.Add(Me.lblSellerName, 0, 2)
        Me.tableLayoutPanel.Controls.Add(Me.tbSellerTIN, 1, 3)
        Me.tableLayoutPanel.Controls.Add(Me.lblSellerTIN, 1, 2)
        Me.tableLayoutPanel.Controls.Add(Me.cmbStatus, 1, 1)
        Me.tableLayoutPanel.Controls.Add(Me.tbTransportStart, 0, 5)
        Me.tableLayoutPanel.Controls.Add(Me.lblTransportStart, 0, 4)
        Me.tableLayoutPanel.Controls.Add(Me.tbVehicle, 2, 7)
        Me.tableLayoutPanel.Controls.Add(Me.lblVehicle, 2, 6)
        Me.tableLayoutPanel.Controls.Add(Me.lblDriverName, 2, 4)
        Me.tableLayoutPanel.Controls.Add(Me.lblWaybillType, 0, 0)
        Me.tableLayoutPanel.Controls.Add(Me.tbDriverTIN, 2, 3)
        Me.tableLayoutPanel.Controls.Add(Me.cmbType, 0, 1)
        Me.tableLayoutPanel.Controls.Add(Me.cmbTransportType, 2, 1)
        Me.tableLayoutPanel.Controls.Add(Me.lblTransportType, 2, 0)
        Me.tableLayoutPanel.Controls.Add(Me.tbSellerName, 0, 3)
        Me.tableLayoutPanel.Controls.Add(Me.lblDriverTIN, 2, 2)
        Me.tableLayoutPanel.Controls.Add(Me.tbDriverName, 2, 5)
        Me.tableLayoutPanel.Controls.Add(Me.tbNote, 2, 9)
        Me.tableLayoutPanel.Controls.Add(Me.lblNote, 2, 8)
        Me.tableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.tableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.tableLayoutPanel.Name = "tableLayoutPanel"
        Me.tableLayoutPanel.RowCount = 10
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tableLayoutPanel.Size = New System.Drawing.Size(895, 234)
        Me.tableLayoutPanel.TabIndex = 12
        '
        'dataGridView
        '
        Me.dataGridView.AllowUserToAddRows = False
        Me.dataGridView.AllowUserToDeleteRows = False
        Me.dataGridView.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dataGridView.ColumnHeadersHeight = 20
        Me.dataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dataGridView.EnableHeadersVisualStyles = False
        Me.dataGridView.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dataGridView.IsActiveLinkColumns = False
        Me.dataGridView.LinkColumnsName = CType(resources.GetObject("dataGridView.LinkColumnsName"), System.Collections.Generic.Dictionary(Of String, String))
        Me.dataGridView.Location = New System.Drawing.Point(0, 234)
        Me.dataGridView.Name = "dataGridView"
        Me.dataGridView.RowHeadersWidth = 16
        Me.dataGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.dataGridView.RowsDefaultCellStyle = DataGridViewCellStyle2
        ' Mono draws no text in rows lower than 20.
        Me.dataGridView.RowTemplate.Height = 20
        Me.dataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dataGridView.ShowCellToolTips = False
        Me.dataGridView.Size = New System.Drawing.Size(895, 311)
        Me.dataGridView.StandardTab = True
        Me.dataGridView.TabIndex = 18
        Me.dataGridView.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.iTableType
        '
        'UploadingPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.dataGridView)
        Me.Controls.Add(Me.tableLayoutPanel)
        Me.Name = "UploadingPage"
        Me.Size = New System.Drawing.Size(895, 545)
        Me.tableLayoutPanel.ResumeLayout(False)
        Me.tableLayoutPanel.PerformLayout()
        CType(Me.dataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblFilters As Telbebex.Controls.MILabel
    Friend WithEvents tbDateTo As Telbebex.Controls.MITextBox
    Friend WithEvents btnUpload As Telbebex.Controls.MIButton
    Friend WithEvents tableLayoutPanel As Telbebex.Controls.MITableLayoutPanel
    Friend WithEvents lblDateTo As Telbebex.Controls.MILabel
    Friend WithEvents lblStatus As Telbebex.Controls.MILabel
    Friend WithEvents tbDateFrom As Telbebex.Controls.MITextBox
    Friend WithEvents tbTransportEnd As Telbebex.Controls.MITextBox
    Friend WithEvents lblDateFrom As Telbebex.Controls.MILabel
    Friend WithEvents lblTransportEnd As Telbebex.Controls.MILabel
    Friend WithEvents tbBuyerTIN As Telbebex.Controls.MITextBox
    Friend WithEvents lblBuyerTIN As Telbebex.Controls.MILabel
    Friend WithEvents tbBuyerName As Telbebex.Controls.MITextBox
    Friend WithEvents lblBuyerName As Telbebex.Controls.MILabel
    Friend WithEvents lblSellerName As Telbebex.Controls.MILabel
    Friend WithEvents tbSellerTIN As Telbebex.Controls.MITextBox
    Friend WithEvents lblSellerTIN As Telbebex.Controls.MILabel
    Friend WithEvents cmbStatus As Telbebex.Controls.MIComboBox
    Friend WithEvents tbTransportStart As Telbebex.Controls.MITextBox
    Friend WithEvents lblTransportStart As Telbebex.Controls.MILabel
    Friend WithEvents tbVehicle As Telbebex.Controls.MITextBox
    Friend WithEvents lblVehicle As Telbebex.Controls.MILabel
    Friend WithEvents lblDriverName As Telbebex.Controls.MILabel
    Friend WithEvents lblWaybillType As Telbebex.Controls.MILabel
    Friend WithEvents tbDriverTIN As Telbebex.Controls.MITextBox
    Friend WithEvents cmbType As Telbebex.Controls.MIComboBox
    Friend WithEvents cmbTransportType As Telbebex.Controls.MIComboBox
    Friend WithEvents lblTransportType As Telbebex.Controls.MILabel
    Friend WithEvents tbSellerName As Telbebex.Controls.MITextBox
    Friend WithEvents lblDriverTIN As Telbebex.Controls.MILabel
    Friend WithEvents tbDriverName As Telbebex.Controls.MITextBox
    Friend WithEvents tbNote As Telbebex.Controls.MITextBox
    Friend WithEvents lblNote As Telbebex.Controls.MILabel
    Friend WithEvents dataGridView As Telbebex.Controls.MIDataGridView
End Class
End Namespace
