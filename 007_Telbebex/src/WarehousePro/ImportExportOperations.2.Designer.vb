Imports Telbebex.Controls

Namespace WarehousePro
Partial Public Class ImportExportOperations
    Inherits MIForm

    Friend WithEvents tbCreditNoteFrom As MITextBox
	Friend WithEvents lblCreditNote As MILabel
    Friend WithEvents tbSaleInvoiceTo As MITextBox
    Friend WithEvents tbSaleInvoiceFrom As MITextBox
    Friend WithEvents lblSaleInvoice As MILabel
    Friend WithEvents tbDeliveryInvoiceTo As MITextBox
    Friend WithEvents tbDeliveryInvoiceFrom As MITextBox
    Friend WithEvents lblDeliveryInvoice As MILabel
    Friend WithEvents cmbDebitNoteDocOrDate As MIComboBox
    Friend WithEvents cmbCreditNoteDocOrDate As MIComboBox
    Friend WithEvents cmbSaleInvoiceDocOrDate As MIComboBox
    Friend WithEvents cmbDeliveryInvoiceDocOrDate As MIComboBox
    Friend WithEvents chbCopyToRemovableInvoice As MICheckBox
	Friend WithEvents tbpMWPLightExchange1 As TabPage
    Friend WithEvents grpMWPImport As MIGroupBox
    Friend WithEvents lblImportFromMWPLightDescription As MILabel
    Friend WithEvents btnImportFromMWPLight As MIButton
    Friend WithEvents lblProgressStatus As MILabel
	Friend WithEvents tbpMelsatix1 As TabPage
    Friend WithEvents grpImportMelsatix As MIGroupBox
    Friend WithEvents lblImportFromMelsatixDescription As MILabel
    Friend WithEvents btnImportFromMelsatix As MIButton
    Friend WithEvents grpExportMelsatix As MIGroupBox
    Friend WithEvents lblExportToMelsatixDescription As MILabel
    Friend WithEvents btnExportToMelsatix As MIButton
    Friend WithEvents lblProgressStatusMelsatix As MILabel
    Friend WithEvents lblCompanyMelsatix As MILabel
	Friend WithEvents cmbCompanyMelsatix As MIComboBox
    Friend WithEvents btnSettingsMelsatix As MIButton
	Friend WithEvents tbpAuditor As TabPage
    Friend WithEvents ExportAuditFile As MIGroupBox
    Friend WithEvents btnAuditorExport As MIButton
    Friend WithEvents cmbAuditorExportTypeSite As MIComboBox
    Friend WithEvents lblAuditorExportTypeSite As MILabel
    Friend WithEvents lblAuditorExportObject As MILabel
    Friend WithEvents lblAuditorExportFirm As MILabel
    Friend WithEvents cmbAuditorExportFirm As MIComboBox
    Friend WithEvents tbAuditorExportDateFrom As MITextBox
    Friend WithEvents lblAuditorExportPeriodFrom As MILabel
    Friend WithEvents tbAuditorExportDateTo As MITextBox

End Class
End Namespace
