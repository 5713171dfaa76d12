<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeviceManagerForm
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
        Me.btnZReport = New Telbebex.Controls.MIButton()
        Me.tbState = New Telbebex.Controls.MITextBox(Me.components)
        Me.btnXReport = New Telbebex.Controls.MIButton()
        Me.tbSum = New Telbebex.Controls.MITextBox(Me.components)
        Me.btnPayIn = New Telbebex.Controls.MIButton()
        Me.btnPayOut = New Telbebex.Controls.MIButton()
        Me.btnClear = New Telbebex.Controls.MIButton()
        Me.MiPanel1 = New Telbebex.Controls.MIPanel()
        Me.cmbReportType = New Telbebex.Controls.MIComboBox()
        Me.tbDateFrom = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbDateTo = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblDateSlash = New Telbebex.Controls.MILabel()
        Me.btnPrint = New Telbebex.Controls.MIButton()
        Me.cbSaveToCashBook = New Telbebex.Controls.MICheckBox()
        Me.btnPrintAgain = New Telbebex.Controls.MIButton()
        Me.cmbObject = New Telbebex.Controls.MIComboBox()
        Me.lblObject = New Telbebex.Controls.MILabel()
        Me.MiPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnZReport
        '
        Me.btnZReport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnZReport.IsComboButton = False
        Me.btnZReport.Location = New System.Drawing.Point(3, 2)
        Me.btnZReport.Name = "btnZReport"
        Me.btnZReport.Size = New System.Drawing.Size(86, 46)
        Me.btnZReport.TabIndex = 0
        Me.btnZReport.Text = "ZReport"
        Me.btnZReport.UseVisualStyleBackColor = True
        '
        'tbState
        '
        Me.tbState.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbState.Browse_Button = Nothing
        Me.tbState.BrowseButton = False
        Me.tbState.Cue = Nothing
        Me.tbState.EnableEmpty = False
        Me.tbState.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold)
        Me.tbState.IsOperational = False
        Me.tbState.Location = New System.Drawing.Point(12, 89)
        Me.tbState.Multiline = True
        Me.tbState.Name = "tbState"
        Me.tbState.NumbersOnly = False
        Me.tbState.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbState.Size = New System.Drawing.Size(537, 363)
        Me.tbState.TabIndex = 5
        '
        'btnXReport
        '
        Me.btnXReport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnXReport.IsComboButton = False
        Me.btnXReport.Location = New System.Drawing.Point(95, 2)
        Me.btnXReport.Name = "btnXReport"
        Me.btnXReport.Size = New System.Drawing.Size(86, 46)
        Me.btnXReport.TabIndex = 1
        Me.btnXReport.Text = "XReport"
        Me.btnXReport.UseVisualStyleBackColor = True
        '
        'tbSum
        '
        Me.tbSum.Browse_Button = Nothing
        Me.tbSum.BrowseButton = False
        Me.tbSum.Cue = Nothing
        Me.tbSum.EnableEmpty = False
        Me.tbSum.IsOperational = False
        Me.tbSum.Location = New System.Drawing.Point(12, 61)
        Me.tbSum.MaxLength = 24
        Me.tbSum.Name = "tbSum"
        Me.tbSum.NumbersOnly = False
        Me.tbSum.Size = New System.Drawing.Size(186, 20)
        Me.tbSum.TabIndex = 4
        Me.tbSum.Text = "0.00"
        Me.tbSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnPayIn
        '
        Me.btnPayIn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPayIn.IsComboButton = False
        Me.btnPayIn.Location = New System.Drawing.Point(223, 60)
        Me.btnPayIn.Name = "btnPayIn"
        Me.btnPayIn.Size = New System.Drawing.Size(95, 23)
        Me.btnPayIn.TabIndex = 2
        Me.btnPayIn.Text = "PayIn"
        Me.btnPayIn.UseVisualStyleBackColor = True
        '
        'btnPayOut
        '
        Me.btnPayOut.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPayOut.IsComboButton = False
        Me.btnPayOut.Location = New System.Drawing.Point(341, 60)
        Me.btnPayOut.Name = "btnPayOut"
        Me.btnPayOut.Size = New System.Drawing.Size(95, 23)
        Me.btnPayOut.TabIndex = 3
        Me.btnPayOut.Text = "PayOut"
        Me.btnPayOut.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClear.IsComboButton = False
        Me.btnClear.Location = New System.Drawing.Point(443, 461)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(107, 23)
        Me.btnClear.TabIndex = 6
        Me.btnClear.Text = "Clear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'MiPanel1
        '
        Me.MiPanel1.BackColor = System.Drawing.SystemColors.Control
        Me.MiPanel1.Controls.Add(Me.btnZReport)
        Me.MiPanel1.Controls.Add(Me.btnXReport)
        Me.MiPanel1.Location = New System.Drawing.Point(12, 7)
        Me.MiPanel1.Name = "MiPanel1"
        Me.MiPanel1.Size = New System.Drawing.Size(186, 52)
        Me.MiPanel1.TabIndex = 7
        '
        'cmbReportType
        '
        Me.cmbReportType.BackColor = System.Drawing.Color.White
        Me.cmbReportType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbReportType.ForeColor = System.Drawing.Color.Black
        Me.cmbReportType.ItemHeight = 13
        Me.cmbReportType.Location = New System.Drawing.Point(223, 7)
        Me.cmbReportType.Name = "cmbReportType"
        Me.cmbReportType.Size = New System.Drawing.Size(213, 21)
        Me.cmbReportType.TabIndex = 8
        '
        'tbDateFrom
        '
        Me.tbDateFrom.BrowseButton = True
        Me.tbDateFrom.Cue = Nothing
        Me.tbDateFrom.EnableEmpty = False
        Me.tbDateFrom.IsOperational = False
        Me.tbDateFrom.Location = New System.Drawing.Point(223, 34)
        Me.tbDateFrom.Name = "tbDateFrom"
        Me.tbDateFrom.NumbersOnly = False
        Me.tbDateFrom.Size = New System.Drawing.Size(95, 20)
        Me.tbDateFrom.TabIndex = 9
        Me.tbDateFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbDateTo
        '
        Me.tbDateTo.BrowseButton = True
        Me.tbDateTo.Cue = Nothing
        Me.tbDateTo.EnableEmpty = False
        Me.tbDateTo.IsOperational = False
        Me.tbDateTo.Location = New System.Drawing.Point(341, 34)
        Me.tbDateTo.Name = "tbDateTo"
        Me.tbDateTo.NumbersOnly = False
        Me.tbDateTo.Size = New System.Drawing.Size(95, 20)
        Me.tbDateTo.TabIndex = 10
        Me.tbDateTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblDateSlash
        '
        Me.lblDateSlash.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDateSlash.Location = New System.Drawing.Point(324, 37)
        Me.lblDateSlash.Name = "lblDateSlash"
        Me.lblDateSlash.Size = New System.Drawing.Size(12, 15)
        Me.lblDateSlash.TabIndex = 410
        Me.lblDateSlash.Text = "--"
        '
        'btnPrint
        '
        Me.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPrint.IsComboButton = False
        Me.btnPrint.Location = New System.Drawing.Point(443, 7)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(105, 46)
        Me.btnPrint.TabIndex = 3
        Me.btnPrint.Text = "Print"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'cbSaveToCashBook
        '
        Me.cbSaveToCashBook.AutoSize = True
        Me.cbSaveToCashBook.Checked = True
        Me.cbSaveToCashBook.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbSaveToCashBook.Location = New System.Drawing.Point(15, 465)
        Me.cbSaveToCashBook.Name = "cbSaveToCashBook"
        Me.cbSaveToCashBook.Size = New System.Drawing.Size(148, 17)
        Me.cbSaveToCashBook.TabIndex = 411
        Me.cbSaveToCashBook.Text = "Запис в касовата книга"
        Me.cbSaveToCashBook.UseVisualStyleBackColor = True
        '
        'btnPrintAgain
        '
        Me.btnPrintAgain.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPrintAgain.IsComboButton = False
        Me.btnPrintAgain.Location = New System.Drawing.Point(443, 60)
        Me.btnPrintAgain.Name = "btnPrintAgain"
        Me.btnPrintAgain.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnPrintAgain.Size = New System.Drawing.Size(105, 23)
        Me.btnPrintAgain.TabIndex = 412
        Me.btnPrintAgain.Text = "Повторен печат"
        Me.btnPrintAgain.UseVisualStyleBackColor = True
        '
        'cmbObject
        '
        Me.cmbObject.BackColor = System.Drawing.Color.White
        Me.cmbObject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbObject.ForeColor = System.Drawing.Color.Black
        Me.cmbObject.ItemHeight = 13
        Me.cmbObject.Location = New System.Drawing.Point(262, 462)
        Me.cmbObject.Name = "cmbObject"
        Me.cmbObject.Size = New System.Drawing.Size(174, 21)
        Me.cmbObject.TabIndex = 413
        '
        'lblObject
        '
        Me.lblObject.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblObject.Location = New System.Drawing.Point(180, 464)
        Me.lblObject.Name = "lblObject"
        Me.lblObject.Size = New System.Drawing.Size(76, 19)
        Me.lblObject.TabIndex = 414
        Me.lblObject.Text = "Обект"
        Me.lblObject.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DeviceManagerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(560, 493)
        Me.Controls.Add(Me.cbSaveToCashBook)
        Me.Controls.Add(Me.cmbObject)
        Me.Controls.Add(Me.lblObject)
        Me.Controls.Add(Me.btnPrintAgain)
        Me.Controls.Add(Me.lblDateSlash)
        Me.Controls.Add(Me.tbDateTo)
        Me.Controls.Add(Me.tbDateFrom)
        Me.Controls.Add(Me.cmbReportType)
        Me.Controls.Add(Me.MiPanel1)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnPayOut)
        Me.Controls.Add(Me.btnPayIn)
        Me.Controls.Add(Me.tbSum)
        Me.Controls.Add(Me.tbState)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(417, 522)
        Me.Name = "DeviceManagerForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DeviceManagerForm"
        Me.MiPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnZReport As Telbebex.Controls.MIButton
    Friend WithEvents tbState As Telbebex.Controls.MITextBox
    Friend WithEvents btnXReport As Telbebex.Controls.MIButton
    Friend WithEvents tbSum As Telbebex.Controls.MITextBox
    Friend WithEvents btnPayIn As Telbebex.Controls.MIButton
    Friend WithEvents btnPayOut As Telbebex.Controls.MIButton
    Friend WithEvents btnClear As Telbebex.Controls.MIButton
    Friend WithEvents MiPanel1 As Telbebex.Controls.MIPanel
    Friend WithEvents cmbReportType As Telbebex.Controls.MIComboBox
    Friend WithEvents tbDateFrom As Telbebex.Controls.MITextBox
    Friend WithEvents tbDateTo As Telbebex.Controls.MITextBox
    Friend WithEvents lblDateSlash As Telbebex.Controls.MILabel
    Friend WithEvents btnPrint As Telbebex.Controls.MIButton
    Friend WithEvents cbSaveToCashBook As Telbebex.Controls.MICheckBox
    Friend WithEvents btnPrintAgain As Telbebex.Controls.MIButton
    Friend WithEvents cmbObject As Telbebex.Controls.MIComboBox
    Friend WithEvents lblObject As Telbebex.Controls.MILabel
End Class
