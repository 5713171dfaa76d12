Namespace WarehousePro
Partial Class ExportToAccountingForm
    Inherits Controls.MIForm

    Friend WithEvents chbIvoiceIN As Controls.MICheckBox
    Friend WithEvents chbDelivery As Controls.MICheckBox
    Friend WithEvents chbIvoiceOUT As Controls.MICheckBox
    Friend WithEvents chbSalesReceipts As Controls.MICheckBox
    Friend WithEvents chbSalesCashStatement As Controls.MICheckBox
    Friend WithEvents tbInvINDateFrom As Controls.MITextBox
    Friend WithEvents tbInvINDateTo As Controls.MITextBox
    Friend WithEvents tbDeliveryDateTo As Controls.MITextBox
    Friend WithEvents tbDeliveryDateFrom As Controls.MITextBox
    Friend WithEvents tbInvOUTDateTo As Controls.MITextBox
    Friend WithEvents tbInvOUTDateFrom As Controls.MITextBox
    Friend WithEvents tbSaleDateTo As Controls.MITextBox
    Friend WithEvents tbSaleDateFrom As Controls.MITextBox
    Friend WithEvents tbCashStatementFrom As Controls.MITextBox
    Friend WithEvents tbCashStatementTo As Controls.MITextBox
    Friend WithEvents btnOK As Controls.MIButton
    Friend WithEvents btnCancel As Controls.MIButton
    Friend WithEvents tbCreditNotesDateTo As Controls.MITextBox
    Friend WithEvents tbCreditNotesDateFrom As Controls.MITextBox
    Friend WithEvents tbDebitNotesDateTo As Controls.MITextBox
    Friend WithEvents tbDebitNotesDateFrom As Controls.MITextBox
    Friend WithEvents chbCreditNotes As Controls.MICheckBox
    Friend WithEvents chbDebitNotes As Controls.MICheckBox
    Friend WithEvents cmbProduct As Controls.MIComboBox
    Friend WithEvents chbAccountingValue As Controls.MICheckBox
    Friend WithEvents chbGeneralNetAsset As Controls.MICheckBox
    Friend WithEvents lblProduct As Controls.MILabel
    Friend WithEvents chbExportPayments As Controls.MICheckBox
    Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
End Class
End Namespace
