Namespace WarehousePro
Partial Class ImportExportOperations
    Inherits Controls.MIForm

    Friend WithEvents tbOfferFrom As Controls.MITextBox
    Friend WithEvents lblOffer As Controls.MILabel
    Friend WithEvents cmbOfferDocorDate As Controls.MIComboBox
    Friend WithEvents lblOfferTo As Controls.MILabel
    Friend WithEvents tbRequestTo As Controls.MITextBox
    Friend WithEvents tbRequestFrom As Controls.MITextBox
    Friend WithEvents lblRequest As Controls.MILabel
    Friend WithEvents cmbRequestDocorDate As Controls.MIComboBox
    Friend WithEvents lblReqestTo As Controls.MILabel
    Friend WithEvents tbProformTo As Controls.MITextBox
    Friend WithEvents tbProformFrom As Controls.MITextBox
    Friend WithEvents lblProform As Controls.MILabel
    Friend WithEvents cmbProformDocorDate As Controls.MIComboBox
    Friend WithEvents lblProformTo As Controls.MILabel
    Friend WithEvents tbDescription As Controls.MITextBox
    Friend WithEvents chbCopyFromRemovable As Controls.MICheckBox
    Friend WithEvents chbCopyToRemovable As Controls.MICheckBox
    Friend WithEvents chbOperationsAsDeliveries As Controls.MICheckBox
    Friend WithEvents chbCopyPriceIn As Controls.MICheckBox
    Friend WithEvents chbCopyPriceOut As Controls.MICheckBox
    Friend WithEvents btnDailyExport As Controls.MIButton
    Friend WithEvents chbTransferInvoices As Controls.MICheckBox
    Friend WithEvents tbCashBookTo As Controls.MITextBox
    Friend WithEvents lblRefundFrom As Controls.MILabel
    Friend WithEvents lblRefundTo As Controls.MILabel
    Friend WithEvents tbRefundFrom As Controls.MITextBox
    Friend WithEvents tbRefundTo As Controls.MITextBox
    Friend WithEvents cmbRefundDocOrDate As Controls.MIComboBox
    Friend WithEvents tbCashBookFrom As Controls.MITextBox
    Friend WithEvents lblCashBook As Controls.MILabel
    Friend WithEvents lblCashBookTo As Controls.MILabel
    Friend WithEvents cmbCashBookDate As Controls.MIComboBox
    Friend WithEvents tbpExportInvoices1 As System.Windows.Forms.TabPage
    Friend WithEvents btnDailyExportInvoices As Controls.MIButton
    Friend WithEvents tbDebitNoteTo As Controls.MITextBox
    Friend WithEvents tbDebitNoteFrom As Controls.MITextBox
    Friend WithEvents lblDebitNote As Controls.MILabel
    Friend WithEvents tbCreditNoteTo As Controls.MITextBox
End Class
End Namespace
