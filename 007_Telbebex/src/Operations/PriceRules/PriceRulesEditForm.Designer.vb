Namespace Operations.PriceRules
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PriceRulesEditForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PriceRulesEditForm))
        Me.rtbRulePreview = New System.Windows.Forms.RichTextBox()
        Me.btnNext = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.btnFinish = New Telbebex.Controls.MIButton()
        Me.btnBack = New Telbebex.Controls.MIButton()
        Me.lblRulePreview = New Telbebex.Controls.MILabel()
        Me.pnStep1 = New Telbebex.Controls.MIPanel()
        Me.lblStep1Status = New Telbebex.Controls.MILabel()
        Me.clbRuleConditions = New System.Windows.Forms.CheckedListBox()
        Me.pnStep2 = New Telbebex.Controls.MIPanel()
        Me.lblStep2Status = New Telbebex.Controls.MILabel()
        Me.clbActions = New System.Windows.Forms.CheckedListBox()
        Me.pnStep3 = New Telbebex.Controls.MIPanel()
        Me.lblStep3Status = New Telbebex.Controls.MILabel()
        Me.clbExceptions = New System.Windows.Forms.CheckedListBox()
        Me.pnStep4 = New Telbebex.Controls.MIPanel()
        Me.lblOperTypeRestriction = New Telbebex.Controls.MILabel()
        Me.clbOperations = New System.Windows.Forms.CheckedListBox()
        Me.lblRuleStatus = New Telbebex.Controls.MILabel()
        Me.lblRuleName = New Telbebex.Controls.MILabel()
        Me.cbIsActive = New Telbebex.Controls.MICheckBox()
        Me.tbPriceRuleName = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblStep4Status = New Telbebex.Controls.MILabel()
        Me.pnStep1.SuspendLayout()
        Me.pnStep2.SuspendLayout()
        Me.pnStep3.SuspendLayout()
        Me.pnStep4.SuspendLayout()
        Me.SuspendLayout()
        '
        'rtbRulePreview
        '
        Me.rtbRulePreview.Location = New System.Drawing.Point(12, 282)
        Me.rtbRulePreview.Name = "rtbRulePreview"
        Me.rtbRulePreview.ReadOnly = True
        Me.rtbRulePreview.Size = New System.Drawing.Size(410, 148)
        Me.rtbRulePreview.TabIndex = 9
        Me.rtbRulePreview.TabStop = False
        Me.rtbRulePreview.Text = ""
        '
        'btnNext
        '
        Me.btnNext.Enabled = False
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.IsComboButton = False
        Me.btnNext.Location = New System.Drawing.Point(256, 442)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 3
        Me.btnNext.Text = "Напред"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(85, 442)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Отказ"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnFinish
        '
        Me.btnFinish.Enabled = False
        Me.btnFinish.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFinish.IsComboButton = False
        Me.btnFinish.Location = New System.Drawing.Point(348, 442)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(75, 23)
        Me.btnFinish.TabIndex = 4
        Me.btnFinish.Text = "Край"
        Me.btnFinish.UseVisualStyleBackColor = True
        '
        'btnBack
        '
        Me.btnBack.Enabled = False
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.IsComboButton = False
        Me.btnBack.Location = New System.Drawing.Point(175, 442)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(75, 23)
        Me.btnBack.TabIndex = 2
        Me.btnBack.Text = "Назад"
        Me.btnBack.UseVisualStyleBackColor = True
        '
        'lblRulePreview
        '
        Me.lblRulePreview.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRulePreview.Location = New System.Drawing.Point(12, 259)
        Me.lblRulePreview.Name = "lblRulePreview"
        Me.lblRulePreview.Size = New System.Drawing.Size(410, 20)
        Me.lblRulePreview.TabIndex = 11
        Me.lblRulePreview.Text = "Преглед на правилото"
        '
        'pnStep1
        '
        Me.pnStep1.BackColor = System.Drawing.SystemColors.Control
        Me.pnStep1.Controls.Add(Me.lblStep1Status)
        Me.pnStep1.Controls.Add(Me.clbRuleConditions)
        Me.pnStep1.Location = New System.Drawing.Point(2, 3)
        Me.pnStep1.Name = "pnStep1"
        Me.pnStep1.Size = New System.Drawing.Size(430, 253)
        Me.pnStep1.TabIndex = 12
        '
        'lblStep1Status
        '
        Me.lblStep1Status.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblStep1Status.Location = New System.Drawing.Point(10, 6)
        Me.lblStep1Status.Name = "lblStep1Status"
        Me.lblStep1Status.Size = New System.Drawing.Size(410, 20)
        Me.lblStep1Status.TabIndex = 12
        Me.lblStep1Status.Text = "Стъпка 1: Изберете условия"
        '
        'clbRuleConditions
        '
        Me.clbRuleConditions.FormattingEnabled = True
        Me.clbRuleConditions.Location = New System.Drawing.Point(10, 29)
        Me.clbRuleConditions.Name = "clbRuleConditions"
        Me.clbRuleConditions.Size = New System.Drawing.Size(410, 214)
        Me.clbRuleConditions.TabIndex = 0
        '
        'pnStep2
        '
        Me.pnStep2.BackColor = System.Drawing.SystemColors.Control
        Me.pnStep2.Controls.Add(Me.lblStep2Status)
        Me.pnStep2.Controls.Add(Me.clbActions)
        Me.pnStep2.Location = New System.Drawing.Point(2, 3)
        Me.pnStep2.Name = "pnStep2"
        Me.pnStep2.Size = New System.Drawing.Size(430, 253)
        Me.pnStep2.TabIndex = 13
        Me.pnStep2.Visible = False
        '
        'lblStep2Status
        '
        Me.lblStep2Status.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblStep2Status.Location = New System.Drawing.Point(10, 6)
        Me.lblStep2Status.Name = "lblStep2Status"
        Me.lblStep2Status.Size = New System.Drawing.Size(410, 20)
        Me.lblStep2Status.TabIndex = 12
        Me.lblStep2Status.Text = "Стъпка 2: Изберете действия"
        '
        'clbActions
        '
        Me.clbActions.FormattingEnabled = True
        Me.clbActions.Location = New System.Drawing.Point(10, 29)
        Me.clbActions.Name = "clbActions"
        Me.clbActions.Size = New System.Drawing.Size(410, 214)
        Me.clbActions.TabIndex = 6
        '
        'pnStep3
        '
        Me.pnStep3.BackColor = System.Drawing.SystemColors.Control
        Me.pnStep3.Controls.Add(Me.lblStep3Status)
        Me.pnStep3.Controls.Add(Me.clbExceptions)
        Me.pnStep3.Location = New System.Drawing.Point(2, 3)
        Me.pnStep3.Name = "pnStep3"
        Me.pnStep3.Size = New System.Drawing.Size(430, 253)
        Me.pnStep3.TabIndex = 15
        Me.pnStep3.Visible = False
        '
        'lblStep3Status
        '
        Me.lblStep3Status.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblStep3Status.Location = New System.Drawing.Point(10, 6)
        Me.lblStep3Status.Name = "lblStep3Status"
        Me.lblStep3Status.Size = New System.Drawing.Size(411, 20)
        Me.lblStep3Status.TabIndex = 12
        Me.lblStep3Status.Text = "Стъпка 3: Изберете изключения"
        '
        'clbExceptions
        '
        Me.clbExceptions.FormattingEnabled = True
        Me.clbExceptions.Location = New System.Drawing.Point(10, 29)
        Me.clbExceptions.Name = "clbExceptions"
        Me.clbExceptions.Size = New System.Drawing.Size(410, 214)
        Me.clbExceptions.TabIndex = 7
        '
        'pnStep4
        '
        Me.pnStep4.BackColor = System.Drawing.SystemColors.Control
        Me.pnStep4.Controls.Add(Me.lblOperTypeRestriction)
        Me.pnStep4.Controls.Add(Me.clbOperations)
        Me.pnStep4.Controls.Add(Me.lblRuleStatus)
        Me.pnStep4.Controls.Add(Me.lblRuleName)
        Me.pnStep4.Controls.Add(Me.cbIsActive)
        Me.pnStep4.Controls.Add(Me.tbPriceRuleName)
        Me.pnStep4.Controls.Add(Me.lblStep4Status)
        Me.pnStep4.Location = New System.Drawing.Point(2, 3)
        Me.pnStep4.Name = "pnStep4"
        Me.pnStep4.Size = New System.Drawing.Size(430, 253)
        Me.pnStep4.TabIndex = 16
        Me.pnStep4.Visible = False
        '
        'lblOperTypeRestriction
        '
        Me.lblOperTypeRestriction.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblOperTypeRestriction.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOperTypeRestriction.Location = New System.Drawing.Point(10, 84)
        Me.lblOperTypeRestriction.Name = "lblOperTypeRestriction"
        Me.lblOperTypeRestriction.Size = New System.Drawing.Size(410, 20)
        Me.lblOperTypeRestriction.TabIndex = 18
        Me.lblOperTypeRestriction.Text = "Операции, за които правилото е валидно:"
        '
        'clbOperations
        '
        Me.clbOperations.FormattingEnabled = True
        Me.clbOperations.Location = New System.Drawing.Point(10, 107)
        Me.clbOperations.Name = "clbOperations"
        Me.clbOperations.Size = New System.Drawing.Size(407, 79)
        Me.clbOperations.TabIndex = 17
        '
        'lblRuleStatus
        '
        Me.lblRuleStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRuleStatus.Location = New System.Drawing.Point(10, 198)
        Me.lblRuleStatus.Name = "lblRuleStatus"
        Me.lblRuleStatus.Size = New System.Drawing.Size(410, 20)
        Me.lblRuleStatus.TabIndex = 16
        Me.lblRuleStatus.Text = "Статус на правилото:"
        '
        'lblRuleName
        '
        Me.lblRuleName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRuleName.Location = New System.Drawing.Point(10, 29)
        Me.lblRuleName.Name = "lblRuleName"
        Me.lblRuleName.Size = New System.Drawing.Size(410, 20)
        Me.lblRuleName.TabIndex = 15
        Me.lblRuleName.Text = "Наименование на правилото:"
        '
        'cbIsActive
        '
        Me.cbIsActive.Location = New System.Drawing.Point(10, 219)
        Me.cbIsActive.Name = "cbIsActive"
        Me.cbIsActive.Size = New System.Drawing.Size(407, 24)
        Me.cbIsActive.TabIndex = 9
        Me.cbIsActive.Text = "Правилото е активно"
        Me.cbIsActive.UseVisualStyleBackColor = True
        '
        'tbPriceRuleName
        '
        Me.tbPriceRuleName.BrowseButton = False
        Me.tbPriceRuleName.EnableEmpty = False
        Me.tbPriceRuleName.IsOperational = False
        Me.tbPriceRuleName.Location = New System.Drawing.Point(10, 52)
        Me.tbPriceRuleName.Name = "tbPriceRuleName"
        Me.tbPriceRuleName.NumbersOnly = False
        Me.tbPriceRuleName.Size = New System.Drawing.Size(407, 20)
        Me.tbPriceRuleName.TabIndex = 8
        '
        'lblStep4Status
        '
        Me.lblStep4Status.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblStep4Status.Location = New System.Drawing.Point(10, 6)
        Me.lblStep4Status.Name = "lblStep4Status"
        Me.lblStep4Status.Size = New System.Drawing.Size(410, 20)
        Me.lblStep4Status.TabIndex = 12
        Me.lblStep4Status.Text = "Стъпка 4: Въведете допълнителни данни за правилото"
        '
        'PriceRulesEditForm
        '
        Me.AcceptButton = Me.btnNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(439, 477)
        Me.Controls.Add(Me.pnStep4)
        Me.Controls.Add(Me.pnStep1)
        Me.Controls.Add(Me.pnStep3)
        Me.Controls.Add(Me.pnStep2)
        Me.Controls.Add(Me.lblRulePreview)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnFinish)
        Me.Controls.Add(Me.rtbRulePreview)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PriceRulesEditForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Помощник за ценови правила"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.pnStep1.ResumeLayout(False)
        Me.pnStep2.ResumeLayout(False)
        Me.pnStep3.ResumeLayout(False)
        Me.pnStep4.ResumeLayout(False)
        Me.pnStep4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rtbRulePreview As System.Windows.Forms.RichTextBox
    Friend WithEvents btnNext As Controls.MIButton
    Friend WithEvents btnCancel As Controls.MIButton
    Friend WithEvents btnFinish As Controls.MIButton
    Friend WithEvents btnBack As Controls.MIButton
    Friend WithEvents lblRulePreview As Controls.MILabel
    Friend WithEvents pnStep1 As Controls.MIPanel
    Friend WithEvents lblStep1Status As Controls.MILabel
    Friend WithEvents clbRuleConditions As System.Windows.Forms.CheckedListBox
    Friend WithEvents pnStep2 As Controls.MIPanel
    Friend WithEvents lblStep2Status As Controls.MILabel
    Friend WithEvents clbActions As System.Windows.Forms.CheckedListBox
    Friend WithEvents pnStep3 As Controls.MIPanel
    Friend WithEvents lblStep3Status As Controls.MILabel
    Friend WithEvents clbExceptions As System.Windows.Forms.CheckedListBox
    Friend WithEvents pnStep4 As Controls.MIPanel
    Friend WithEvents tbPriceRuleName As Controls.MITextBox
    Friend WithEvents lblStep4Status As Controls.MILabel
    Friend WithEvents cbIsActive As Controls.MICheckBox
    Friend WithEvents lblRuleStatus As Controls.MILabel
    Friend WithEvents lblRuleName As Controls.MILabel
    Friend WithEvents clbOperations As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblOperTypeRestriction As Controls.MILabel
End Class
End Namespace
