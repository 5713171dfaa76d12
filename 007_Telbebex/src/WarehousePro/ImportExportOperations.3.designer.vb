Namespace WarehousePro
Partial Class ImportExportOperations
    Inherits Telbebex.Controls.MIForm

    Friend WithEvents lblAuditorExportPeriodTo As Telbebex.Controls.MILabel
    Friend WithEvents ImportAuditFile As Telbebex.Controls.MIGroupBox
    Friend WithEvents lblAuditorImportTypeOperation As Telbebex.Controls.MILabel
    Friend WithEvents cmbAuditorImportTypeOperation As Telbebex.Controls.MIComboBox
    Friend WithEvents btnAuditorImport As Telbebex.Controls.MIButton
    Friend WithEvents lblAuditorImportOperator As Telbebex.Controls.MILabel
    Friend WithEvents lblAuditorImportObject As Telbebex.Controls.MILabel
    Friend WithEvents lblAuditorImportPartner As Telbebex.Controls.MILabel
    Friend WithEvents tbAuditorImportOperator As Telbebex.Controls.MITextBox
    Friend WithEvents tbAuditorImportPartner As Telbebex.Controls.MITextBox
    Friend WithEvents tbAuditorImportObject As Telbebex.Controls.MITextBox
    Friend WithEvents tbAuditorExportObject As Telbebex.Controls.MITextBox
    Friend WithEvents TabItemsTree As Global.MITreeView
    Friend WithEvents btnOKtbpExport1 As Telbebex.Controls.MIButton
    Friend WithEvents btnOKtbpExportInvoices1 As Telbebex.Controls.MIButton
    Friend WithEvents btnOKtbpMWPLightExchange1 As Telbebex.Controls.MIButton
    Friend WithEvents lblDebitNoteTo As Telbebex.Controls.MILabel
    Friend WithEvents lblCreditNoteTo As Telbebex.Controls.MILabel
    Friend WithEvents lblSaleInvoiceTo As Telbebex.Controls.MILabel
    Friend WithEvents lblDeliveryInvoiceTo As Telbebex.Controls.MILabel
End Class
End Namespace
