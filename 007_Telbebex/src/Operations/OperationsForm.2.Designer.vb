Namespace Operations
Partial Class OperationsForm
    Inherits Telbebex.Controls.MIForm

    Friend WithEvents tbOperator As Telbebex.Controls.MITextBox
    Friend WithEvents lblObject As Telbebex.Controls.MILabel
    Friend WithEvents lblOperator As Telbebex.Controls.MILabel
    Friend WithEvents lblTotalValue As Telbebex.Controls.MILabel
    Friend WithEvents lblTotalVAT As Telbebex.Controls.MILabel
    Friend WithEvents lblTotalSum As Telbebex.Controls.MILabel
    Friend WithEvents lblCaption As Telbebex.Controls.MICaptionLabel
    Protected Friend WithEvents tbPartner As Telbebex.Controls.MITextBox
    Protected Friend WithEvents tbObject As Telbebex.Controls.MITextBox
    Friend WithEvents btnDocPrevious As Telbebex.Controls.MIButton
    Friend WithEvents btnDocNext As Telbebex.Controls.MIButton
    Friend WithEvents btnDocFirst As Telbebex.Controls.MIButton
    Friend WithEvents btnDocLast As Telbebex.Controls.MIButton
    Friend WithEvents OperationsToolTip As ToolTip
    Friend WithEvents dgLots As Controls.MIDataGridViewOperations
    Protected WithEvents lblPartner As Controls.MILabel
    Protected WithEvents btnSave As Controls.MIButton
    Protected WithEvents btnCancel As Controls.MIButton
    Protected WithEvents dgView As Controls.MIDataGridViewOperations
    Friend WithEvents btnRefresh As Controls.MIButton
    Friend WithEvents btnNote As Controls.MIButton
    Friend WithEvents btnSearch As Controls.MIButton
    Friend WithEvents tbSearch As TextBox
    Friend WithEvents FieldsLayoutPanel As TableLayoutPanel
    Friend WithEvents pnlLabels As Controls.MIPanel
    Friend WithEvents pnlTextboxes As Controls.MIPanel
    Friend WithEvents ButtonsLayoutPanel As TableLayoutPanel
    Friend WithEvents SummaryInfoLayoutPanel As TableLayoutPanel
    Friend WithEvents lblRowsCountShort As Controls.MILabel
    Friend WithEvents lblBaseMeasureShort As Controls.MILabel
    Friend WithEvents lblAdditionalMeasureShort As Controls.MILabel
    Friend WithEvents btnOptions As Controls.MIButton
    Friend WithEvents mnuOptionsContext As ContextMenu
    Friend WithEvents mnuPrintReceipt As Controls.MIMenuItem
    Friend WithEvents mnuIncludeVAT As Controls.MIMenuItem
    Friend WithEvents mnuCaluclatePriceByVAT As Controls.MIMenuItem
End Class
End Namespace
