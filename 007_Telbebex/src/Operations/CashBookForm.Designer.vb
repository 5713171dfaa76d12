Namespace Operations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CashBookForm
    Inherits Telbebex.Controls.MIForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()

            If m_Dataset IsNot Nothing Then
                m_Dataset.Dispose()
            End If
            If m_Dataview IsNot Nothing Then
                m_Dataview.Dispose()
            End If
            If m_TotalMonthlyDataview IsNot Nothing Then
                m_TotalMonthlyDataview.Dispose()
            End If
            If m_TotalWeeklyDataview IsNot Nothing Then
                m_TotalWeeklyDataview.Dispose()
            End If
            If m_TotalDailyDataview IsNot Nothing Then
                m_TotalDailyDataview.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CashBookForm))
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lblTitle = New Telbebex.Controls.MICaptionLabel()
        Me.dgView = New Telbebex.Controls.MIDataGridView()
        Me.dgViewTotalMonthly = New Telbebex.Controls.MIDataGridView()
        Me.grbFilter = New Telbebex.Controls.MIGroupBox()
        Me.cbUsers = New Telbebex.Controls.MIComboBox()
        Me.lblObject = New Telbebex.Controls.MILabel()
        Me.cbObjects = New Telbebex.Controls.MIComboBox()
        Me.tbDescription = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblType = New Telbebex.Controls.MILabel()
        Me.cсbType = New Telbebex.Controls.MICheckedComboBox()
        Me.lblDescription = New Telbebex.Controls.MILabel()
        Me.lblUser = New Telbebex.Controls.MILabel()
        Me.btnNew = New Telbebex.Controls.MIButton()
        Me.btnEdit = New Telbebex.Controls.MIButton()
        Me.btnDelete = New Telbebex.Controls.MIButton()
        Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.tbcTotalReport = New Telbebex.Controls.MITabControl()
        Me.tbpMonthly = New System.Windows.Forms.TabPage()
        Me.tbpWeekly = New System.Windows.Forms.TabPage()
        Me.dgViewTotalWeekly = New Telbebex.Controls.MIDataGridView()
        Me.tbpDaily = New System.Windows.Forms.TabPage()
        Me.dgViewTotalDaily = New Telbebex.Controls.MIDataGridView()
        Me.btnPrint = New Telbebex.Controls.MIButton()
        Me.ucDateFilter = New Telbebex.Controls.MIDateFilter()
        Me.btnRefresh = New Telbebex.Controls.MIButton()
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgViewTotalMonthly, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grbFilter.SuspendLayout()
        Me.tbcTotalReport.SuspendLayout()
        Me.tbpMonthly.SuspendLayout()
        Me.tbpWeekly.SuspendLayout()
        CType(Me.dgViewTotalWeekly, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpDaily.SuspendLayout()
        CType(Me.dgViewTotalDaily, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Times New Roman", 20.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTitle.Location = New System.Drawing.Point(6, 6)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(612, 36)
        Me.lblTitle.TabIndex = 10
        Me.lblTitle.Text = "NOT TRANSLATED"
        '
        'dgView
        '
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right) _
                    Or System.Windows.Forms.AnchorStyles.Top) _
                    Or System.Windows.Forms.AnchorStyles.Bottom, System.Windows.Forms.AnchorStyles)
        Me.dgView.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgView.IsActiveLinkColumns = False
        Me.dgView.LinkColumnsName = CType(resources.GetObject("dgView.LinkColumnsName"), System.Collections.Generic.Dictionary(Of String, String))
        Me.dgView.Location = New System.Drawing.Point(6, 116)
        Me.dgView.Name = "dgView"
        Me.dgView.ReaderModeEnabled = True
        Me.dgView.Size = New System.Drawing.Size(612, 141)
        Me.dgView.TabIndex = 0
        Me.dgView.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.Standard
        '
        'dgViewTotalMonthly
        '
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgViewTotalMonthly.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        Me.dgViewTotalMonthly.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right) _
                    Or System.Windows.Forms.AnchorStyles.Top) _
                    Or System.Windows.Forms.AnchorStyles.Bottom, System.Windows.Forms.AnchorStyles)
        Me.dgViewTotalMonthly.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgViewTotalMonthly.IsActiveLinkColumns = False
        Me.dgViewTotalMonthly.LinkColumnsName = CType(resources.GetObject("dgViewTotalMonthly.LinkColumnsName"), System.Collections.Generic.Dictionary(Of String, String))
        Me.dgViewTotalMonthly.Location = New System.Drawing.Point(3, 3)
        Me.dgViewTotalMonthly.Name = "dgViewTotalMonthly"
        Me.dgViewTotalMonthly.Size = New System.Drawing.Size(198, 116)
        Me.dgViewTotalMonthly.TabIndex = 0
        Me.dgViewTotalMonthly.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.Standard
        '
        'grbFilter
        '
        Me.grbFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.grbFilter.BackColor = System.Drawing.SystemColors.Control
        Me.grbFilter.Controls.Add(Me.cbUsers)
        Me.grbFilter.Controls.Add(Me.lblObject)
        Me.grbFilter.Controls.Add(Me.cbObjects)
        Me.grbFilter.Controls.Add(Me.tbDescription)
        Me.grbFilter.Controls.Add(Me.lblType)
        Me.grbFilter.Controls.Add(Me.cсbType)
        Me.grbFilter.Controls.Add(Me.lblDescription)
        Me.grbFilter.Controls.Add(Me.lblUser)
        Me.grbFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grbFilter.Location = New System.Drawing.Point(221, 263)
        Me.grbFilter.Name = "grbFilter"
        Me.grbFilter.Size = New System.Drawing.Size(397, 122)
        Me.grbFilter.TabIndex = 12
        Me.grbFilter.TabStop = False
        Me.grbFilter.Text = "Филтър"
        '
        'cbUsers
        '
        Me.cbUsers.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbUsers.BackColor = System.Drawing.SystemColors.Window
        Me.cbUsers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUsers.ItemHeight = 13
        Me.cbUsers.Location = New System.Drawing.Point(105, 67)
        Me.cbUsers.Name = "cbUsers"
        Me.cbUsers.Size = New System.Drawing.Size(286, 21)
        Me.cbUsers.TabIndex = 8
        '
        'lblObject
        '
        Me.lblObject.AutoSize = True
        Me.lblObject.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblObject.Location = New System.Drawing.Point(6, 46)
        Me.lblObject.Name = "lblObject"
        Me.lblObject.Size = New System.Drawing.Size(105, 13)
        Me.lblObject.TabIndex = 0
        Me.lblObject.Text = "NOT TRANSLATED"
        '
        'cbObjects
        '
        Me.cbObjects.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbObjects.BackColor = System.Drawing.SystemColors.Window
        Me.cbObjects.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbObjects.ItemHeight = 13
        Me.cbObjects.Location = New System.Drawing.Point(105, 42)
        Me.cbObjects.Name = "cbObjects"
        Me.cbObjects.Size = New System.Drawing.Size(286, 21)
        Me.cbObjects.TabIndex = 4
        '
        'tbDescription
        '
        Me.tbDescription.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbDescription.Browse_Button = Nothing
        Me.tbDescription.BrowseButton = False
        Me.tbDescription.Cue = Nothing
        Me.tbDescription.EnableEmpty = False
        Me.tbDescription.IsOperational = False
        Me.tbDescription.Location = New System.Drawing.Point(105, 18)
        Me.tbDescription.Name = "tbDescription"
        Me.tbDescription.NumbersOnly = False
        Me.tbDescription.Size = New System.Drawing.Size(286, 20)
        Me.tbDescription.TabIndex = 3
        '
        'lblType
        '
        Me.lblType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblType.AutoSize = True
        Me.lblType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblType.Location = New System.Drawing.Point(6, 96)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(105, 13)
        Me.lblType.TabIndex = 5
        Me.lblType.Text = "NOT TRANSLATED"
        '
        'cсbType
        '
        Me.cсbType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cсbType.BackColor = System.Drawing.SystemColors.Window
        Me.cсbType.CheckOnClick = True
        Me.cсbType.DisplayMember = "Name"
        Me.cсbType.DropDownHeight = 1
        Me.cсbType.FormattingEnabled = True
        Me.cсbType.IntegralHeight = False
        Me.cсbType.ItemHeight = 13
        Me.cсbType.Location = New System.Drawing.Point(105, 92)
        Me.cсbType.MaxDropDownItems = 5
        Me.cсbType.Name = "cсbType"
        Me.cсbType.Size = New System.Drawing.Size(286, 21)
        Me.cсbType.TabIndex = 5
        Me.cсbType.ValueSeparator = ", "
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDescription.Location = New System.Drawing.Point(6, 21)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(105, 13)
        Me.lblDescription.TabIndex = 6
        Me.lblDescription.Text = "NOT TRANSLATED"
        '
        'lblUser
        '
        Me.lblUser.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblUser.Location = New System.Drawing.Point(6, 67)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(93, 24)
        Me.lblUser.TabIndex = 7
        Me.lblUser.Text = "NOT TRANSLATED"
        Me.lblUser.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnNew
        '
        Me.btnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.btnNew.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNew.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnNew.IsComboButton = False
        Me.btnNew.Location = New System.Drawing.Point(301, 391)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(75, 23)
        Me.btnNew.TabIndex = 6
        Me.btnNew.Text = "NOT TRANSLATED"
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.btnEdit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnEdit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnEdit.IsComboButton = False
        Me.btnEdit.Location = New System.Drawing.Point(382, 391)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnEdit.TabIndex = 7
        Me.btnEdit.Text = "NOT TRANSLATED"
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDelete.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDelete.IsComboButton = False
        Me.btnDelete.Location = New System.Drawing.Point(463, 391)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 8
        Me.btnDelete.Text = "NOT TRANSLATED"
        '
        'tbcTotalReport
        '
        Me.tbcTotalReport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right) _
                    Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.tbcTotalReport.Controls.Add(Me.tbpMonthly)
        Me.tbcTotalReport.Controls.Add(Me.tbpWeekly)
        Me.tbcTotalReport.Controls.Add(Me.tbpDaily)
        Me.tbcTotalReport.Location = New System.Drawing.Point(3, 263)
        Me.tbcTotalReport.Name = "tbcTotalReport"
        Me.tbcTotalReport.SelectedIndex = 0
        Me.tbcTotalReport.Size = New System.Drawing.Size(212, 151)
        Me.tbcTotalReport.TabIndex = 11
        '
        'tbpMonthly
        '
        Me.tbpMonthly.Controls.Add(Me.dgViewTotalMonthly)
        Me.tbpMonthly.Location = New System.Drawing.Point(4, 25)
        Me.tbpMonthly.Name = "tbpMonthly"
        Me.tbpMonthly.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpMonthly.Size = New System.Drawing.Size(204, 122)
        Me.tbpMonthly.TabIndex = 0
        Me.tbpMonthly.Text = "Месечно"
        Me.tbpMonthly.UseVisualStyleBackColor = True
        '
        'tbpWeekly
        '
        Me.tbpWeekly.Controls.Add(Me.dgViewTotalWeekly)
        Me.tbpWeekly.Location = New System.Drawing.Point(4, 25)
        Me.tbpWeekly.Name = "tbpWeekly"
        Me.tbpWeekly.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpWeekly.Size = New System.Drawing.Size(204, 122)
        Me.tbpWeekly.TabIndex = 1
        Me.tbpWeekly.Text = "Седмично"
        Me.tbpWeekly.UseVisualStyleBackColor = True
        '
        'dgViewTotalWeekly
        '
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgViewTotalWeekly.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle6
        Me.dgViewTotalWeekly.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right) _
                    Or System.Windows.Forms.AnchorStyles.Top) _
                    Or System.Windows.Forms.AnchorStyles.Bottom, System.Windows.Forms.AnchorStyles)
        Me.dgViewTotalWeekly.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgViewTotalWeekly.IsActiveLinkColumns = False
        Me.dgViewTotalWeekly.LinkColumnsName = CType(resources.GetObject("dgViewTotalWeekly.LinkColumnsName"), System.Collections.Generic.Dictionary(Of String, String))
        Me.dgViewTotalWeekly.Location = New System.Drawing.Point(3, 3)
        Me.dgViewTotalWeekly.Name = "dgViewTotalWeekly"
        Me.dgViewTotalWeekly.Size = New System.Drawing.Size(198, 110)
        Me.dgViewTotalWeekly.TabIndex = 0
        Me.dgViewTotalWeekly.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.Standard
        '
        'tbpDaily
        '
        Me.tbpDaily.Controls.Add(Me.dgViewTotalDaily)
        Me.tbpDaily.Location = New System.Drawing.Point(4, 25)
        Me.tbpDaily.Name = "tbpDaily"
        Me.tbpDaily.Size = New System.Drawing.Size(204, 122)
        Me.tbpDaily.TabIndex = 2
        Me.tbpDaily.Text = "Дневно"
        Me.tbpDaily.UseVisualStyleBackColor = True
        '
        'dgViewTotalDaily
        '
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgViewTotalDaily.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle7
        Me.dgViewTotalDaily.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right) _
                    Or System.Windows.Forms.AnchorStyles.Top) _
                    Or System.Windows.Forms.AnchorStyles.Bottom, System.Windows.Forms.AnchorStyles)
        Me.dgViewTotalDaily.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgViewTotalDaily.IsActiveLinkColumns = False
        Me.dgViewTotalDaily.LinkColumnsName = CType(resources.GetObject("dgViewTotalDaily.LinkColumnsName"), System.Collections.Generic.Dictionary(Of String, String))
        Me.dgViewTotalDaily.Location = New System.Drawing.Point(3, 3)
        Me.dgViewTotalDaily.Name = "dgViewTotalDaily"
        Me.dgViewTotalDaily.Size = New System.Drawing.Size(198, 110)
        Me.dgViewTotalDaily.TabIndex = 0
        Me.dgViewTotalDaily.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.Standard
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPrint.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPrint.IsComboButton = False
        Me.btnPrint.Location = New System.Drawing.Point(544, 391)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 23)
        Me.btnPrint.TabIndex = 9
        Me.btnPrint.Text = "NOT TRANSLATED"
        '
        'ucDateFilter
        '
        Me.ucDateFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right) _
                    Or System.Windows.Forms.AnchorStyles.Top), System.Windows.Forms.AnchorStyles)
        Me.ucDateFilter.DateFrom = New Date(CType(0, Long))
        Me.ucDateFilter.DateRangeSelectedIndex = -1
        Me.ucDateFilter.DateTo = New Date(CType(0, Long))
        Me.ucDateFilter.Location = New System.Drawing.Point(6, 40)
        Me.ucDateFilter.Name = "ucDateFilter"
        Me.ucDateFilter.Size = New System.Drawing.Size(612, 65)
        Me.ucDateFilter.TabIndex = 47
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRefresh.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnRefresh.IsComboButton = False
        Me.btnRefresh.Location = New System.Drawing.Point(220, 391)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(75, 23)
        Me.btnRefresh.TabIndex = 48
        Me.btnRefresh.Text = "NOT TRANSLATED"
        '
        'CashBookForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(624, 420)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.ucDateFilter)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.tbcTotalReport)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.grbFilter)
        Me.Controls.Add(Me.dgView)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(480, 240)
        Me.Name = "CashBookForm"
        Me.Text = "NOT TRANSLATED"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgViewTotalMonthly, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grbFilter.ResumeLayout(False)
        Me.grbFilter.PerformLayout()
        Me.tbcTotalReport.ResumeLayout(False)
        Me.tbpMonthly.ResumeLayout(False)
        Me.tbpWeekly.ResumeLayout(False)
        CType(Me.dgViewTotalWeekly, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpDaily.ResumeLayout(False)
        CType(Me.dgViewTotalDaily, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ucDateFilter As Telbebex.Controls.MIDateFilter
    Friend WithEvents lblUser As Telbebex.Controls.MILabel
    Friend WithEvents cbUsers As Telbebex.Controls.MIComboBox
    Friend WithEvents btnRefresh As Telbebex.Controls.MIButton
    Friend WithEvents dgView As Telbebex.Controls.MIDataGridView
    Friend WithEvents grbFilter As Telbebex.Controls.MIGroupBox
    Friend WithEvents cсbType As Telbebex.Controls.MICheckedComboBox
    Friend WithEvents btnNew As Telbebex.Controls.MIButton
    Friend WithEvents btnEdit As Telbebex.Controls.MIButton
    Friend WithEvents btnDelete As Telbebex.Controls.MIButton
    Friend WithEvents tbDescription As Telbebex.Controls.MITextBox
    Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents lblTitle As Telbebex.Controls.MICaptionLabel
    Friend WithEvents lblType As Telbebex.Controls.MILabel
    Friend WithEvents lblDescription As Telbebex.Controls.MILabel
    Friend WithEvents lblObject As Telbebex.Controls.MILabel
    Friend WithEvents dgViewTotalMonthly As Telbebex.Controls.MIDataGridView
    Friend WithEvents cbObjects As Telbebex.Controls.MIComboBox
    Friend WithEvents dgViewTotalWeekly As Telbebex.Controls.MIDataGridView
    Friend WithEvents tbcTotalReport As Telbebex.Controls.MITabControl
    Friend WithEvents dgViewTotalDaily As Telbebex.Controls.MIDataGridView
    Friend WithEvents tbpMonthly As System.Windows.Forms.TabPage
    Friend WithEvents tbpWeekly As System.Windows.Forms.TabPage
    Friend WithEvents tbpDaily As System.Windows.Forms.TabPage
    Friend WithEvents btnPrint As Telbebex.Controls.MIButton
End Class
End Namespace
