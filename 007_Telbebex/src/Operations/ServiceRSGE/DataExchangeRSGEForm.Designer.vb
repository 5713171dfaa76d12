Namespace Operations.ServiceRSGE
    Partial Class DataExchangeRSGEForm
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
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataExchangeRSGEForm))
            Me.btnSwitch = New Telbebex.Controls.MIButton()
            Me.btnSettings = New Telbebex.Controls.MIButton()
            Me.lblStatus = New Telbebex.Controls.MILabel()
            Me.pnlStatus = New Telbebex.Controls.MIPanel()
            Me.downloadingPage = New Telbebex.Operations.ServiceRSGE.Pages.DownloadingPage()
            Me.pnlStatus.SuspendLayout()
            Me.SuspendLayout()
            '
            'btnSwitch
            '
            Me.btnSwitch.AutoSize = True
            Me.btnSwitch.Dock = System.Windows.Forms.DockStyle.Right
            Me.btnSwitch.IsComboButton = False
            Me.btnSwitch.Location = New System.Drawing.Point(789, 0)
            Me.btnSwitch.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
            Me.btnSwitch.Name = "btnSwitch"
            Me.btnSwitch.Size = New System.Drawing.Size(145, 24)
            Me.btnSwitch.TabIndex = 33
            Me.btnSwitch.Text = "Switch to downloading"
            Me.btnSwitch.UseVisualStyleBackColor = True
            '
            'btnSettings
            '
            Me.btnSettings.AutoSize = True
            Me.btnSettings.Dock = System.Windows.Forms.DockStyle.Right
            Me.btnSettings.IsComboButton = False
            Me.btnSettings.Location = New System.Drawing.Point(709, 0)
            Me.btnSettings.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
            Me.btnSettings.Name = "btnSettings"
            Me.btnSettings.Size = New System.Drawing.Size(80, 24)
            Me.btnSettings.TabIndex = 32
            Me.btnSettings.Text = "Settings"
            Me.btnSettings.UseVisualStyleBackColor = True
            '
            'lblStatus
            '
            Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Fill
            Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
            Me.lblStatus.ForeColor = System.Drawing.Color.Firebrick
            Me.lblStatus.Location = New System.Drawing.Point(0, 0)
            Me.lblStatus.Name = "lblStatus"
            Me.lblStatus.Padding = New System.Windows.Forms.Padding(8, 0, 0, 0)
            Me.lblStatus.Size = New System.Drawing.Size(709, 24)
            Me.lblStatus.TabIndex = 10
            Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'pnlStatus
            '
            Me.pnlStatus.BackColor = System.Drawing.SystemColors.Control
            Me.pnlStatus.Controls.Add(Me.lblStatus)
            Me.pnlStatus.Controls.Add(Me.btnSettings)
            Me.pnlStatus.Controls.Add(Me.btnSwitch)
            Me.pnlStatus.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.pnlStatus.Location = New System.Drawing.Point(0, 612)
            Me.pnlStatus.Name = "pnlStatus"
            Me.pnlStatus.Size = New System.Drawing.Size(934, 24)
            Me.pnlStatus.TabIndex = 22
            '
            'downloadingPage
            '
            Me.downloadingPage.Dock = System.Windows.Forms.DockStyle.Fill
            Me.downloadingPage.Location = New System.Drawing.Point(0, 0)
            Me.downloadingPage.Name = "downloadingPage"
            Me.downloadingPage.Size = New System.Drawing.Size(934, 612)
            Me.downloadingPage.TabIndex = 23
            '
            'DataExchangeRSGEForm
            '
            Me.ClientSize = New System.Drawing.Size(934, 636)
            Me.Controls.Add(Me.downloadingPage)
            Me.Controls.Add(Me.pnlStatus)
            Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Default
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.MinimumSize = New System.Drawing.Size(950, 675)
            Me.Name = "DataExchangeRSGEForm"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "RSGE Form"
            Me.pnlStatus.ResumeLayout(False)
            Me.pnlStatus.PerformLayout()
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents lblStatus As Telbebex.Controls.MILabel
        Friend WithEvents btnSettings As Telbebex.Controls.MIButton
        Friend WithEvents btnSwitch As Telbebex.Controls.MIButton
        Friend WithEvents pnlStatus As Telbebex.Controls.MIPanel
        Friend WithEvents downloadingPage As Telbebex.Operations.ServiceRSGE.Pages.DownloadingPage
    End Class
End Namespace
