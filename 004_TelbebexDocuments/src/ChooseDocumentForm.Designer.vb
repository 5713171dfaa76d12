<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChooseDocumentForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChooseDocumentForm))
        Me.tvDocuments = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnPrint = New Telbebex.Controls.MIButton()
        Me.btnPreview = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.lblChooseDocument = New Telbebex.Controls.MILabel()
        Me.SuspendLayout()
        '
        'tvDocuments
        '
        Me.tvDocuments.CheckBoxes = True
        Me.tvDocuments.ImageIndex = 0
        Me.tvDocuments.ImageList = Me.ImageList1
        Me.tvDocuments.Location = New System.Drawing.Point(12, 34)
        Me.tvDocuments.Name = "tvDocuments"
        Me.tvDocuments.SelectedImageIndex = 0
        Me.tvDocuments.ShowLines = False
        Me.tvDocuments.ShowPlusMinus = False
        Me.tvDocuments.ShowRootLines = False
        Me.tvDocuments.Size = New System.Drawing.Size(416, 197)
        Me.tvDocuments.TabIndex = 3
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "document.ico")
        Me.ImageList1.Images.SetKeyName(1, "Excel16x16.ico")
        Me.ImageList1.Images.SetKeyName(2, "cubes.ico")
        '
        'btnPrint
        '
        Me.btnPrint.IsComboButton = False
        Me.btnPrint.Location = New System.Drawing.Point(69, 237)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(97, 23)
        Me.btnPrint.TabIndex = 0
        Me.btnPrint.Text = "Печат"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnPreview
        '
        Me.btnPreview.IsComboButton = False
        Me.btnPreview.Location = New System.Drawing.Point(172, 237)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(97, 23)
        Me.btnPreview.TabIndex = 1
        Me.btnPreview.Text = "Преглед"
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(275, 237)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(97, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Отказ"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblChooseDocument
        '
        Me.lblChooseDocument.AutoSize = True
        Me.lblChooseDocument.Location = New System.Drawing.Point(12, 11)
        Me.lblChooseDocument.Name = "lblChooseDocument"
        Me.lblChooseDocument.Size = New System.Drawing.Size(110, 13)
        Me.lblChooseDocument.TabIndex = 3
        Me.lblChooseDocument.Text = "Документи за печат"
        '
        'ChooseDocumentForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(441, 268)
        Me.Controls.Add(Me.lblChooseDocument)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnPreview)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.tvDocuments)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ChooseDocumentForm"
        Me.Text = "Избор на документ"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tvDocuments As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnPrint As Telbebex.Controls.MIButton
    Friend WithEvents btnPreview As Telbebex.Controls.MIButton
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents lblChooseDocument As Telbebex.Controls.MILabel

End Class
