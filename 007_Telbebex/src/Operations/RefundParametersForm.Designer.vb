Namespace Operations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RefundParametersForm
    Inherits Controls.MIForm

    Friend WithEvents lblOperatorCode As Controls.MILabel
    Friend WithEvents lblReceiptDate As Controls.MILabel
    Friend WithEvents tbOperatorCode As Controls.MITextBox
    Friend WithEvents tbReceiptNumber As Controls.MITextBox
    Friend WithEvents tbSaleNumber As Controls.MITextBox
    Friend WithEvents lblReceiptNumber As Controls.MILabel
    Friend WithEvents lblSaleNumber As Controls.MILabel
    Friend WithEvents tbDate As Controls.MITextBox
    Friend WithEvents btnXReport As Controls.MIButton
    Friend WithEvents lblReceiptTime As Controls.MILabel
    Friend WithEvents tbTime As Controls.MIMaskedTextBox
    Friend WithEvents WrongValues As System.Windows.Forms.ErrorProvider
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    Friend WithEvents tbSerialFP As Controls.MITextBox
    Friend WithEvents tbFMID As Controls.MITextBox
    Friend WithEvents lblSerialFP As Controls.MILabel
    Friend WithEvents lblFMID As Controls.MILabel
    Friend WithEvents btnOK As Controls.MIButton
    Friend WithEvents btnCancel As Controls.MIButton
    Friend WithEvents lblRefundReason As Controls.MILabel
    Friend WithEvents cmbReason As Controls.MIComboBox
    Friend WithEvents grpInformation As Controls.MIGroupBox
    Friend WithEvents lblHeader As Controls.MILabel
    Friend WithEvents lblUSN As Controls.MILabel
    Friend WithEvents grpBase As Controls.MIGroupBox

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If Not (Me.components Is Nothing) Then
                Me.components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
 
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RefundParametersForm))
        Me.tbSerialFP = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbFMID = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblSerialFP = New Telbebex.Controls.MILabel()
        Me.lblFMID = New Telbebex.Controls.MILabel()
        Me.btnOK = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.lblRefundReason = New Telbebex.Controls.MILabel()
        Me.cmbReason = New Telbebex.Controls.MIComboBox()
        Me.grpInformation = New Telbebex.Controls.MIGroupBox()
        Me.lblHeader = New Telbebex.Controls.MILabel()
        Me.lblUSN = New Telbebex.Controls.MILabel()
        Me.grpBase = New Telbebex.Controls.MIGroupBox()
        Me.tbDate = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbReceiptNumber = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbSaleNumber = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblReceiptNumber = New Telbebex.Controls.MILabel()
        Me.lblSaleNumber = New Telbebex.Controls.MILabel()
        Me.tbOperatorCode = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblReceiptDate = New Telbebex.Controls.MILabel()
        Me.lblOperatorCode = New Telbebex.Controls.MILabel()
        Me.WrongValues = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.btnXReport = New Telbebex.Controls.MIButton()
        Me.lblReceiptTime = New Telbebex.Controls.MILabel()
        Me.tbTime = New Telbebex.Controls.MIMaskedTextBox()
        Me.grpInformation.SuspendLayout()
        Me.grpBase.SuspendLayout()
        CType(Me.WrongValues, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbSerialFP
        '
        Me.tbSerialFP.BrowseButton = True
        Me.tbSerialFP.Cue = Nothing
        Me.tbSerialFP.EnableEmpty = False
        Me.tbSerialFP.IsOperational = False
        Me.tbSerialFP.Location = New System.Drawing.Point(180, 44)
        Me.tbSerialFP.MaxLength = 8
        Me.tbSerialFP.Name = "tbSerialFP"
        Me.tbSerialFP.NumbersOnly = False
        Me.tbSerialFP.Size = New System.Drawing.Size(120, 20)
        Me.tbSerialFP.TabIndex = 1
        Me.tbSerialFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbFMID
        '
        Me.tbFMID.BrowseButton = True
        Me.tbFMID.Cue = Nothing
        Me.tbFMID.EnableEmpty = False
        Me.tbFMID.IsOperational = False
        Me.tbFMID.Location = New System.Drawing.Point(180, 18)
        Me.tbFMID.MaxLength = 8
        Me.tbFMID.Name = "tbFMID"
        Me.tbFMID.NumbersOnly = True
        Me.tbFMID.Size = New System.Drawing.Size(120, 20)
        Me.tbFMID.TabIndex = 0
        Me.tbFMID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblSerialFP
        '
        Me.lblSerialFP.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSerialFP.Location = New System.Drawing.Point(6, 47)
        Me.lblSerialFP.Name = "lblSerialFP"
        Me.lblSerialFP.Size = New System.Drawing.Size(168, 13)
        Me.lblSerialFP.TabIndex = 6
        Me.lblSerialFP.Text = "NOT TRANSLATED"
        '
        'lblFMID
        '
        Me.lblFMID.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblFMID.Location = New System.Drawing.Point(6, 21)
        Me.lblFMID.Name = "lblFMID"
        Me.lblFMID.Size = New System.Drawing.Size(168, 13)
        Me.lblFMID.TabIndex = 7
        Me.lblFMID.Text = "NOT TRANSLATED"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(129, 328)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "NOT TRANSLATED"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(207, 328)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "NOT TRANSLATED"
        '
        'lblRefundReason
        '
        Me.lblRefundReason.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblRefundReason.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRefundReason.Location = New System.Drawing.Point(6, 205)
        Me.lblRefundReason.Name = "lblRefundReason"
        Me.lblRefundReason.Size = New System.Drawing.Size(102, 13)
        Me.lblRefundReason.TabIndex = 3
        Me.lblRefundReason.Text = "NOT TRANSLATED"
        '
        'cmbReason
        '
        Me.cmbReason.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbReason.BackColor = System.Drawing.SystemColors.Window
        Me.cmbReason.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbReason.ItemHeight = 13
        Me.cmbReason.Location = New System.Drawing.Point(114, 202)
        Me.cmbReason.Name = "cmbReason"
        Me.cmbReason.Size = New System.Drawing.Size(186, 21)
        Me.cmbReason.TabIndex = 4
        '
        'grpInformation
        '
        Me.grpInformation.BackColor = System.Drawing.SystemColors.Control
        Me.grpInformation.Controls.Add(Me.lblHeader)
        Me.grpInformation.Controls.Add(Me.lblUSN)
        Me.grpInformation.Location = New System.Drawing.Point(6, 6)
        Me.grpInformation.Name = "grpInformation"
        Me.grpInformation.Size = New System.Drawing.Size(322, 72)
        Me.grpInformation.TabIndex = 2
        Me.grpInformation.TabStop = False
        Me.grpInformation.Text = "Информация"
        '
        'lblHeader
        '
        Me.lblHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblHeader.Location = New System.Drawing.Point(6, 12)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(316, 32)
        Me.lblHeader.TabIndex = 0
        Me.lblHeader.Text = "NOT TRANSLATED"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUSN
        '
        Me.lblUSN.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblUSN.Location = New System.Drawing.Point(6, 44)
        Me.lblUSN.Name = "lblUSN"
        Me.lblUSN.Size = New System.Drawing.Size(316, 22)
        Me.lblUSN.TabIndex = 1
        Me.lblUSN.Text = "NOT TRANSLATED"
        Me.lblUSN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpBase
        '
        Me.grpBase.BackColor = System.Drawing.SystemColors.Control
        Me.grpBase.Controls.Add(Me.tbTime)
        Me.grpBase.Controls.Add(Me.lblReceiptTime)
        Me.grpBase.Controls.Add(Me.tbDate)
        Me.grpBase.Controls.Add(Me.tbReceiptNumber)
        Me.grpBase.Controls.Add(Me.tbSaleNumber)
        Me.grpBase.Controls.Add(Me.lblReceiptNumber)
        Me.grpBase.Controls.Add(Me.lblSaleNumber)
        Me.grpBase.Controls.Add(Me.tbOperatorCode)
        Me.grpBase.Controls.Add(Me.lblReceiptDate)
        Me.grpBase.Controls.Add(Me.lblOperatorCode)
        Me.grpBase.Controls.Add(Me.lblFMID)
        Me.grpBase.Controls.Add(Me.tbFMID)
        Me.grpBase.Controls.Add(Me.lblSerialFP)
        Me.grpBase.Controls.Add(Me.tbSerialFP)
        Me.grpBase.Controls.Add(Me.lblRefundReason)
        Me.grpBase.Controls.Add(Me.cmbReason)
        Me.grpBase.Location = New System.Drawing.Point(6, 84)
        Me.grpBase.Name = "grpBase"
        Me.grpBase.Size = New System.Drawing.Size(322, 236)
        Me.grpBase.TabIndex = 0
        Me.grpBase.TabStop = False
        Me.grpBase.Text = "Основни"
        '
        'tbDate
        '
        Me.tbDate.BrowseButton = True
        Me.tbDate.Cue = Nothing
        Me.tbDate.EnableEmpty = False
        Me.tbDate.IsOperational = False
        Me.tbDate.Location = New System.Drawing.Point(180, 148)
        Me.tbDate.Name = "tbDate"
        Me.tbDate.NumbersOnly = False
        Me.tbDate.Size = New System.Drawing.Size(120, 20)
        Me.tbDate.TabIndex = 5
        Me.tbDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbReceiptNumber
        '
        Me.tbReceiptNumber.Browse_Button = Nothing
        Me.tbReceiptNumber.BrowseButton = False
        Me.tbReceiptNumber.Cue = Nothing
        Me.tbReceiptNumber.EnableEmpty = False
        Me.tbReceiptNumber.IsOperational = False
        Me.tbReceiptNumber.Location = New System.Drawing.Point(180, 122)
        Me.tbReceiptNumber.MaxLength = 7
        Me.tbReceiptNumber.Name = "tbReceiptNumber"
        Me.tbReceiptNumber.NumbersOnly = True
        Me.tbReceiptNumber.Size = New System.Drawing.Size(120, 20)
        Me.tbReceiptNumber.TabIndex = 4
        Me.tbReceiptNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbSaleNumber
        '
        Me.tbSaleNumber.Browse_Button = Nothing
        Me.tbSaleNumber.BrowseButton = False
        Me.tbSaleNumber.Cue = Nothing
        Me.tbSaleNumber.EnableEmpty = False
        Me.tbSaleNumber.IsOperational = False
        Me.tbSaleNumber.Location = New System.Drawing.Point(180, 96)
        Me.tbSaleNumber.MaxLength = 7
        Me.tbSaleNumber.Name = "tbSaleNumber"
        Me.tbSaleNumber.NumbersOnly = True
        Me.tbSaleNumber.Size = New System.Drawing.Size(120, 20)
        Me.tbSaleNumber.TabIndex = 3
        Me.tbSaleNumber.Tag = ""
        Me.tbSaleNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblReceiptNumber
        '
        Me.lblReceiptNumber.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblReceiptNumber.Location = New System.Drawing.Point(6, 125)
        Me.lblReceiptNumber.Name = "lblReceiptNumber"
        Me.lblReceiptNumber.Size = New System.Drawing.Size(168, 13)
        Me.lblReceiptNumber.TabIndex = 10
        Me.lblReceiptNumber.Text = "NOT TRANSLATED"
        '
        'lblSaleNumber
        '
        Me.lblSaleNumber.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSaleNumber.Location = New System.Drawing.Point(6, 99)
        Me.lblSaleNumber.Name = "lblSaleNumber"
        Me.lblSaleNumber.Size = New System.Drawing.Size(168, 13)
        Me.lblSaleNumber.TabIndex = 10
        Me.lblSaleNumber.Text = "NOT TRANSLATED"
        '
        'tbOperatorCode
        '
        Me.tbOperatorCode.Browse_Button = Nothing
        Me.tbOperatorCode.BrowseButton = False
        Me.tbOperatorCode.Cue = Nothing
        Me.tbOperatorCode.EnableEmpty = False
        Me.tbOperatorCode.IsOperational = False
        Me.tbOperatorCode.Location = New System.Drawing.Point(180, 70)
        Me.tbOperatorCode.MaxLength = 4
        Me.tbOperatorCode.Name = "tbOperatorCode"
        Me.tbOperatorCode.NumbersOnly = True
        Me.tbOperatorCode.Size = New System.Drawing.Size(120, 20)
        Me.tbOperatorCode.TabIndex = 2
        Me.tbOperatorCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblReceiptDate
        '
        Me.lblReceiptDate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblReceiptDate.Location = New System.Drawing.Point(6, 151)
        Me.lblReceiptDate.Name = "lblReceiptDate"
        Me.lblReceiptDate.Size = New System.Drawing.Size(168, 13)
        Me.lblReceiptDate.TabIndex = 9
        Me.lblReceiptDate.Text = "NOT TRANSLATED"
        '
        'lblOperatorCode
        '
        Me.lblOperatorCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOperatorCode.Location = New System.Drawing.Point(6, 73)
        Me.lblOperatorCode.Name = "lblOperatorCode"
        Me.lblOperatorCode.Size = New System.Drawing.Size(168, 13)
        Me.lblOperatorCode.TabIndex = 8
        Me.lblOperatorCode.Text = "NOT TRANSLATED"
        '
        'WrongValues
        '
        Me.WrongValues.ContainerControl = Me
        Me.WrongValues.Icon = CType(resources.GetObject("WrongValues.Icon"), System.Drawing.Icon)
        '
        'btnXReport
        '
        Me.btnXReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnXReport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnXReport.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnXReport.IsComboButton = False
        Me.btnXReport.Location = New System.Drawing.Point(6, 328)
        Me.btnXReport.Name = "btnXReport"
        Me.btnXReport.Size = New System.Drawing.Size(75, 23)
        Me.btnXReport.TabIndex = 9
        Me.btnXReport.Text = "NOT TRANSLATED"
        '
        'lblReceiptTime
        '
        Me.lblReceiptTime.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblReceiptTime.Location = New System.Drawing.Point(6, 177)
        Me.lblReceiptTime.Name = "lblReceiptTime"
        Me.lblReceiptTime.Size = New System.Drawing.Size(168, 13)
        Me.lblReceiptTime.TabIndex = 11
        Me.lblReceiptTime.Text = "NOT TRANSLATED"
        '
        'tbTime
        '
        Me.tbTime.Location = New System.Drawing.Point(180, 174)
        Me.tbTime.Mask = "00:00:00"
        Me.tbTime.Name = "tbTime"
        Me.tbTime.Size = New System.Drawing.Size(120, 20)
        Me.tbTime.TabIndex = 12
        Me.tbTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'RefundParametersForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(334, 358)
        Me.Controls.Add(Me.btnXReport)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.grpInformation)
        Me.Controls.Add(Me.grpBase)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RefundParametersForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NOT TRANSLATED"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.grpInformation.ResumeLayout(False)
        Me.grpBase.ResumeLayout(False)
        Me.grpBase.PerformLayout()
        CType(Me.WrongValues, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
