Namespace Operations
Partial Class TaxDocumentForm
    Inherits Telbebex.Controls.MIForm

#Region "Windows Form Designer generated code "

    Friend WithEvents lbRecipient As Telbebex.Controls.MILabel
    Friend WithEvents lblDate As Telbebex.Controls.MILabel
    Friend WithEvents lblNumber As Telbebex.Controls.MILabel
    Friend WithEvents grpPrint As Telbebex.Controls.MIGroupBox
    Friend WithEvents chbDocGrouping As Telbebex.Controls.MICheckBox
    Friend WithEvents chbToCashDevice As Telbebex.Controls.MICheckBox
    Friend WithEvents tbTaxDate As Telbebex.Controls.MITextBox
    Friend WithEvents lblTaxDate As Telbebex.Controls.MILabel
    Friend WithEvents chbElectronicInvoice As Telbebex.Controls.MICheckBox
    Friend WithEvents chbSendDocByEMail As Telbebex.Controls.MICheckBox
#End Region

End Class
End Namespace
